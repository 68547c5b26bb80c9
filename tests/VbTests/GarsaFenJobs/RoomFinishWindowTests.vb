Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 房间检查 (RoomAuto; no licence check): the command opens the room-finish window (AutoRoomForm, 房间装饰布置)
''' on the active plan's level, listing its rooms by name with their five finish classes; a finish type double-clicked
''' in the type list hangs on the selected room name, and 选择布置 places the hung finishes in the rooms picked; another
''' type double-clicked swaps the placed finishes of the room, if the user agrees; the Excel import hangs a workbook's
''' finishes on its room names.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RoomFinishWindowTests
    ''' <summary>
    ''' A 3800x2800 room 卧室 on F1 inside four 200 mm walls, and a 30 mm finish floor type (a 装饰构件); with
    ''' secondFinish, a 50 mm one too.
    ''' </summary>
    Private Shared Function Model(Optional secondFinish As Boolean = False) As Document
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
                <FloorType id="9" name="地砖30" thickness="30"/>
                <%= If(secondFinish, <FloorType id="11" name="地砖50" thickness="50"/>, Nothing) %>
                <TextNoteType id="30" name="3.5mm"/>
                <Room id="10" number="1" level="2"><Param builtIn="ROOM_NAME" value="卧室"/>
                    <Line from="100,100,0" to="3900,100,0"/><Line from="3900,100,0" to="3900,2900,0"/>
                    <Line from="3900,2900,0" to="100,2900,0"/><Line from="100,2900,0" to="100,100,0"/>
                </Room>
            </Model>)
        ShippedPropertyClasses(doc)
        For Each finish As Element In New FilteredElementCollector(doc).OfClass(GetType(FloorType)).ToElements()
            Change(doc, Sub()
                            RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("装饰构件", doc))
                            RevitDBOClass.SetPropertyValue(finish, "楼地面底高度", "层底标高", doc)
                        End Sub)
        Next
        Return doc
    End Function

    ''' <summary>The user double-clicks the type of that name in the window's type list.</summary>
    Private Shared Sub DoubleClickType(form As AutoRoomForm, typeName As String)
        Dim row = form.TypeGrid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(1).Value) = typeName)
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(form.TypeGrid, {New DataGridViewCellEventArgs(1, row.Index)})
    End Sub

    <Test>
    Public Sub RoomFinishWindow_AFloorFinishHungOnARoomNameIsPlacedInThePickedRoom()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Using boxes As New MessageBoxWatcher(DialogResult.No)
            Assert.That(New RoomAuto().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim form = OpenFormsNow().OfType(Of AutoRoomForm)().Single()
            Try
                Assert.That(form.TreeViewRoom.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"卧室"}))
                ' the user selects 楼地面 under the room, double-clicks the type 地砖30, then 选择布置 and picks the room;
                ' the question whether to look at the result is answered No
                form.TreeViewRoomZS.SelectedNode = form.TreeViewRoomZS.Nodes(0).Nodes(1)
                Assert.That(form.TypeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)), [Is].EqualTo({"地砖30"}))
                DoubleClickType(form, "地砖30")
                ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(10))
                form.BtnPick.PerformClick()
            Finally
                form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}))
        End Using
        Dim finishes = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.GetTypeId().IntegerValue = 9).ToList()
        Assert.That(finishes.Count, [Is].EqualTo(1))
        Dim box = finishes(0).BoundingBox(Nothing)
        Assert.That({box.Min.X, box.Min.Y, box.Max.X, box.Max.Y}.Select(Function(v) Math.Round(v / Mm)), [Is].EqualTo({100, 100, 3900, 2900}))
    End Sub

    <Test>
    Public Sub RoomFinishWindow_AnotherFloorFinishHungOnTheRoomNameReplacesThePlacedOne()
        Dim doc = Model(secondFinish:=True)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(New RoomAuto().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of AutoRoomForm)().Single()
        Try
            ' 地砖30 hung on 卧室 and placed in the room, as above
            Using boxes As New MessageBoxWatcher(DialogResult.No)
                form.TreeViewRoomZS.SelectedNode = form.TreeViewRoomZS.Nodes(0).Nodes(1)
                DoubleClickType(form, "地砖30")
                ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(10))
                form.BtnPick.PerformClick()
            End Using
            ' then 地砖50 double-clicked: the window asks whether to swap the finish placed in the room, and Yes swaps it
            Using boxes As New MessageBoxWatcher(DialogResult.Yes)
                form.TreeViewRoomZS.SelectedNode = form.TreeViewRoomZS.Nodes(0).Nodes(1)
                DoubleClickType(form, "地砖50")
                Assert.That(boxes.Texts, [Is].EqualTo({"该房间内已布置此构件，是否替换房间内的此类构件？"}))
            End Using
        Finally
            form.Close()
        End Try
        Dim finishes = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().
            Where(Function(f) {9, 11}.Contains(f.GetTypeId().IntegerValue)).ToList()
        Assert.That(finishes.Select(Function(f) f.GetTypeId().IntegerValue), [Is].EqualTo({11}))
    End Sub

    <Test>
    Public Sub RoomFinishWindow_AnXlsxWorkbookHangsItsFloorFinishOnTheRoomName()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ' the workbook the user picks, of the newer format that the open dialog offers: 卧室 gets a new floor finish 地砖40
        Dim book = IO.Path.Combine(IO.Path.GetTempPath(), "房间装饰.xlsx")
        Dim workbook As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim sheet = workbook.CreateSheet("房间装饰")
        Dim header = sheet.CreateRow(0), row = sheet.CreateRow(1)
        header.CreateCell(0).SetCellValue("房间名")
        header.CreateCell(1).SetCellValue("楼地面")
        row.CreateCell(0).SetCellValue("卧室")
        row.CreateCell(1).SetCellValue("地砖40")
        Using file = IO.File.Create(book)
            workbook.Write(file)
        End Using
        Assert.That(New RoomAuto().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of AutoRoomForm)().Single()
        Try
            ' the window's import, once its rules are shown
            Using boxes As New MessageBoxWatcher(), files As New FileDialogDriver(book)
                form.ImportExcel(Nothing, Nothing)
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
        End Try
        Assert.That(doc.GetElement(CType(Decorate.m_roomDataCol("卧室"), RoomSettingData).LdmId).Name, [Is].EqualTo("地砖40"))
    End Sub
End Class
