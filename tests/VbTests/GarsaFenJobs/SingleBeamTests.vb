Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 自动设置单梁 (CutOnlyBeamAutoClass; no licence check): asked to go on, it gives each frame beam (框架梁)
''' that has no slab in the active view over it a copy of its type named "-单" (a single beam); a beam wholly under a slab
''' keeps its type.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SingleBeamTests
    ''' <summary>A level beam: both ends at its level (the host's start and end level offsets).</summary>
    Private Shared Function Ends() As XElement()
        Return {<Param builtIn="STRUCTURAL_BEAM_END0_ELEVATION" type="Length" value="0"/>, <Param builtIn="STRUCTURAL_BEAM_END1_ELEVATION" type="Length" value="0"/>}
    End Function

    <Test>
    Public Sub SingleBeam_ABeamWithNoSlabOverItTakesASingleBeamType()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="6000,0,3000"><%= Ends() %></Beam>
                <Beam id="21" symbol="7" level="3" from="0,20000,3000" to="6000,20000,3000"><%= Ends() %></Beam>
                <FloorType id="8" name="B-120" thickness="120"/>
                <Floor id="9" type="8" level="3" offset="0">
                    <Line from="-1000,-3000,0" to="7000,-3000,0"/><Line from="7000,-3000,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="-1000,3000,0"/><Line from="-1000,3000,0" to="-1000,-3000,0"/>
                </Floor>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {20, 21}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("框架梁", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "框架梁", doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Using boxes As New MessageBoxWatcher(DialogResult.Yes)
            Assert.That(New CutOnlyBeamAutoClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].EqualTo({"将当前视图中自动查询无板的梁，并自动打断和重命名，是否继续？"}))
        End Using
        Dim typeName = Function(id As Integer) doc.GetElement(doc.GetElement(New ElementId(id)).GetTypeId()).Name
        Assert.That(typeName(21), [Is].EqualTo("KL-300x600-单"))
        Assert.That(typeName(20), [Is].EqualTo("KL-300x600"))
    End Sub
End Class
