Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 梁, 圈/反/过梁 and 门窗洞 on a project made through 新建工程, with the shipped library only: on the
    ''' paper 结构平面图 梁 → 绘制梁, 生成梁 (along an axis of the grid drawn first), 弧形梁（三点） and 弧形梁（弦加半径） lay
    ''' KL1 (250 x 500) on the beam layers 301 (centre), 302 (outline) and 303 (name); on the paper 建筑平面图, on walls
    ''' drawn with 绘制墙 (QTWQ1, 240), 门窗洞 → 布门窗洞 and 中点布门窗洞 place M1 (900) and C1 on the layers 501-503,
    ''' and 圈/反/过梁 → 布置圈梁, 布置反梁, 布置过梁, 自动布置过梁 and 布置窗台 lay QL1, FL1, GL1 and CT1 on the layers
    ''' 308-310.
    ''' </summary>
    <TestFixture>
    Public Class BeamDoorTests

        <Test>
        Public Sub BeamsAreDrawnMadeFromAnAxisAndLaidAsArcs()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                ' 轴网 → 绘制轴网: axes 1 and 2 at x 1000 and 7000, A and B at y 2000 and 6500
                p.DrawAxes()

                p.Main.ComboPaperType.SelectedIndex = 2
                Dim centres As Integer = p.PaperLayer(2, 301)
                Dim outlines As Integer = p.PaperLayer(2, 302)
                Dim names As Integer = p.PaperLayer(2, 303)
                Dim known As New List(Of Integer)
                Dim added = Function(fno As Integer) p.Objects(fno).Where(Function(o) Not known.Contains(o.Key)).Select(Function(o) o.Value).ToList()
                Dim box = Function(b As GraphicsBlock) New Double() {b.DblMbr.XMin, b.DblMbr.YMin, b.DblMbr.XMax, b.DblMbr.YMax}

                ' 绘制梁: two points and a right click; KL1 centred on them
                p.Main.mnDrawGirder.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawGirder))
                Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("框架梁"))
                Click(p.Cad, New PointDouble(1000, 4000))
                Click(p.Cad, New PointDouble(7000, 4000))
                RightClick(p.Cad)
                Dim drawn = added(centres)
                Assert.That(drawn.Count, [Is].EqualTo(1))
                Assert.That(CType(drawn(0).Key, PolyLineBlock).ps, [Is].EqualTo({New PointDouble(1000, 4000), New PointDouble(7000, 4000)}))
                Assert.That(box(added(outlines).Single().Key), [Is].EqualTo({1000.0, 3875.0, 7000.0, 4125.0}).Within(0.001))
                known.AddRange(p.Objects(centres).Keys)

                ' 生成梁: the axis A picked (a click on it), a right click lays the beam along it
                p.Main.mnCreateGirder.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.CreateGirder))
                Click(p.Cad, New PointDouble(4000, 2000))
                RightClick(p.Cad)
                Assert.That(added(centres).Count, [Is].EqualTo(1))
                Assert.That(box(added(outlines).Single().Key), [Is].EqualTo({1000.0, 1875.0, 7000.0, 2125.0}).Within(0.001))
                known.AddRange(p.Objects(centres).Keys)

                ' 弧形梁（弦加半径） (DrawArcGirderClass1): the chord's two ends, then a third point; the circle's centre is
                ' the third point's foot on the chord's perpendicular bisector, its radius the distance to the ends
                p.Main.弧形梁弦加半径ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawArcGirder1))
                Click(p.Cad, New PointDouble(20000, 20000))
                Click(p.Cad, New PointDouble(26000, 20000))
                Click(p.Cad, New PointDouble(23000, 24000))
                Dim arc1 = added(centres)
                Assert.That(arc1.Count, [Is].EqualTo(1))
                Assert.That(arc1(0).Key, [Is].InstanceOf(Of ArcBlock)())
                Assert.That(box(arc1(0).Key), [Is].EqualTo({18000.0, 19000.0, 28000.0, 29000.0}).Within(1))
                known.AddRange(p.Objects(centres).Keys)

                ' 弧形梁（三点） (DrawArcGirderClass): three points on the arc, start, middle and end
                p.Main.弧形梁三点ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawArcGirder))
                Click(p.Cad, New PointDouble(20000, 30000))
                Click(p.Cad, New PointDouble(25000, 35000))
                Click(p.Cad, New PointDouble(30000, 30000))
                Dim arc2 = added(centres)
                Assert.That(arc2.Count, [Is].EqualTo(1))
                Assert.That(arc2(0).Key, [Is].InstanceOf(Of ArcBlock)())
                Assert.That(box(arc2(0).Key), [Is].EqualTo({20000.0, 25000.0, 30000.0, 35000.0}).Within(1))

                ' four beams of the one entry of KL1 (pub id 28) on the paper, each with its outline and its name
                Assert.That(p.Objects(outlines).Count, [Is].EqualTo(4))
                Assert.That(p.Objects(names).Values.Select(Function(n) n.Value.caption), [Is].EqualTo({"KL1", "KL1", "KL1", "KL1"}))
                Assert.That(p.Rows("select id from ins_cpt_item where pub_id=28").Count, [Is].EqualTo(1))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub RingReverseLintelAndSillBeamsAreLaidOnWallsAndOpenings()
            ' the blank project with floor 1, 3000 high (a lintel goes over an opening whose top stays below the wall's
            ' top; a new project's 基础层 is 0 high)
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                p.Main.ComboPaperType.SelectedIndex = 3
                ' walls: the doors' (y 0), the window's (y 5000), the ring beam's (y 10000), the reverse beam's (y 15000)
                For Each y As Double In {0.0, 5000.0, 10000.0, 15000.0}
                    DrawWall(p, New PointDouble(-1000, y), New PointDouble(9000, y))
                Next
                Assert.That(p.Objects(p.PaperLayer(3, 201)).Count, [Is].EqualTo(4))
                ' 布门窗洞: M1 at x 2000 and at x 6000 on the first wall, then (class 窗) C1 at x 4500 on the second
                p.Main.mnSetMCD.PerformClick()
                PlaceOpening(p, New PointDouble(500, 0), New PointDouble(2000, 300))
                PlaceOpening(p, New PointDouble(500, 0), New PointDouble(6000, 300))
                p.Main.CtlProper.ComboClass.SelectedIndex = 1
                PlaceOpening(p, New PointDouble(500, 5000), New PointDouble(4500, 5300))
                Dim openings = p.Objects(p.PaperLayer(3, 503)).Values.Select(Function(o) o.Value.caption)
                Assert.That(openings, [Is].EquivalentTo({"M1", "M1", "C1"}))
                Dim labels As Integer = p.PaperLayer(3, 310)
                Dim captions = Function() p.Objects(labels).Values.Select(Function(o) o.Value.caption).ToList()

                ' 布置圈梁: the third wall picked, a right click lays QL1 along it
                p.Main.布置圈梁ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.LabLoopGirder))
                Click(p.Cad, New PointDouble(4500, 10000))
                RightClick(p.Cad)
                Assert.That(captions(), [Is].EquivalentTo({"QL1"}))

                ' 布置反梁: the fourth wall, FL1
                p.Main.布置反梁ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.LabReverseGirder))
                Click(p.Cad, New PointDouble(4500, 15000))
                RightClick(p.Cad)
                Assert.That(captions(), [Is].EquivalentTo({"QL1", "FL1"}))

                ' 布置过梁: the door at x 2000 picked, a right click lays GL1 over it
                p.Main.布置过梁ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.LabCrossGirder))
                Click(p.Cad, New PointDouble(2000, 0))
                RightClick(p.Cad)
                Assert.That(captions(), [Is].EquivalentTo({"QL1", "FL1", "GL1"}))

                ' 自动布置过梁: the dialog's first span row (0 to 1200) given GL1; the other door (900) gets it, the
                ' door that has one and the window (1500) do not
                Using t = DalvonoProject.Answer(Of AutoGriderForm)(
                    Sub(f)
                        f.DataGridView1.Rows(0).Cells(3).Value = "GL1(120)"
                        f.OK.PerformClick()
                    End Sub)
                    p.Main.自动布置过梁ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(captions(), [Is].EquivalentTo({"QL1", "FL1", "GL1", "GL1"}))

                ' 布置窗台: the window picked, a right click, then a click on the side the sill goes to
                p.Main.布置窗台ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawCT))
                Click(p.Cad, New PointDouble(4500, 5000))
                RightClick(p.Cad)
                Click(p.Cad, New PointDouble(4500, 5600))
                Assert.That(captions(), [Is].EquivalentTo({"QL1", "FL1", "GL1", "GL1", "CT1"}))
                Assert.That(p.Objects(p.PaperLayer(3, 308)).Count, [Is].EqualTo(5))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub DoorsAndWindowsArePlacedOnAWallAndAtItsMiddle()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                p.Main.ComboPaperType.SelectedIndex = 3
                DrawWall(p, New PointDouble(-1000, 0), New PointDouble(9000, 0))
                DrawWall(p, New PointDouble(0, 5000), New PointDouble(6000, 5000))
                Dim lines As Integer = p.PaperLayer(3, 501)
                Dim names As Integer = p.PaperLayer(3, 503)

                ' 布门窗洞 (class 门, M1): the wall picked, then the point on it; the door's line runs 900 along the wall
                ' from that point
                p.Main.mnSetMCD.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.LabMCD))
                Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("门"))
                PlaceOpening(p, New PointDouble(500, 0), New PointDouble(2000, 300))
                Dim door = p.Objects(lines).Values.Single()
                Dim mbr As MBRDoubleVar = door.Key.DblMbr
                Assert.That({mbr.XMax - mbr.XMin, mbr.YMin, mbr.YMax}, [Is].EqualTo({900.0, 0.0, 0.0}).Within(0.001))
                Assert.That(System.Math.Min(System.Math.Abs(mbr.XMin - 2000), System.Math.Abs(mbr.XMax - 2000)), [Is].LessThan(1))
                Assert.That(p.Objects(names).Values.Single().Value.caption, [Is].EqualTo("M1"))

                ' the class 窗 chosen in the panel: C1 at x 5000 on the same wall
                p.Main.CtlProper.ComboClass.SelectedIndex = 1
                PlaceOpening(p, New PointDouble(500, 0), New PointDouble(5000, 300))
                Assert.That(p.Objects(names).Values.Select(Function(o) o.Value.caption), [Is].EquivalentTo({"M1", "C1"}))

                ' 中点布门窗洞 (the class 门 again): the second wall picked, a right click puts M1 centred on its middle
                p.Main.mnMidSetMCD.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.MidLabMCD))
                p.Main.CtlProper.ComboClass.SelectedIndex = 0
                Click(p.Cad, New PointDouble(500, 5000))
                RightClick(p.Cad)
                Assert.That(p.Objects(names).Values.Select(Function(o) o.Value.caption), [Is].EquivalentTo({"M1", "C1", "M1"}))
                ' centred on the wall's middle (3000, 5000)
                Dim middle As MBRDoubleVar = p.Objects(lines).Values.Single(Function(o) o.Key.DblMbr.YMin > 4000).Key.DblMbr
                Assert.That({middle.XMin, middle.YMin, middle.XMax, middle.YMax}, [Is].EqualTo({2550.0, 5000.0, 3450.0, 5000.0}).Within(0.001))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        ''' <summary>墙 → 绘制墙 (the panel's first class, 砌体外墙 QTWQ1): the two ends clicked, then a right click.</summary>
        Private Shared Sub DrawWall(p As DalvonoProject, a As PointDouble, b As PointDouble)
            p.Main.绘制墙ToolStripMenuItem.PerformClick()
            Click(p.Cad, a)
            Click(p.Cad, b)
            RightClick(p.Cad)
        End Sub

        ''' <summary>布门窗洞 (already entered): a click picks the wall, the next places the panel's opening at its point.</summary>
        Private Shared Sub PlaceOpening(p As DalvonoProject, onWall As PointDouble, at As PointDouble)
            Click(p.Cad, onWall)
            Click(p.Cad, at)
        End Sub
    End Class
End Namespace
