Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 装饰 and 杂项 on a project made through 新建工程, with the shipped component library only: a closed ring
    ''' of 240 walls (砌体外墙 QTWQ1, 绘制墙, centred on the clicks 1000..13000 x 1000..10000) on 建筑平面图, a column (KZ1 600 x 600,
    ''' 点击布置柱) on 柱网平面图 and a beam (KL1 250 wide, 绘制梁) on 结构平面图. The decoration tools (梁侧装饰, 布柱装饰,
    ''' 布墙装饰, 踢脚线, 绘制装饰, 房间装饰, 楼地面, 天棚, 屋面装饰) lay their item on the decoration layer 601, captioned
    ''' with the item's name; the building-area tools (绘制/生成/分割建筑面积) keep their outlines on 703 with labels on
    ''' 704, 布置平整场地 copies the clicked area to 705, 绘制外脚手架 draws or generates scaffold lines on 701.
    ''' </summary>
    <TestFixture>
    Public Class DecorationAreaTests

        ''' <summary>The ring of walls on 建筑平面图 (four centre lines on layer 201).</summary>
        Private Shared Sub DrawWallRing(p As DalvonoProject)
            p.Main.ComboPaperType.SelectedIndex = 3
            p.Main.绘制墙ToolStripMenuItem.PerformClick()
            Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("砌体外墙"))
            For Each corner In {New PointDouble(1000, 1000), New PointDouble(13000, 1000), New PointDouble(13000, 10000), New PointDouble(1000, 10000), New PointDouble(1000, 1000)}
                Click(p.Cad, corner)
            Next
            RightClick(p.Cad)
            Assert.That(p.Objects(p.PaperLayer(3, 201)).Count, [Is].EqualTo(4), String.Join(" ", p.Objects(p.PaperLayer(3, 201)).Values.Select(Function(o) o.Key.DblMbr.XMin & "," & o.Key.DblMbr.YMin & "," & o.Key.DblMbr.XMax & "," & o.Key.DblMbr.YMax & ":" & o.Value.caption)))
        End Sub

        ''' <summary>The bounding box {XMin, YMin, XMax, YMax} of the objects.</summary>
        Private Shared Function Box(objs As IEnumerable(Of KeyValuePair(Of GraphicsBlock, GraphyRec))) As Double()
            Dim mbrs = objs.Select(Function(o) o.Key.DblMbr).ToList()
            Return {mbrs.Min(Function(m) m.XMin), mbrs.Min(Function(m) m.YMin), mbrs.Max(Function(m) m.XMax), mbrs.Max(Function(m) m.YMax)}
        End Function

        <Test>
        Public Sub DecorationsAreLaidOnWallsColumnsBeamsAndTheClosedRoom()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                DrawWallRing(p)
                ' 柱网平面图: 柱 → 点击布置柱, KZ1 centred on (5000, 5000)
                p.Main.ComboPaperType.SelectedIndex = 1
                p.Main.mnDrawPole.PerformClick()
                Click(p.Cad, New PointDouble(5000, 5000))
                Assert.That(p.Objects(p.PaperLayer(1, 101)).Count, [Is].EqualTo(1))
                ' 结构平面图: 梁 → 绘制梁, KL1 from (2000, 6000) to (10000, 6000); its outline (layer 302) 125 either side
                p.Main.ComboPaperType.SelectedIndex = 2
                p.Main.mnDrawGirder.PerformClick()
                Click(p.Cad, New PointDouble(2000, 6000))
                Click(p.Cad, New PointDouble(10000, 6000))
                RightClick(p.Cad)
                Assert.That(p.Objects(p.PaperLayer(2, 302)).Count, [Is].EqualTo(1))

                p.Main.ComboPaperType.SelectedIndex = 3
                Dim deco As Integer = p.PaperLayer(3, 601)
                Dim named = Function(caption As String) p.Objects(deco).Values.Where(Function(o) o.Value.caption = caption).ToList()

                ' 梁侧装饰, 靠梁布置: a click on the beam's upper edge lays LCZS1 along that edge
                Using t = DalvonoProject.Answer(Of girderDecodlg)(Sub(f)
                                                                      f.RadioBtnLay.Checked = True
                                                                      f.OK_Button.PerformClick()
                                                                  End Sub)
                    p.Main.梁侧装饰ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(6000, 6125))
                Assert.That(named("LCZS1").Count, [Is].EqualTo(1))
                Assert.That(Box(named("LCZS1")), [Is].EqualTo({2000.0, 6125.0, 10000.0, 6125.0}).Within(0.001))

                ' 布柱装饰, 按柱装饰: a click on the column's edge picks it, the right click lays DLZM1 on its four sides
                Using t = DalvonoProject.Answer(Of PoleDecoDlg)(Sub(f)
                                                                    f.BtnLay.Checked = True
                                                                    f.OK_Button.PerformClick()
                                                                End Sub)
                    p.Main.mnLayPoleDeco.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(5300, 5000))
                RightClick(p.Cad)
                Assert.That(named("DLZM1").Count, [Is].EqualTo(4))
                Assert.That(Box(named("DLZM1")), [Is].EqualTo({4700.0, 4700.0, 5300.0, 5300.0}).Within(0.001))

                ' 布墙装饰, 靠墙布置: a click on the outer face of the bottom wall lays WQM1 on that face
                Using t = DalvonoProject.Answer(Of CreateOutWallDialog)(Sub(f)
                                                                            f.RadioBtnLay.Checked = True
                                                                            f.OK_Button.PerformClick()
                                                                        End Sub)
                    p.Main.mnLayWallDeco.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(6000, 880))
                Assert.That(named("WQM1").Count, [Is].EqualTo(1))
                Dim outer = Box(named("WQM1"))
                Assert.That({outer(1), outer(3)}, [Is].EqualTo({880.0, 880.0}).Within(0.001))

                ' 踢脚线, 靠墙布置: a click on the inner face of the bottom wall lays TJX1 on that face
                Using t = DalvonoProject.Answer(Of TJXDlg)(Sub(f)
                                                               f.RadioBtnLay.Checked = True
                                                               f.BtnOk.PerformClick()
                                                           End Sub)
                    p.Main.踢脚线ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(6000, 1120))
                Assert.That(named("TJX1").Count, [Is].EqualTo(1))
                Dim inner = Box(named("TJX1"))
                Assert.That({inner(1), inner(3)}, [Is].EqualTo({1120.0, 1120.0}).Within(0.001))

                ' 绘制装饰 (class 楼地面, the first offered): four corners and a right click
                p.Main.绘制装饰ToolStripMenuItem.PerformClick()
                Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("楼地面"))
                For Each corner In {New PointDouble(2000, 2000), New PointDouble(4000, 2000), New PointDouble(4000, 4000), New PointDouble(2000, 4000)}
                    Click(p.Cad, corner)
                Next
                RightClick(p.Cad)
                Assert.That(named("LDM1").Count, [Is].EqualTo(1))
                Assert.That(Box(named("LDM1")), [Is].EqualTo({2000.0, 2000.0, 4000.0, 4000.0}).Within(0.001))

                ' 房间装饰, 点选房间装饰: a click inside the ring makes the room FJ1 within the walls' inner faces
                Dim room = {1120.0, 1120.0, 12880.0, 9880.0}
                Using t = DalvonoProject.Answer(Of CreateDecoDialog)(Sub(f)
                                                                         f.RadioBtnRoom.Checked = True
                                                                         f.OK_Button.PerformClick()
                                                                     End Sub)
                    p.Main.mnAreaRoomDeco.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(8000, 3000))
                Assert.That(named("FJ1").Count, [Is].EqualTo(1))
                Assert.That(Box(named("FJ1")), [Is].EqualTo(room).Within(1))

                ' 楼地面: a click in the room lays a second LDM1 over the whole room
                p.Main.楼地面ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(8000, 3000))
                Dim floors = named("LDM1")
                Assert.That(floors.Count, [Is].EqualTo(2))
                Assert.That(floors.Select(Function(o) Box({o})), Has.Some.EqualTo(room).Within(1))

                ' 天棚, 点选生成(按房间): TP1 over the room
                Using t = DalvonoProject.Answer(Of CreateTPdlg)(Sub(f)
                                                                    f.RadioBtnCreate.Checked = True
                                                                    f.OK_Button.PerformClick()
                                                                End Sub)
                    p.Main.天棚ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(8000, 3000))
                Assert.That(named("TP1").Count, [Is].EqualTo(1))
                Assert.That(Box(named("TP1")), [Is].EqualTo(room).Within(1))

                ' 屋面装饰, 点选生成(按房间): WM1 over the room
                Using t = DalvonoProject.Answer(Of CreateWMDialog)(Sub(f)
                                                                       f.RadioBtnCreate.Checked = True
                                                                       f.OK_Button.PerformClick()
                                                                   End Sub)
                    p.Main.屋面装饰ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(8000, 3000))
                Assert.That(named("WM1").Count, [Is].EqualTo(1))
                Assert.That(Box(named("WM1")), [Is].EqualTo(room).Within(1))
                ' Each tool rebuilds the temporary layer: its 3D settings row is replaced, not added again
                Assert.That(p.Rows("select paperid from prj_layer3D_set where layername='临时图层' group by paperid having count(*) > 1").Count, [Is].EqualTo(0))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub BuildingAreasAreDrawnGeneratedSplitAndCarrySiteAndScaffold()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                DrawWallRing(p)
                Dim areas As Integer = p.PaperLayer(3, 703)
                Dim labels As Integer = p.PaperLayer(3, 704)

                ' 绘制建筑面积: the dialog's 绘制建筑面积, four corners on the walls' centre lines and a right click
                Using t = DalvonoProject.Answer(Of JZMJDialog)(Sub(f)
                                                                   f.RadioBtnDraw.Checked = True
                                                                   f.OK_Button.PerformClick()
                                                               End Sub)
                    p.Main.绘制建筑面积ToolStripMenuItem.PerformClick()
                End Using
                For Each corner In {New PointDouble(1000, 1000), New PointDouble(13000, 1000), New PointDouble(13000, 10000), New PointDouble(1000, 10000)}
                    Click(p.Cad, corner)
                Next
                RightClick(p.Cad)
                Assert.That(Box(p.Objects(areas).Values), [Is].EqualTo({1000.0, 1000.0, 13000.0, 10000.0}).Within(0.001))
                Assert.That(p.Objects(labels).Values.Select(Function(l) l.Value.caption), [Is].EqualTo({"JZMJ1"}))

                ' 生成建筑面积 (the dialog's default): confirmed, the drawn area is replaced by the walls' outer outline
                Using t = DalvonoProject.Answer(Of JZMJDialog)(Sub(f)
                                                                   f.RadioBtnCreate.Checked = True
                                                                   f.OK_Button.PerformClick()
                                                               End Sub)
                    p.Main.生成建筑面积ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"将删除原有建筑面积是否继续"}))
                Dim generated = p.Objects(areas).Values.ToList()
                Assert.That(generated.Count, [Is].EqualTo(1))
                Dim g = Box(generated)
                Assert.That(g, [Is].EqualTo({880.0, 880.0, 13120.0, 10120.0}).Within(1))
                Assert.That(p.Objects(labels).Values.Select(Function(l) l.Value.caption), [Is].EqualTo({"JZMJ1"}))

                ' 分割建筑面积: a line across the area at x = 6000 and a right click leave its two halves
                p.Main.分割建筑面积ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(6000, -1000))
                Click(p.Cad, New PointDouble(6000, 11000))
                RightClick(p.Cad)
                Dim halves = p.Objects(areas).Values.Select(Function(o) Box({o})).OrderBy(Function(b) b(0)).ToList()
                Assert.That(halves, [Is].EqualTo({New Double() {g(0), g(1), 6000.0, g(3)}, New Double() {6000.0, g(1), g(2), g(3)}}).Within(1))
                Assert.That(p.Objects(labels).Values.Select(Function(l) l.Value.caption), [Is].EqualTo({"JZMJ1", "JZMJ1"}))

                ' 布置平整场地: a click in the left half copies that area as PZCD1
                p.Main.布置平整场地ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(3000, 4500))
                Dim site = p.Objects(p.PaperLayer(3, 705)).Values.ToList()
                Assert.That(site.Select(Function(s) s.Value.caption), [Is].EqualTo({"PZCD1"}))
                Assert.That(Box(site), [Is].EqualTo({g(0), g(1), 6000.0, g(3)}).Within(1))
                Assert.That(p.Objects(p.PaperLayer(3, 706)).Count, [Is].EqualTo(1))

                ' 绘制外脚手架, 绘制脚手架: a line below the building and a right click
                Dim scaffold As Integer = p.PaperLayer(3, 701)
                Using t = DalvonoProject.Answer(Of WQJSJDialog)(Sub(f)
                                                                    f.RadioBtnDraw.Checked = True
                                                                    f.OK_Button.PerformClick()
                                                                End Sub)
                    p.Main.绘制外脚手架ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(-1000, -1000))
                Click(p.Cad, New PointDouble(13000, -1000))
                RightClick(p.Cad)
                Dim drawn = p.Objects(scaffold).Values.ToList()
                Assert.That(drawn.Select(Function(s) s.Value.caption), [Is].EqualTo({"JSJ1"}))
                Assert.That(Box(drawn), [Is].EqualTo({-1000.0, -1000.0, 13000.0, -1000.0}).Within(0.001))

                ' the same menu, 生成脚手架 (the generation that the menu item 生成外墙脚手架 has no handler for): 飘窗 not
                ' included, the drawn scaffold deleted, one line along each wall's outer face
                Using t = DalvonoProject.Answer(Of WQJSJDialog)(Sub(f)
                                                                    f.RadioBtnCreate.Checked = True
                                                                    f.OK_Button.PerformClick()
                                                                End Sub)
                    p.Main.绘制外脚手架ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"将删除原有建筑面积是否继续", "飘窗的范围也生成外架", "将删除原有脚手架是否继续"}))
                Dim around = p.Objects(scaffold).Values.ToList()
                Assert.That(around.Count, [Is].EqualTo(4))
                Assert.That(around.Select(Function(s) s.Value.caption).Distinct(), [Is].EqualTo({"JSJ1"}))
                Assert.That(Box(around), [Is].EqualTo(g).Within(1))
            End Using
        End Sub
    End Class
End Namespace
