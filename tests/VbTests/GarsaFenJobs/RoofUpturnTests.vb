Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 屋面起卷 (DecorateWMQJ, no licence check): what the window's event runs for 选房间布置 (Decorate.NewWMQJForRoom):
''' each wall side of the picked room gets an upturn of the type's 起卷高度, set on the roof slab's top under it, and
''' kept out of the room's boundary.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RoofUpturnTests
    <Test>
    Public Sub RoofUpturn_EachWallSideOfThePickedRoomGetsAnUpturnOnTheSlabTop()
        PlaceOnSlabAt(100)
    End Sub

    ''' <summary>A roof slab whose top lies below the level's elevation of 0 carries the upturns as well.</summary>
    <Test>
    Public Sub RoofUpturn_ASlabTopBelowZeroCarriesTheUpturnsToo()
        PlaceOnSlabAt(-50)
    End Sub

    ''' <summary>The room on RF (elevation 0) over a roof slab at the given offset in mm; the upturns sit on its top.</summary>
    Private Shared Sub PlaceOnSlabAt(slabOffset As Integer)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="RF" elevation="0"/>
                <Level id="3" name="机房层" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="RF" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="4000,0,0" to="4000,3000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="4000,3000,0" to="0,3000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="1200"><Line from="0,3000,0" to="0,0,0"/></Wall>
                <FloorType id="11" name="屋面板150" thickness="150"/>
                <Floor id="12" type="11" level="2" offset=<%= slabOffset %>>
                    <Line from="-100,-100,0" to="4100,-100,0"/><Line from="4100,-100,0" to="4100,3100,0"/>
                    <Line from="4100,3100,0" to="-100,3100,0"/><Line from="-100,3100,0" to="-100,-100,0"/>
                </Floor>
                <WallType id="13" name="起卷" width="10"/>
                <Room id="10" number="1" level="2">
                    <Line from="100,100,0" to="3900,100,0"/><Line from="3900,100,0" to="3900,2900,0"/>
                    <Line from="3900,2900,0" to="100,2900,0"/><Line from="100,2900,0" to="100,100,0"/>
                </Room>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        Dim upturn = doc.GetElement(New ElementId(13))
                        RevitDBOClass.AddProperty(upturn, RevitDBOClass.GetEntity("屋面起卷", doc))
                        RevitDBOClass.SetPropertyValue(upturn, "构件类型", "屋面起卷", doc)
                        RevitDBOClass.SetPropertyValue(upturn, "起卷高度", "300", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, Decorate.wmqjClassid), [Is].True)
        Decorate.m_TypeId = New ElementId(13)
        Decorate.m_drawType = DrawType.PickRoom
        ' the user picks the room
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10)})
        Dim made As List(Of Element)
        Using boxes As New MessageBoxWatcher()
            made = Decorate.NewWMQJForRoom("")
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim upturns = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.GetTypeId().IntegerValue = 13).ToList()
        Assert.That(upturns.Count, [Is].EqualTo(4))
        Assert.That(made.Select(Function(e) e.Id), [Is].EquivalentTo(upturns.Select(Function(e) e.Id)))
        For Each w In upturns
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() / Mm, [Is].EqualTo(slabOffset).Within(0.5))
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(300).Within(0.5))
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).AsInteger(), [Is].EqualTo(0))
            Assert.That(RevitDBOClass.GetProperValue(w, doc, "构件类型"), [Is].EqualTo("屋面起卷"))
        Next
    End Sub
End Class
