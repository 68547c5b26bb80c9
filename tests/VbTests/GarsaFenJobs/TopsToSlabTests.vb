Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 随板调高 (SBTGClass, behind its licence check) and its rebar product's variant 钢筋随板调高 (GJSBTGClass, no
''' licence check): a column under a slab of the storey above is raised to the slab's top; one with no slab above keeps
''' its top (SBTGClass reports it for its result list).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class TopsToSlabTests
    ''' <summary>Frame column 11 under slab 8 (a 现浇板 120 mm thick, 300 mm above F2); frame column 12 far from it.</summary>
    Private Shared Function Model() As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <Column id="12" symbol="10" at="20000,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="3" offset="300">
                    <Line from="-2000,-2000,0" to="2000,-2000,0"/><Line from="2000,-2000,0" to="2000,2000,0"/>
                    <Line from="2000,2000,0" to="-2000,2000,0"/><Line from="-2000,2000,0" to="-2000,-2000,0"/>
                </Floor>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each pair In {({11, "框架柱"}), ({12, "框架柱"}), ({8, "现浇板"})}
                            Dim e = doc.GetElement(New ElementId(CInt(pair(0))))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity(CStr(pair(1)), doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", CStr(pair(1)), doc)
                        Next
                    End Sub)
        Return doc
    End Function

    <Test>
    Public Sub TopsToSlab_AColumnUnderASlabIsRaisedToTheSlabsTop()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(11), New ElementId(12), New ElementId(8))

        Using boxes As New MessageBoxWatcher()
            Assert.That(New GJSBTGClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim topOffset = Function(id As Integer) doc.GetElement(New ElementId(id)).Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble() / Mm
        Assert.That(topOffset(11), [Is].EqualTo(300).Within(0.5))
        Assert.That(topOffset(12), [Is].EqualTo(0).Within(0.001))
    End Sub

    ''' <summary>SBTGClass, behind its licence check: what Execute runs for each column it finds among the picked (a
    ''' structural column by its category), in the command's own private method, with the fields Execute sets.</summary>
    <Test>
    Public Sub TopsToSlab_SBTGRaisesTheColumnUnderTheSlabAndReportsTheOtherOne()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        Dim command As New SBTGClass()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(SBTGClass).GetField("m_revit", flags).SetValue(command, New ExternalCommandData(ui))
        GetType(SBTGClass).GetField("m_app", flags).SetValue(command, ui.Application)
        GetType(SBTGClass).GetField("m_activeDoc", flags).SetValue(command, doc)
        Dim reset = GetType(SBTGClass).GetMethod("ResetTopOffsetParam_Column", flags)
        Dim results As New List(Of ComponentFunctionLib.CheckResult)
        Using boxes As New MessageBoxWatcher()
            For Each id In {11, 12}
                Dim cr As New ComponentFunctionLib.CheckResult
                reset.Invoke(command, {doc.GetElement(New ElementId(id)), Nothing, cr})
                If cr.FailReason <> "" Then results.Add(cr)
            Next
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim topOffset = Function(id As Integer) doc.GetElement(New ElementId(id)).Parameter(BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM).AsDouble() / Mm
        Assert.That(topOffset(11), [Is].EqualTo(300).Within(0.5))
        Assert.That(topOffset(12), [Is].EqualTo(0).Within(0.001))
        Assert.That(results.Select(Function(r) r.ElemID & ":" & r.FailReason), [Is].EqualTo({"12:柱上方无板"}))
    End Sub

    ''' <summary>Wall 5 of F1 to F2, 8 m long, whose first half lies under a slab 300 mm above F2 and whose second half
    ''' under none: the tops that the command works out (in its own private method) raise the first half to the slab's
    ''' top and keep the second at F2.</summary>
    <Test>
    Public Sub TopsToSlab_AWallHalfUnderTheSlabKeepsItsOtherHalf()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"><Line from="0,0,0" to="8000,0,0"/></Wall>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="3" offset="300">
                    <Line from="-2000,-2000,0" to="4000,-2000,0"/><Line from="4000,-2000,0" to="4000,2000,0"/>
                    <Line from="4000,2000,0" to="-2000,2000,0"/><Line from="-2000,2000,0" to="-2000,-2000,0"/>
                </Floor>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim command As New SBTGClass()
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        GetType(SBTGClass).GetField("m_app", flags).SetValue(command, ui.Application)
        GetType(SBTGClass).GetField("m_activeDoc", flags).SetValue(command, doc)
        Dim wall = doc.GetElement(New ElementId(5))
        Dim tops As New List(Of Curve)
        GetType(SBTGClass).GetMethod("GetTopOffsetWallCurves", flags).Invoke(command, {wall, True, New ComponentFunctionLib.CheckResult, CType(wall.Location, LocationCurve).Curve, New List(Of Curve), tops})
        Assert.That(tops.Select(Function(c) Math.Round(c.GetEndPoint(0).X / Mm) & ":" & Math.Round(c.GetEndPoint(0).Z / Mm) & "-" & Math.Round(c.GetEndPoint(1).Z / Mm)).OrderBy(Function(s) s),
                    [Is].EqualTo({"0:3300-3300", "4000:3000-3000"}))
    End Sub
End Class
