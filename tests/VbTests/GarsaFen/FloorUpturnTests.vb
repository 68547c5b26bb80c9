Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 楼地面起卷 (DecorateLDMQJ), behind its licence check: the command's Decorate.Init for the upturn class, then
''' its window (LDMQJForm) and event (LDMQJEx): with an upturn type chosen, 选板布置 on a picked slab puts a wall of that
''' type, as high as the type's 起卷高度, along each edge of the slab.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorUpturnTests
    <Test>
    Public Sub FloorUpturn_APickedSlabGetsAnUpturnWallOfTheTypesHeightAlongEachEdge()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                    <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
                <WallType id="4" name="起卷20" width="20"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim upturn As Element = doc.GetElement(New ElementId(4))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(upturn, RevitDBOClass.GetEntity("装饰构件", doc))
                        RevitDBOClass.SetPropertyValue(upturn, "构件类型", "装饰构件", doc)
                        RevitDBOClass.SetPropertyValue(upturn, "起卷高度", "300", doc)
                    End Sub)

        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Dim form As New LDMQJForm
        Using boxes As New MessageBoxWatcher()
            Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, Decorate.ldmqjClassid), [Is].True)
            form.Init(Decorate.m_activeDoc)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        form.Show()
        Try
            Assert.That(form.TypeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)), [Is].EqualTo({"起卷20"}))
            Assert.That(CStr(form.TypeGrid.Rows(0).Cells(2).Value), [Is].EqualTo("300"))
            form.TypeGrid.Rows(0).Selected = True
            ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(8)})
            ' asked whether to look at the result in 3D: No
            Using boxes As New MessageBoxWatcher(DialogResult.No)
                form.Controls.OfType(Of Button)().First(Function(b) b.Text = "选板布置").PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}))
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Dim walls = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.GetTypeId().IntegerValue = 4).ToList()
        Assert.That(walls.Count, [Is].EqualTo(4))
        Dim lengths = walls.Select(Function(w) Math.Round(CType(w.Location, LocationCurve).Curve.Length / Mm)).OrderBy(Function(l) l)
        Assert.That(lengths, [Is].EqualTo({3000, 3000, 4000, 4000}))
        For Each w In walls
            Assert.That(w.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(300).Within(0.5))
        Next
    End Sub

    ''' <summary>
    ''' 选房间布置's window (AutoLDMQJForm) lists each room name once; its row reads and writes the 起卷批量高度 of a room of
    ''' that name, also when two rooms share a name.
    ''' </summary>
    <Test>
    Public Sub FloorUpturnByRoom_EachNameRowHoldsTheHeightOfARoomOfThatName()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Room id="10" number="1" level="2"><Param builtIn="ROOM_NAME" value="卧室"/>
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Room>
                <Room id="11" number="2" level="2"><Param builtIn="ROOM_NAME" value="卧室"/>
                    <Line from="3000,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,3000,0"/>
                    <Line from="6000,3000,0" to="3000,3000,0"/><Line from="3000,3000,0" to="3000,0,0"/>
                </Room>
                <Room id="12" number="3" level="2"><Param builtIn="ROOM_NAME" value="厨房"/>
                    <Line from="6000,0,0" to="9000,0,0"/><Line from="9000,0,0" to="9000,3000,0"/>
                    <Line from="9000,3000,0" to="6000,3000,0"/><Line from="6000,3000,0" to="6000,0,0"/>
                </Room>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each pair In {({10, "200"}), ({11, "200"}), ({12, "300"})}
                            Dim room = doc.GetElement(New ElementId(CInt(pair(0))))
                            RevitDBOClass.AddProperty(room, RevitDBOClass.GetEntity("房间", doc))
                            RevitDBOClass.SetPropertyValue(room, "起卷批量高度", CStr(pair(1)), doc)
                        Next
                    End Sub)
        FuncIxreVik.PubModule.doc = doc   ' what the add-in's start hands the shared code for the open document
        Dim form As New AutoLDMQJForm
        form.Init(doc, doc.Application, New List(Of Level) From {CType(doc.GetElement(New ElementId(2)), Level)})
        form.Show()
        Try
            Dim rows = form.TypeGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & ":" & CStr(r.Cells(2).Value))
            Assert.That(rows, [Is].EqualTo({"卧室:200", "厨房:300"}))
            ' a height typed into the 厨房 row goes to the kitchen
            form.TypeGrid.Rows(1).Cells(2).Value = "250"
        Finally
            form.Close()
            form.Dispose()
        End Try
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(12)), "起卷批量高度", doc), [Is].EqualTo("250"))
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(11)), "起卷批量高度", doc), [Is].EqualTo("200"))
    End Sub
End Class
