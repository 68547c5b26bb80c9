Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) 柱: 绘制柱 (MainForm → ReckonFormClass.SetComponentMode(DrawZ) → DrawZClass): the component panel
    ''' offers the column classes, the chosen library column is entered on the paper and placed at the click.
    ''' </summary>
    <TestFixture>
    Public Class ColumnTests

        <Test>
        Public Sub AColumnOfTheLibraryIsEnteredOnThePaperAndPlacedAtTheClick()
            Using p As New ComponentProject("柱网平面图"), watcher As New MessageBoxWatcher()
                p.Reckon.SetComponentMode(ComponentType.DrawZ)
                ' the panel offers the column classes and lists the first one's library components
                Assert.That(p.Proper.ComboType.Text, [Is].EqualTo("柱"))
                Assert.That(p.Proper.ComboClass.Text, [Is].EqualTo("框架柱"))
                Assert.That(p.Proper.gridComponent.CurrentRow.Cells(2).Value, [Is].EqualTo("KZ1"))

                Click(p.Reckon, New PointDouble(5000, 5000))

                ' KZ1 is entered on paper 2 (柱网平面图) with its properties
                Dim entries = p.Rows("select id, pid, pub_id from ins_cpt_item")
                Assert.That(entries.Count, [Is].EqualTo(1))
                Assert.That({CInt(entries(0)("pid")), CInt(entries(0)("pub_id"))}, [Is].EqualTo({2, 31}))
                Dim entry As Integer = CInt(entries(0)("id"))
                ' the 600 x 600 outline centred on the click, on the paper's column layer, typed by the entry
                Dim columns = p.Objects(200101).Values.ToList()
                Assert.That(columns.Count, [Is].EqualTo(1))
                Assert.That(columns(0).Value.type, [Is].EqualTo(entry))
                Dim mbr As MBRDoubleVar = columns(0).Key.DblMbr
                Assert.That({mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax}, [Is].EqualTo({4700.0, 4700.0, 5300.0, 5300.0}).Within(0.001))
                ' its label, sharing its fid, and its placing (centre, rotation) kept in lay_pole_Param
                Dim labels = p.Objects(200102)
                Assert.That(labels.Keys, [Is].EqualTo({columns(0).Value.fid}))
                Assert.That(labels.Values(0).Value.caption, [Is].EqualTo("KZ1"))
                Dim placing = p.Rows("select pid, ptx, pty, rotate from lay_pole_Param")
                Assert.That(placing.Count, [Is].EqualTo(1))
                Assert.That(CInt(placing(0)("pid")), [Is].EqualTo(columns(0).Value.status))
                Assert.That({CDbl(placing(0)("ptx")), CDbl(placing(0)("pty")), CDbl(placing(0)("rotate"))}, [Is].EqualTo({5000.0, 5000.0, 0.0}))

                ' a second column that overlaps it is refused; one beside it reuses the entry
                Click(p.Reckon, New PointDouble(5300, 5000))
                Assert.That(watcher.Texts, [Is].EqualTo({"柱重合！"}))
                Click(p.Reckon, New PointDouble(8000, 5000))
                Assert.That(p.Objects(200101).Count, [Is].EqualTo(2))
                Assert.That(p.Rows("select id from ins_cpt_item").Count, [Is].EqualTo(1))
                Assert.That(p.Objects(200101).Values.Select(Function(c) c.Value.type).Distinct(), [Is].EqualTo({entry}))
            End Using
        End Sub

        ''' <summary>
        ''' 名称更换 (ComChangeNameClass → PoleClass.ChangeNameCPT): a column changed to a library column whose sizes are
        ''' missing keeps its old outline and label instead of being deleted with nothing drawn in its place.
        ''' </summary>
        <Test>
        Public Sub AColumnChangedToAColumnWithoutSizesIsKept()
            Using p As New ComponentProject("柱网平面图"), watcher As New MessageBoxWatcher()
                p.Reckon.SetComponentMode(ComponentType.DrawZ)
                Click(p.Reckon, New PointDouble(5000, 5000))
                Dim fid As Integer = p.Objects(200101).Keys.Single()
                ' KZ2 of the same class, entered on the paper, with no size rows
                p.Exec("insert into pub_cpt_item values (2, 32, 'KZ2', '', 1, 2)")
                p.Exec("insert into ins_cpt_item values (90, 2, 32, 2)")

                Dim pole As New PoleClass With {.CadObj = p.Cad}
                pole.ChangeNameCPT({fid}, 90)

                Assert.That(p.Objects(200101).Keys, [Is].EqualTo({fid}))
                Assert.That(p.Objects(200102).Keys, [Is].EqualTo({fid}))
            End Using
        End Sub
    End Class
End Namespace
