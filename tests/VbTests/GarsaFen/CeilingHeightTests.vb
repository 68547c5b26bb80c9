Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 吊顶高度设置 (NQMSettingCommand; no licence check): with rooms selected in a plan, the window
''' (NQMSettingFrm) lists them by name and shows the ceiling height of the ceilings (天棚) that the rooms keep; 应用
''' writes the height chosen on every ceiling of the rooms of that name (NQMEventHandler).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CeilingHeightTests
    <Test>
    Public Sub CeilingHeight_ApplyWritesTheHeightOnTheCeilingsOfTheSelectedRooms()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <FloorType id="9" name="天棚10" thickness="10"/>
                <Room id="10" number="1" level="2">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Room>
                <Room id="11" number="2" level="2">
                    <Line from="4000,0,0" to="7000,0,0"/><Line from="7000,0,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="4000,3000,0"/><Line from="4000,3000,0" to="4000,0,0"/>
                </Room>
                <Floor id="12" type="9" level="2" offset="2900">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
                <Floor id="13" type="9" level="2" offset="2900">
                    <Line from="4000,0,0" to="7000,0,0"/><Line from="7000,0,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="4000,3000,0"/><Line from="4000,3000,0" to="4000,0,0"/>
                </Floor>
            </Model>)
        ' the program's property sets: the ceilings' and the rooms' (which keep the ids of their finishes)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each pair In {({10, 12}), ({11, 13})}
                            Dim room = doc.GetElement(New ElementId(pair(0)))
                            Dim ceiling = doc.GetElement(New ElementId(pair(1)))
                            room.Parameter(BuiltInParameter.ROOM_NAME).Set("卧室")
                            RevitDBOClass.AddProperty(room, RevitDBOClass.GetEntity("房间", doc))
                            RevitDBOClass.SetPropertyValue(room, "装饰ID集合", pair(1) & ";", doc)
                            RevitDBOClass.AddProperty(ceiling, RevitDBOClass.GetEntity("天棚", doc))
                            RevitDBOClass.SetPropertyValue(ceiling, "构件类型", "天棚", doc)
                            RevitDBOClass.SetPropertyValue(ceiling, "天棚吊顶高度", "3000", doc)
                        Next
                    End Sub)
        ' the project database, with the tables of the components' added items (none here)
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "ceiling-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        For Each statement In {"create table pub_cpt_class (id int, typename nvarchar(50))",
                         "create table sys_cpt_zdy_detail (id int, pid int, countitem nvarchar(50))",
                         "create table sys_cpt_zdy_detail_add (pid int, name nvarchar(50), value float)"}
            Assert.That(db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        SqlDbOperating.SqlPublicModule.g_db = db
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10), New ElementId(11)})

        Assert.That(New NQMSettingCommand().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = NQMSettingFrm.s_from
        Try
            Dim listed = form.tvRoomName.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
            Assert.That(listed, [Is].EqualTo({"卧室(2)"}))
            Assert.That(form.cbDc.Text, [Is].EqualTo("3000"))
            form.cbDc.Text = "2800"
            Using boxes As New MessageBoxWatcher()
                form.Controls.Find("btnApply", True).OfType(Of Button)().Single().PerformClick()
            End Using
        Finally
            form.Close()
            form.Dispose()
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
        End Try
        For Each id In {12, 13}
            Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(id)), "天棚吊顶高度", doc), [Is].EqualTo("2800"))
        Next
    End Sub

    ''' <summary>提取 (the window's pick button): the rooms picked in the plan replace the ones listed.</summary>
    <Test>
    Public Sub CeilingHeight_PickListsThePickedRooms()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <FloorType id="9" name="天棚10" thickness="10"/>
                <Room id="10" number="1" level="2">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Room>
                <Room id="11" number="2" level="2">
                    <Line from="4000,0,0" to="7000,0,0"/><Line from="7000,0,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="4000,3000,0"/><Line from="4000,3000,0" to="4000,0,0"/>
                </Room>
                <Floor id="12" type="9" level="2" offset="2900">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        doc.GetElement(New ElementId(10)).Parameter(BuiltInParameter.ROOM_NAME).Set("卧室")
                        doc.GetElement(New ElementId(11)).Parameter(BuiltInParameter.ROOM_NAME).Set("厨房")
                        Dim ceiling = doc.GetElement(New ElementId(12))
                        RevitDBOClass.AddProperty(ceiling, RevitDBOClass.GetEntity("天棚", doc))
                        RevitDBOClass.SetPropertyValue(ceiling, "构件类型", "天棚", doc)
                    End Sub)
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "ceiling-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim dbFile = IO.Path.Combine(folder, "MainDB.sdf")
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(dbFile, "")
        For Each statement In {"create table pub_cpt_class (id int, typename nvarchar(50))",
                         "create table sys_cpt_zdy_detail (id int, pid int, countitem nvarchar(50))",
                         "create table sys_cpt_zdy_detail_add (pid int, name nvarchar(50), value float)"}
            Assert.That(db.ExecSQLPara(statement, True, ""), [Is].True, statement)
        Next
        SqlDbOperating.SqlPublicModule.g_db = db
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10)})

        Assert.That(New NQMSettingCommand().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = NQMSettingFrm.s_from
        Try
            Assert.That(form.tvRoomName.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"卧室(1)"}))
            ' the user picks the other room
            ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(11)})
            Using boxes As New MessageBoxWatcher()
                form.Controls.Find("btnPick", True).OfType(Of Button)().Single().PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(form.tvRoomName.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EqualTo({"厨房(1)"}))
        Finally
            form.Close()
            form.Dispose()
            SqlDbOperating.SqlPublicModule.g_db = Nothing
            db.Dispose()
        End Try
    End Sub
End Class
