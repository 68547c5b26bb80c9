Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 轴网 and 柱 (axes and drawing components): the menus of MainForm hand their tool to the component library (ReckonFormClass);
    ''' 保存 writes the drawing into the project folder and 打开工程 reads it back.
    ''' </summary>
    <TestFixture>
    Public Class DrawingTests

        <Test>
        Public Sub DrawAxesFromTheAxisMenuSaveAndOpenTheProjectAgain()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject)
                ' on a project made through 新建工程 (its papers numbered by 工程设置), 轴网 → 绘制轴网: the grid dialog (one
                ' span of 6000 down, one of 4500 left), then a click places it
                p.DrawAxes()

                Dim axisLayer As Integer = p.PaperLayer(0, 1)
                Dim captions = p.Objects(axisLayer).Values.Select(Function(a) a.Value.caption)
                Assert.That(captions, [Is].EquivalentTo({"1", "2", "A", "B"}))
                Assert.That(p.Rows("select id from prj_axes").Count, [Is].EqualTo(1))

                ' 保存: the paper's axis layer is written beside the project database
                p.Main.mniSave.PerformClick()
                Dim layerFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(p.ProjectFile), axisLayer & ".DAM")
                Assert.That(IO.File.Exists(layerFile), [Is].True, layerFile)
                Assert.That(p.Cad.DataChanged, [Is].False)

                ' 打开工程 (the same project, picked in the welcome list): the saved grid is read back from its layer file
                p.OpenAgain()
                Assert.That(p.Objects(axisLayer).Values.Select(Function(a) a.Value.caption), [Is].EquivalentTo({"1", "2", "A", "B"}))
            End Using
        End Sub

        <Test>
        Public Sub ADimensionIsLaidOnItsLayersByTwoPointsAndTheOffset()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject)
                ' 编辑 → 尺寸标注: the measured line from (1000, 2000) to (7000, 2000), then the click that sets it off
                p.Main.尺寸标注ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(1000, 2000))
                Click(p.Cad, New PointDouble(7000, 2000))
                Click(p.Cad, New PointDouble(4000, 3000))
                Assert.That(p.Objects(p.PaperLayer(0, 95)).Count, [Is].EqualTo(1))
                Assert.That(p.Objects(p.PaperLayer(0, 94)).Values.Select(Function(d) d.Value.caption), [Is].EqualTo({"6000"}))
            End Using
        End Sub

        <Test>
        Public Sub TheComponentPanelEntersTheToolItsEntryNames()
            Using p As New DalvonoProject()
                ' the panel's entries (GjControl) hand their command to MainForm's CptSelect, which enters the tool of that name
                Dim pick = Sub(list As ListView, index As Integer)
                               list.Items(index).Selected = True
                               GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
                           End Sub
                pick(p.Main.GjControl1.ListView1, 1)        ' 移动轴网
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.AxesMove))
                pick(p.Main.GjControl1.ListView1, 3)        ' 增加轴线
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.AxesLineAdd))
                ' on the paper 柱网平面图 the column panel: its last entry, 105, 柱批量偏心
                p.Main.ComboPaperType.SelectedIndex = 1
                pick(p.Main.GjControl1.ListView2, 4)
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.ManyOffSet))
            End Using
        End Sub

        <Test>
        Public Sub FloorCopyCopiesAColumnToTheFloorTicked()
            ' floor 2 with its 柱网平面图 (paper 6: floor 2, type 1); the class 框架柱 drawn on the column layer 101
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "insert into prj_floor (floorNum, floorheight, ldm_height) values ('2', 3000, 0)")
                                              DalvonoProject.Exec(db, "insert into prj_paper (id, pid, layerfrom, layerto, name, code, memo) values (6, 1, 2, 2, '柱网平面图', '', '')")
                                          End Sub),
                  watcher As New MessageBoxWatcher()
                p.PlaceColumn(5000, 5000)
                ' 楼层复制 from 柱网平面图 1~1: the floor 2~2 and the class 框架柱 ticked, 确定, then 关闭 (the component
                ' panel lists the paper's components again)
                Using t = DalvonoProject.Answer(Of CopyFloordlg)(
                    Sub(f)
                        f.TreeViewFloor.SetItemChecked(f.TreeViewFloor.Items.IndexOf("2~2"), True)
                        f.TreeViewCom.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "框架柱").Checked = True
                        f.OK_Button.PerformClick()
                        f.Btnclose.PerformClick()
                    End Sub)
                    p.Main.楼层复制ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"楼层复制成功！"}))
                Dim copied = p.Objects(600101).Values.ToList()
                Assert.That(copied.Count, [Is].EqualTo(1))
                Dim mbr As MBRDoubleVar = copied(0).Key.DblMbr
                Assert.That({mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax}, [Is].EqualTo({4700.0, 4700.0, 5300.0, 5300.0}).Within(0.001))
            End Using
        End Sub

        <Test>
        Public Sub TickingALayerWithNoPenCodeShowsItOnTheFloorsPapers()
            ' the layer 柱 holds 暗柱, which has no pen code (prj_layer_sub): it is shown or hidden as a whole; hidden on
            ' the floor's 柱网平面图 (paper 2)
            Using p As New DalvonoProject(Sub(db)
                                              DalvonoProject.Exec(db, "insert into prj_layer (id, name, parentname, layername) values (1, '柱', null, '柱')")
                                              DalvonoProject.Exec(db, "insert into prj_layer (id, name, parentname, layername) values (2, '暗柱', '柱', '柱')")
                                              DalvonoProject.Exec(db, "insert into prj_layer_set (paperid, layername, layershow, layerfilter) values (2, '暗柱', 0, '')")
                                          End Sub)
                ' ticked in the layer panel: shown again on the floor's papers
                p.Main.TreeLayer.Nodes(0).Nodes(0).Nodes(0).Checked = True
                Assert.That(p.Rows("select layershow from prj_layer_set where paperid=2 and layername='暗柱'")(0)(0), [Is].EqualTo(1))
            End Using
        End Sub

        <Test>
        Public Sub ALayerKeyOnAPaperWithoutThatLayersSettingsChangesNothing()
            ' the key K for the class 框架柱 (level 2) of the layer 柱 on 柱网平面图, whose paper has no settings for 柱 yet
            Using p As New DalvonoProject(Sub(db) DalvonoProject.Exec(db, "insert into prj_layer_keyWord (keyword, classname, keylevel, papertype) values ('K', '框架柱', 2, '柱网平面图')")),
                  watcher As New MessageBoxWatcher()
                ' the layer panel closed (查看图层), then K in the drawing (WHotKey.HotKeyDown once the drawing has the focus)
                p.Main.mniViewLayer.PerformClick()
                Dim hotKey As Object = p.Field("hotKey")
                hotKey.GetType().GetMethod("KeyDownDid", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(hotKey, {"框架柱", 2, "柱网平面图"})
                Assert.That(p.Rows("select * from prj_layer_set where layername='柱'").Count, [Is].EqualTo(0))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub
    End Class
End Namespace
