Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 屋面 (DecorateWM, no licence check): what the window's event runs for 选房间布置 (Decorate.NewRoofForRoom,
''' picking until the user presses Esc): each picked room gets a flat footprint roof of the chosen type over its
''' outline, on its level, raised by the room's height.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RoofFinishTests
    <Test>
    Public Sub RoofFinish_APickedRoomGetsARoofOverItsOutlineAtItsHeight()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="4000,0,0" to="4000,3000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="4000,3000,0" to="0,3000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,3000,0" to="0,0,0"/></Wall>
                <RoofType id="11" name="WM1"/>
                <Room id="10" number="1" level="2">
                    <Line from="100,100,0" to="3900,100,0"/><Line from="3900,100,0" to="3900,2900,0"/>
                    <Line from="3900,2900,0" to="100,2900,0"/><Line from="100,2900,0" to="100,100,0"/>
                </Room>
            </Model>)
        Dim roofType = CType(doc.GetElement(New ElementId(11)), RoofType)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, Decorate.wmClassid), [Is].True)
        Decorate.m_TypeId = roofType.Id
        Decorate.m_drawType = DrawType.PickRoom
        ' the user picks the room, then presses Esc
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(10))
        Dim made As List(Of Element)
        Using boxes As New MessageBoxWatcher()
            made = Decorate.NewRoofForRoom()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim roofs = New FilteredElementCollector(doc).OfClass(GetType(FootPrintRoof)).ToElements()
        Assert.That(roofs.Count, [Is].EqualTo(1))
        Assert.That(made.Select(Function(e) e.Id), [Is].EqualTo({roofs(0).Id}))
        Dim roof = roofs(0)
        Assert.That(roof.GetTypeId(), [Is].EqualTo(roofType.Id))
        Assert.That(roof.LevelId.IntegerValue, [Is].EqualTo(2))
        Assert.That(roof.get_Parameter(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM).AsDouble() / Mm, [Is].EqualTo(3000).Within(0.5))
        Dim box = roof.BoundingBox(Nothing)
        Assert.That({box.Min.X / Mm, box.Min.Y / Mm, box.Max.X / Mm, box.Max.Y / Mm}, [Is].EqualTo({100, 100, 3900, 2900}).Within(1))
    End Sub
End Class
