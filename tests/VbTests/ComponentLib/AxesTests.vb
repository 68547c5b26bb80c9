Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) 轴网: 绘制轴网 (MainForm → ReckonFormClass.SetComponentMode(AxesDraw) → DrawAxesClass: the axis
    ''' grid dialog CreateAxesForm, then a click on the axis paper places the grid).
    ''' </summary>
    <TestFixture>
    Public Class AxesTests

        <Test>
        Public Sub AGridFromTheDialogIsPlacedAtTheClickWithItsBubblesAndDimensions()
            Using p As New ComponentProject("轴网")
                ' 下开间 two spans of 6000 (axes 1 to 3), 左进深 one span of 4500 (A, B); up and right unlabelled
                Using t = ComponentProject.Answer(Of CreateAxesForm)(
                    Sub(f)
                        f.grdDown.Rows(0).Cells(1).Value = 6000
                        f.grdDown.Rows(0).Cells(2).Value = 2
                        f.grdLeft.Rows(0).Cells(1).Value = 4500
                        f.AxesOrder.UD_AxesOrder(f.grdDown, f.grdUp)
                        f.AxesOrder.LR_AxesOrder(f.grdLeft, f.grdRight)
                        f.CheckBoxUp.Checked = False
                        f.CheckBoxRight.Checked = False
                        f.BtnOk.PerformClick()
                    End Sub)
                    p.Reckon.SetComponentMode(ComponentType.AxesDraw)
                End Using
                Click(p.Reckon, New PointDouble(1000, 2000))

                ' the paper's axis layer (paper 1, layer 1): three axes across, two along, each spanning the grid
                Dim axes = p.Objects(100001).Values.ToList()
                Dim byCaption = axes.ToDictionary(Function(a) a.Value.caption, Function(a) CType(a.Key, PolyLineBlock).ps)
                Assert.That(byCaption.Keys, [Is].EquivalentTo({"1", "2", "3", "A", "B"}))
                Assert.That(byCaption("2"), [Is].EqualTo({New PointDouble(7000, 2000), New PointDouble(7000, 6500)}))
                Assert.That(byCaption("B"), [Is].EqualTo({New PointDouble(1000, 6500), New PointDouble(13000, 6500)}))
                ' every record carries the grid's id (negated), which prj_axes keeps with its settings
                Dim grid As DataRow = p.Rows("select id, pid, axestype, angle, eddy from prj_axes")(0)
                Assert.That(axes.Select(Function(a) a.Value.type).Distinct(), [Is].EqualTo({-CInt(grid("id"))}))
                Assert.That({CInt(grid("pid")), CInt(grid("axestype")), CInt(grid("angle"))}, [Is].EqualTo({1, 1, 90}))
                ' bubbles below the axes of the down side and left of those of the left side (first end), none
                ' above or right; a bubble shares its axis' fid
                Dim bubbles = p.Objects(100003)
                Assert.That(bubbles.Count, [Is].EqualTo(5))
                Dim bubbleOf2 As GraphicsBlock = bubbles(axes.Single(Function(a) a.Value.caption = "2").Value.fid).Key
                Assert.That(Func.ComponentMath.GetOriginPtByMbr(bubbleOf2.DblMbr), [Is].EqualTo(New PointDouble(7000, -700)))
                Assert.That(p.Objects(100006), [Is].Empty)
                ' the span dimensions of the labelled sides and their totals
                Dim dims = p.Objects(100008).Values.Select(Function(d) d.Value.caption).ToList()
                Assert.That(dims, [Is].EquivalentTo({"6000", "6000", "4500"}))
                Assert.That(p.Objects(100010).Count, [Is].EqualTo(2))
                ' the spans are kept per side for the grid
                Dim spans = p.Rows("select type, startlabel, endlabel, distance from prj_axes_line order by type, id")
                Assert.That(spans.Cast(Of DataRow)().Select(Function(r) r(0) & ":" & r(1) & "-" & r(2) & "=" & r(3)),
                            [Is].EqualTo({"Down:1-2=6000", "Down:2-3=6000", "Left:A-B=4500"}))
            End Using
        End Sub
    End Class
End Namespace
