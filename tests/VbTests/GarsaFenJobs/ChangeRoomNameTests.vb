Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 修改房间名称 (ChangeRoomName), behind its licence check: what the command runs once the check has passed
''' (in a floor plan): the room picked gives its name; each point clicked after it names the room there so, or where
''' no room stands places one, tagged in the plan, under that name; Esc ends it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeRoomNameTests
    <Test>
    Public Sub ChangeRoomName_TheClickedRoomTakesThePickedRoomsNameAndAnEmptyRegionGetsANewRoom()
        ' three bays of 4 m between walls; rooms in the first two
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="12000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="12000,0,0" to="12000,4000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="12000,4000,0" to="0,4000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="0,0,0"/></Wall>
                <Wall id="9" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="4000,0,0" to="4000,4000,0"/></Wall>
                <Wall id="10" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="8000,0,0" to="8000,4000,0"/></Wall>
                <Room id="30" level="2" number="1"><Param builtIn="ROOM_NAME" value="卧室"/>
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,4000,0"/>
                    <Line from="4000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
                </Room>
                <Room id="31" level="2" number="2"><Param builtIn="ROOM_NAME" value="客厅"/>
                    <Line from="4000,0,0" to="8000,0,0"/><Line from="8000,0,0" to="8000,4000,0"/>
                    <Line from="8000,4000,0" to="4000,4000,0"/><Line from="4000,4000,0" to="4000,0,0"/>
                </Room>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(30))
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(6000 * Mm, 2000 * Mm, 0), New XYZ(10000 * Mm, 2000 * Mm, 0))
        Using boxes As New MessageBoxWatcher()
            Assert.That(ChangeNames(New ExternalCommandData(ui)), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim rooms = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Rooms).Cast(Of Room)().ToList()
        Assert.That(rooms.Select(Function(r) r.Id.IntegerValue & ":" & r.Parameter(BuiltInParameter.ROOM_NAME).AsString()).Take(2),
                    [Is].EqualTo({"30:卧室", "31:卧室"}))
        Assert.That(rooms.Count, [Is].EqualTo(3))
        Dim made = rooms(2)
        Assert.That(made.Parameter(BuiltInParameter.ROOM_NAME).AsString(), [Is].EqualTo("卧室"))
        Assert.That(made.IsPointInRoom(New XYZ(10000 * Mm, 2000 * Mm, 0)))
        Dim tags = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomTags).Cast(Of RoomTag)().ToList()
        Assert.That(tags.Select(Function(t) t.Room.Id), [Is].EqualTo({made.Id}))
        Assert.That(tags(0).OwnerViewId.IntegerValue, [Is].EqualTo(22))
    End Sub

    ''' <summary>What Execute runs once its licence check has passed (the command's own private method).</summary>
    Private Shared Function ChangeNames(data As ExternalCommandData) As Result
        Return CType(GetType(ChangeRoomName).GetMethod("ChangeNames", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(New ChangeRoomName(), {data}), Result)
    End Function
End Class
