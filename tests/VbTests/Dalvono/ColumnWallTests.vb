Imports CadLib
Imports ComponentLib
Imports NUnit.Framework
Imports VbTests.ComponentLibTests.ToolInput

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 柱 and 墙 (columns and walls) on a project made through 新建工程, with the component library that
    ''' the blank project ships: 柱 → 点击布置柱, 生成柱 and 自动布置构造柱 on the paper 柱网平面图 (column layer 101),
    ''' and 墙 → 生成墙, 绘制弧形墙（三点）, 绘制弧形墙（弦加半径） and 绘制墙 on the paper 建筑平面图 (wall centre
    ''' line 201, name label 204), each by clicks through the drawing; the grid that 生成柱 and 生成墙 work from is drawn
    ''' as 轴网 → 绘制轴网 draws it (lines x 1000, 7000 and y 2000, 6500), and the columns are kept through 保存 and
    ''' 打开工程.
    ''' </summary>
    <TestFixture>
    Public Class ColumnWallTests

        <Test>
        Public Sub ColumnsAreClickedGeneratedOnTheAxesAndSetAtTheWallEndsThenKept()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                p.DrawAxes()
                Assert.That(p.Objects(p.PaperLayer(0, 1)).Count, [Is].EqualTo(4))

                ' 柱网平面图, 柱 → 点击布置柱: the class 框架柱 with KZ1 (600 x 600), centred on the click
                p.Main.ComboPaperType.SelectedIndex = 1
                Dim columns As Integer = p.Cad.GetRealFno(p.Cad.CurPaper, 101)
                p.Main.mnDrawPole.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawZ))
                Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("框架柱"))
                Click(p.Cad, New PointDouble(4000, 4250))
                Assert.That(Boxes(p, columns), [Is].EqualTo({"3700,3950,4300,4550"}))

                ' 柱 → 生成柱: a window over the grid (a click beside it, a click across it) puts KZ1 on its four crossings
                Dim before As List(Of Integer) = p.Objects(columns).Keys.ToList()
                p.Main.mnCreatePole.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.CreatePole))
                Click(p.Cad, New PointDouble(0, 1000))
                Click(p.Cad, New PointDouble(8000, 7500))
                Dim crossings = Added(p, columns, before)
                Assert.That(crossings.Select(Function(c) Box(c.Key)),
                            [Is].EquivalentTo({"700,1700,1300,2300", "6700,1700,7300,2300", "700,6200,1300,6800", "6700,6200,7300,6800"}))
                Assert.That(crossings.Select(Function(c) c.Value.caption), Has.All.EqualTo("KZ1"))

                ' 保存: the column layer is written beside the project database; 打开工程 reads the five columns back
                p.Main.mniSave.PerformClick()
                Dim layerFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(p.ProjectFile), columns & ".DAM")
                Assert.That(IO.File.Exists(layerFile), [Is].True, layerFile)
                Dim kept As String() = Boxes(p, columns)
                Assert.That(kept.Length, [Is].EqualTo(5))
                p.OpenAgain()
                Assert.That(Boxes(p, columns), [Is].EquivalentTo(kept))
                Assert.That(p.Objects(columns).Values.Select(Function(c) c.Value.caption), Has.All.EqualTo("KZ1"))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub ConstructionColumnsAreSetAtTheFreeWallEndsOfTheFloor()
            ' the blank project with floor 1's papers (自动布置构造柱 works above ground, on the walls of the current floor)
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                ' a wall with two free ends on 建筑平面图 (墙 → 绘制墙: 砌体外墙 QTWQ1, 240 thick; two clicks, a right click)
                p.Main.ComboPaperType.SelectedIndex = 3
                p.Main.绘制墙ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(10000, 2000))
                Click(p.Cad, New PointDouble(16000, 2000))
                RightClick(p.Cad)
                Assert.That(p.Objects(p.PaperLayer(3, 201)).Count, [Is].EqualTo(1))

                ' 柱网平面图 with a KZ1 (点击布置柱), then 柱 → 自动布置构造柱, its dialog answered 确定 (all four kinds of node
                ' ticked): a 构造柱 as thick as the wall, the library's GZ1 (240 x 240), on each free wall end
                Dim columns As Integer = p.PaperLayer(1, 101)
                Dim before As New List(Of Integer) From {p.PlaceColumn(4000, 8000)}
                Using t = DalvonoProject.Answer(Of AutoPole)(Sub(f) f.ButtonOk.PerformClick())
                    p.Main.自动布置构造柱ToolStripMenuItem.PerformClick()
                End Using
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.AutoPoleSet))
                Dim wallEnds = Added(p, columns, before)
                Assert.That(wallEnds.Select(Function(c) Box(c.Key)), [Is].EquivalentTo({"9880,1880,10120,2120", "15880,1880,16120,2120"}))
                Assert.That(wallEnds.Select(Function(c) c.Value.caption), Has.All.EqualTo("GZ1"))
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub ConstructionColumnsAreSetAtTheCornerOfTwoWallsAndAtTheirFreeEnds()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                ' two walls of QTWQ1 that meet in a corner at (16000, 2000) (墙 → 绘制墙, each two clicks and a right click)
                p.Main.ComboPaperType.SelectedIndex = 3
                For Each wall In {({10000.0, 2000.0, 16000.0, 2000.0}), ({16000.0, 2000.0, 16000.0, 8000.0})}
                    p.Main.绘制墙ToolStripMenuItem.PerformClick()
                    Click(p.Cad, New PointDouble(wall(0), wall(1)))
                    Click(p.Cad, New PointDouble(wall(2), wall(3)))
                    RightClick(p.Cad)
                Next
                Assert.That(p.Objects(p.PaperLayer(3, 201)).Count, [Is].EqualTo(2))

                ' 自动布置构造柱 answered 确定: one 构造柱 on each of the three wall nodes, the shared corner once
                Dim columns As Integer = p.PaperLayer(1, 101)
                Dim before As New List(Of Integer) From {p.PlaceColumn(4000, 8000)}
                Using t = DalvonoProject.Answer(Of AutoPole)(Sub(f) f.ButtonOk.PerformClick())
                    p.Main.自动布置构造柱ToolStripMenuItem.PerformClick()
                End Using
                Dim nodes = Added(p, columns, before)
                Assert.That(nodes.Count, [Is].EqualTo(3), String.Join(" ", nodes.Select(Function(c) Box(c.Key))))
                For Each node In {New PointDouble(10000, 2000), New PointDouble(16000, 2000), New PointDouble(16000, 8000)}
                    Assert.That(nodes.Where(Function(c) c.Key.DblMbr.XMin <= node.X AndAlso node.X <= c.Key.DblMbr.XMax AndAlso
                                                        c.Key.DblMbr.YMin <= node.Y AndAlso node.Y <= c.Key.DblMbr.YMax).Count(), [Is].EqualTo(1))
                Next
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub WallsAreGeneratedOnTheAxesDrawnAsArcsAndDrawnStraight()
            Using p As New DalvonoProject(settings:=AddressOf DalvonoProject.FillNewProject), watcher As New MessageBoxWatcher()
                p.DrawAxes()
                Assert.That(p.Objects(p.PaperLayer(0, 1)).Count, [Is].EqualTo(4))
                Dim walls As Integer = p.PaperLayer(3, 201)
                p.Main.ComboPaperType.SelectedIndex = 3

                ' 墙 → 生成墙: the class 砌体外墙 with QTWQ1; a window over the grid, then a right click: a wall on each axis
                p.Main.生成墙ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.CreateWall))
                Assert.That(p.Main.CtlProper.ComboClass.Text, [Is].EqualTo("砌体外墙"))
                Click(p.Cad, New PointDouble(0, 1000))
                Click(p.Cad, New PointDouble(8000, 7500))
                RightClick(p.Cad)
                Dim generated = p.Objects(walls).Values.ToList()
                Assert.That(generated.Count, [Is].EqualTo(4))
                Assert.That(generated.Select(Function(w) w.Value.caption), Has.All.EqualTo("QTWQ1"))
                Dim xs = generated.SelectMany(Function(w) {w.Key.DblMbr.XMin, w.Key.DblMbr.XMax})
                Dim ys = generated.SelectMany(Function(w) {w.Key.DblMbr.YMin, w.Key.DblMbr.YMax})
                Assert.That({xs.Min(), ys.Min(), xs.Max(), ys.Max()}, [Is].EqualTo({1000.0, 2000.0, 7000.0, 6500.0}).Within(120))

                ' 绘制弧形墙（三点）: the start, a point on the arc, the end: centre (4000, 14000), radius 3000
                Dim before As List(Of Integer) = p.Objects(walls).Keys.ToList()
                p.Main.绘制弧形墙三点ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.ArcWallThree))
                Click(p.Cad, New PointDouble(1000, 14000))
                Click(p.Cad, New PointDouble(4000, 17000))
                Click(p.Cad, New PointDouble(7000, 14000))
                AssertArcWall(Added(p, walls, before), "1000,11000,7000,17000", 14000)

                ' 绘制弧形墙（弦加半径）: the chord's two ends, then the point that sets the radius (on the chord, so half of it)
                before = p.Objects(walls).Keys.ToList()
                p.Main.绘制弧形墙弦加半径ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.ArcWall))
                Click(p.Cad, New PointDouble(1000, 22000))
                Click(p.Cad, New PointDouble(7000, 22000))
                Click(p.Cad, New PointDouble(4000, 22000))
                AssertArcWall(Added(p, walls, before), "1000,19000,7000,25000", 22000)

                ' every wall has its name label, under its fid
                Assert.That(p.Objects(p.PaperLayer(3, 204)).Keys, [Is].EquivalentTo(p.Objects(walls).Keys))

                ' 墙 → 绘制墙: two clicks and a right click; the wall is centred (居中) on the clicked line
                before = p.Objects(walls).Keys.ToList()
                p.Main.绘制墙ToolStripMenuItem.PerformClick()
                Assert.That(ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentType.DrawWall))
                Click(p.Cad, New PointDouble(1000, 10000))
                Click(p.Cad, New PointDouble(7000, 10000))
                RightClick(p.Cad)
                Dim straight = Added(p, walls, before)
                Assert.That(straight.Select(Function(w) Box(w.Key)), [Is].EqualTo({"1000,10000,7000,10000"}))
                Assert.That(straight.Single().Value.caption, [Is].EqualTo("QTWQ1"))
                Assert.That(p.Objects(p.PaperLayer(3, 204)).ContainsKey(straight.Single().Value.fid), [Is].True)
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub AnArcWallDrawnOverPartOfAnotherOnItsCircleLeavesNoOverlap()
            Using p As New DalvonoProject(), watcher As New MessageBoxWatcher()
                Dim walls As Integer = p.PaperLayer(3, 201)
                p.Main.ComboPaperType.SelectedIndex = 3
                ' 绘制弧形墙（三点）: the upper half of the circle round (4000, 14000), radius 3000
                p.Main.绘制弧形墙三点ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(1000, 14000))
                Click(p.Cad, New PointDouble(4000, 17000))
                Click(p.Cad, New PointDouble(7000, 14000))
                ' the same wall again over the half's right quarter, from (7000, 14000) up to (4000, 17000): the half
                ' gives that quarter up, and the two, of one kind and on one circle, join again into the half
                p.Main.绘制弧形墙三点ToolStripMenuItem.PerformClick()
                Click(p.Cad, New PointDouble(7000, 14000))
                Click(p.Cad, New PointDouble(5800, 16400))
                Click(p.Cad, New PointDouble(4000, 17000))
                AssertArcWall(p.Objects(walls).Values.ToList(), "1000,11000,7000,17000", 14000)
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
        End Sub

        ''' <summary>The new arc wall: one arc whose box is its circle's, ending on the horizontal through the centre at x 1000 and 7000.</summary>
        Private Shared Sub AssertArcWall(added As List(Of KeyValuePair(Of GraphicsBlock, GraphyRec)), circle As String, y As Double)
            Assert.That(added.Count, [Is].EqualTo(1))
            Dim arc = added.Single()
            Assert.That(arc.Key, [Is].InstanceOf(Of ArcBlock)())
            Assert.That(Box(arc.Key), [Is].EqualTo(circle))
            Dim s As PointDouble, e As PointDouble
            CType(arc.Key, ArcBlock).GetBegEndPoint(s, e)
            Assert.That({s.X, e.X}.OrderBy(Function(v) v).ToArray(), [Is].EqualTo({1000.0, 7000.0}).Within(1))
            Assert.That({s.Y, e.Y}, Has.All.EqualTo(y).Within(1))
            Assert.That(arc.Value.caption, [Is].EqualTo("QTWQ1"))
        End Sub

        Private Shared Function Added(p As DalvonoProject, fno As Integer, before As List(Of Integer)) As List(Of KeyValuePair(Of GraphicsBlock, GraphyRec))
            Return p.Objects(fno).Where(Function(o) Not before.Contains(o.Key)).Select(Function(o) o.Value).ToList()
        End Function

        Private Shared Function Boxes(p As DalvonoProject, fno As Integer) As String()
            Return p.Objects(fno).Values.Select(Function(o) Box(o.Key)).ToArray()
        End Function

        ''' <summary>The object's extent, rounded to the millimetre: "xmin,ymin,xmax,ymax".</summary>
        Private Shared Function Box(b As GraphicsBlock) As String
            Dim m As MBRDoubleVar = b.DblMbr
            Return String.Join(",", {m.XMin, m.YMin, m.XMax, m.YMax}.Select(Function(v) CLng(Math.Round(v)).ToString()))
        End Function
    End Class
End Namespace
