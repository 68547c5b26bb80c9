Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 基础 and 板、楼梯 on a project made through 新建工程, with the shipped component library. On the
    ''' paper 建筑平面图 (its kinds include 基础): 绘制基础梁 (JCL1, 250 wide, layers 809–812), 独基承台 at a picked
    ''' point (DJ1, 1500 x 1500, 805/806), 绘制条基 (TJ1, 100 + 2 x 200 wide, 801–804) and 布满堂基 as a rectangle
    ''' (MTJ1, 807/808); none of them needs a wall or an axis under it. On the paper 结构平面图: a closed ring of
    ''' beams (绘制梁, KL1 250 wide), then 自动形成板 (生成板, 按梁生成) lays PB1 over the ring out to the beams' outer
    ''' edges (401/402), and 布置楼梯 lays LT1 (3600 x 2400) centred on the click (404/405).
    ''' </summary>
    <TestFixture>
    Public Class FoundationSlabTests

        <Test>
        Public Sub FoundationsAreDrawnOnTheArchitecturalPlan()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                p.Main.ComboPaperType.SelectedIndex = 3

                ' 基础 → 绘制基础梁: the way (直线, the first, already chosen), then two points and a right click
                Using t = DalvonoProject.Answer(Of JclDlg)(Sub(f) f.AcceptButton.PerformClick())
                    p.Main.绘制基础梁ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.JCL))
                Click(p.Cad, New PointDouble(0, -2000))
                Click(p.Cad, New PointDouble(6000, -2000))
                RightClick(p.Cad)
                Dim centre = p.Objects(p.PaperLayer(3, 809)).Values.Single()
                Assert.That(CType(centre.Key, PolyLineBlock).ps, [Is].EqualTo({New PointDouble(0, -2000), New PointDouble(6000, -2000)}))
                Dim box As MBRDoubleVar = p.Objects(p.PaperLayer(3, 810)).Values.Single().Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({0.0, -2125.0, 6000.0, -1875.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(3, 811)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"JCL1"}))

                ' 独基承台: 选择插入点 (chosen when the dialog opens), a click places the cap centred on it
                Using t = DalvonoProject.Answer(Of LayStyleDlg)(Sub(f) f.BtnOk.PerformClick())
                    p.Main.独基承台ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(3000, 5000))
                box = p.Objects(p.PaperLayer(3, 805)).Values.Single().Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({2250.0, 4250.0, 3750.0, 5750.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(3, 806)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"DJ1"}))

                ' 绘制条基 (居中): two points and a right click; its edges lie 250 either side of the centre line
                p.Main.mnDrawTJ.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawTTJ))
                Click(p.Cad, New PointDouble(0, 10000))
                Click(p.Cad, New PointDouble(6000, 10000))
                RightClick(p.Cad)
                centre = p.Objects(p.PaperLayer(3, 801)).Values.Single()
                Assert.That(CType(centre.Key, PolyLineBlock).ps, [Is].EqualTo({New PointDouble(0, 10000), New PointDouble(6000, 10000)}))
                Assert.That(p.Objects(p.PaperLayer(3, 803)).Count, [Is].EqualTo(1))
                Dim edges = p.Objects(p.PaperLayer(3, 802)).Values.Concat(p.Objects(p.PaperLayer(3, 803)).Values).Select(Function(o) o.Key.DblMbr).ToList()
                Assert.That({edges.Min(Function(m) m.XMin), edges.Min(Function(m) m.YMin), edges.Max(Function(m) m.XMax), edges.Max(Function(m) m.YMax)},
                            [Is].EqualTo({0.0, 9750.0, 6000.0, 10250.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(3, 804)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"TJ1"}))

                ' 布满堂基: 矩形布置, two opposite corners
                Using t = DalvonoProject.Answer(Of MTJStyleDlg)(Sub(f)
                                                                     f.RadioBtn3.Checked = True
                                                                     f.OK_Button.PerformClick()
                                                                 End Sub)
                    p.Main.布满堂基ToolStripMenuItem.PerformClick()
                End Using
                Click(p.Cad, New PointDouble(10000, 0))
                Click(p.Cad, New PointDouble(16000, 4000))
                box = p.Objects(p.PaperLayer(3, 807)).Values.Single().Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({10000.0, 0.0, 16000.0, 4000.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(3, 808)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"MTJ1"}))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub ASlabIsFormedInARingOfBeamsAndAStairIsPlaced()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                p.Main.ComboPaperType.SelectedIndex = 2

                ' 绘制梁: a closed ring of KL1 round 6000 x 4000
                p.Main.mnDrawGirder.PerformClick()
                For Each corner In {New PointDouble(1000, 1000), New PointDouble(7000, 1000), New PointDouble(7000, 5000), New PointDouble(1000, 5000), New PointDouble(1000, 1000)}
                    Click(p.Cad, corner)
                Next
                RightClick(p.Cad)
                Assert.That(p.Objects(p.PaperLayer(2, 301)).Count, [Is].EqualTo(4))

                ' 自动形成板: 生成板, then 按梁生成; the question whether to cover slabs already there is answered OK (not Yes)
                Using t1 = DalvonoProject.Answer(Of StyleBoardDialog)(Sub(f) f.OK_Button.PerformClick()),
                      t2 = DalvonoProject.Answer(Of AutoGenBoardForm)(Sub(f)
                                                                          f.ComboComType.SelectedIndex = 1
                                                                          f.ButtonOk.PerformClick()
                                                                      End Sub)
                    p.Main.mnAutoBoard.PerformClick()
                End Using
                Assert.That(watcher.Texts, [Is].EqualTo({"是否覆盖原有板"}))
                ' the ring's edges are outer edges, so the slab reaches the beams' outer sides (内按中、外按边)
                Dim slab = p.Objects(p.PaperLayer(2, 401)).Values.Single()
                Dim box As MBRDoubleVar = slab.Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({875.0, 875.0, 7125.0, 5125.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(2, 402)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"PB1"}))

                ' 布置楼梯: the angle box stays open (0); a click places LT1, its length along X
                p.Main.布置楼梯ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.Stairs))
                Click(p.Cad, New PointDouble(20000, 2000))
                box = p.Objects(p.PaperLayer(2, 404)).Values.Single().Key.DblMbr
                Assert.That({box.XMin, box.YMin, box.XMax, box.YMax}, [Is].EqualTo({18200.0, 800.0, 21800.0, 3200.0}).Within(0.001))
                Assert.That(p.Objects(p.PaperLayer(2, 405)).Values.Select(Function(o) o.Value.caption), [Is].EqualTo({"LT1"}))
                Assert.That(watcher.Texts.Count, [Is].EqualTo(1))
            End Using
        End Sub
    End Class
End Namespace
