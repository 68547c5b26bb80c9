Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 柱墙随基础 (ZQSJCClass, behind its licence check) and its rebar product's variant 钢筋柱墙随基础
''' (GJZQSJCClass, no licence check): a column over a foundation is lowered onto the foundation's top; one with no
''' foundation under it keeps its base.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BottomsToFoundationTests
    ''' <summary>Frame column 11 on F1 over a strip foundation 500 mm thick, whose top is 4000 mm below F1 (under a wall
    ''' from there up to F1); frame column 12 far from it. With column11OnF2, column 11 stands in the same place but is
    ''' measured from F2 (its base 3000 below F2).</summary>
    Private Shared Function Model(Optional column11OnF2 As Boolean = False) As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="240" width="240"/>
                <WallFoundationType id="13" name="TJ-800" width="800" thickness="500"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="-4000" height="4000"><Line from="-4000,0,0" to="4000,0,0"/></Wall>
                <WallFoundation id="6" wall="5" type="13"/>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="400x400"><Param name="b" type="Length" value="400"/><Param name="h" type="Length" value="400"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel=<%= If(column11OnF2, 3, 2) %> baseOffset=<%= If(column11OnF2, -3000, 0) %> topLevel="3" topOffset="0"/>
                <Column id="12" symbol="10" at="20000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {11, 12}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("框架柱", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "框架柱", doc)
                        Next
                    End Sub)
        Return doc
    End Function

    <Test>
    Public Sub BottomsToFoundation_AColumnOverAStripFoundationIsLoweredOntoIt()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(11), New ElementId(12))

        Using boxes As New MessageBoxWatcher()
            Assert.That(New GJZQSJCClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim baseOffset = Function(id As Integer) doc.GetElement(New ElementId(id)).Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble() / Mm
        Assert.That(baseOffset(11), [Is].EqualTo(-4000).Within(0.5))
        Assert.That(baseOffset(12), [Is].EqualTo(0).Within(0.001))
    End Sub

    ''' <summary>ZQSJCClass, behind its licence check: what Execute runs for each column it finds among the picked (a
    ''' column by its category), in the command's own private method, with the lowest storey and the fields Execute
    ''' sets.</summary>
    <Test>
    Public Sub BottomsToFoundation_ZQSJCLowersTheColumnOverTheFoundation()
        Dim doc = Model()
        ResetColumnsByZQSJC(doc, 11, 12)
        Dim baseOffset = Function(id As Integer) doc.GetElement(New ElementId(id)).Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble() / Mm
        Assert.That(baseOffset(11), [Is].EqualTo(-4000).Within(0.5))
        Assert.That(baseOffset(12), [Is].EqualTo(0).Within(0.001))
    End Sub

    ''' <summary>The new base offset of a column measured from F2 is taken from F2, its own base level: the foundation's
    ''' top (-4000) lies 7000 below F2.</summary>
    <Test>
    Public Sub BottomsToFoundation_ZQSJCMeasuresTheNewOffsetFromTheColumnsOwnBaseLevel()
        Dim doc = Model(True)
        ResetColumnsByZQSJC(doc, 11)
        Assert.That(doc.GetElement(New ElementId(11)).Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble() / Mm, [Is].EqualTo(-7000).Within(0.5))
    End Sub

    ''' <summary>Runs ZQSJCClass's private method (see above) on the given columns.</summary>
    Private Shared Sub ResetColumnsByZQSJC(doc As Document, ParamArray ids() As Integer)
        Dim ui As New UIApplication(doc.Application)
        Dim command As New ZQSJCClass()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(ZQSJCClass).GetField("m_revit", flags).SetValue(command, New ExternalCommandData(ui))
        GetType(ZQSJCClass).GetField("m_app", flags).SetValue(command, ui.Application)
        GetType(ZQSJCClass).GetField("m_activeDoc", flags).SetValue(command, doc)
        Dim lowest As Level = RevitFloorClass.GetFloorLevels(doc)(0)
        Dim reset = GetType(ZQSJCClass).GetMethod("ResetBaseOffsetParam_Column", flags)
        Using boxes As New MessageBoxWatcher()
            For Each id In ids
                reset.Invoke(command, {doc.GetElement(New ElementId(id)), lowest, New ComponentFunctionLib.CheckResult})
            Next
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub
End Class
