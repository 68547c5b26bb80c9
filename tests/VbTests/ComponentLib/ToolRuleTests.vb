Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>The branches and refusals that the drawing jobs (柱, 梁, 转化轴网) rest on.</summary>
    <TestFixture>
    Public Class ToolRuleTests

        <Test>
        Public Sub AColumnNeedsAComponentOfTheClassFirst()
            Using p As New ComponentProject("柱网平面图"), watcher As New MessageBoxWatcher()
                p.Exec("delete from pub_cpt_item where pid = 2")
                p.Reckon.SetComponentMode(ComponentType.DrawZ)
                Assert.That(watcher.Texts, [Is].EqualTo({"请先增构件"}))
                ' the tool has given up: a click places nothing and enters nothing
                Click(p.Reckon, New PointDouble(5000, 5000))
                Assert.That(p.Objects(200101), [Is].Empty)
                Assert.That(p.Rows("select id from ins_cpt_item").Count, [Is].EqualTo(0))
            End Using
        End Sub

        <Test>
        Public Sub ARightClickBeforeTheBeamsSecondPointLaysNothingAndLeavesTheTool()
            Using p As New ComponentProject("结构平面图")
                p.Reckon.SetComponentMode(ComponentType.DrawGirder)
                Click(p.Reckon, New PointDouble(1000, 2000))
                RightClick(p.Cad)
                Assert.That(p.Objects(300301), [Is].Empty)
                Assert.That(p.Rows("select pid from lay_cpt_property").Count, [Is].EqualTo(0))
                ' the tool is left (its placing window closes): further clicks lay nothing
                Assert.That(OpenFormsNow().OfType(Of GirderAttribute)().Any(Function(f) f.Visible), [Is].False)
                Click(p.Reckon, New PointDouble(0, 0))
                Click(p.Reckon, New PointDouble(0, 4000))
                RightClick(p.Cad)
                Assert.That(p.Objects(300301), [Is].Empty)
            End Using
        End Sub

        <Test>
        Public Sub AnAxisConversionNeedsTheLayerOfTheAxisLines()
            Using p As New ComponentProject("轴网"), watcher As New MessageBoxWatcher()
                p.Reckon.SetComponentMode(ComponentType.AxisChangle)
                Dim convert As AxisFrom = OpenFormsNow().OfType(Of AxisFrom)().Single()
                convert.BtnChange.PerformClick()
                Assert.That(watcher.Texts, [Is].EqualTo({"轴线图层没提取"}))
                Assert.That(p.Rows("select id from prj_axes").Count, [Is].EqualTo(0))
                ' a window conversion (框选转化) asks the same
                convert.BtnSelect.PerformClick()
                Assert.That(watcher.Texts, [Is].EqualTo({"轴线图层没提取", "轴线图层没提取"}))
            End Using
        End Sub

        <Test>
        Public Sub TheDuplicateFinderListsACopiedStripFoundation()
            Using p As New ComponentProject("建筑平面图")
                ' two strip foundations drawn one over the other on the foundation layer (801) of paper 4 (建筑平面图)
                Dim fno As Integer = 400801
                p.Cad.CreateLayerFile(p.ProjectPath, CStr(fno))
                Assert.That(p.Cad.AddLayer(p.ProjectPath & fno & ".DAM", CStr(fno), fno), [Is].True)
                For fid As Integer = 1 To 2
                    Dim strip As New PolyLineBlock With {.ps = {New PointDouble(1000, 2000), New PointDouble(7000, 2000)}}
                    p.Cad.AppendObject(fno, strip, New GraphyRec With {.fid = fid})
                Next
                ' the duplicate finder (GraphyOver) lists the first with its one copy, under the layer it was found on
                p.Reckon.SetComponentMode(ComponentType.GraphyOver)
                Using dlg As FindSameCPTdlg = OpenFormsNow().OfType(Of FindSameCPTdlg)().Single()
                    Assert.That(dlg.grdCPtInfo.Rows.Count, [Is].EqualTo(1))
                    Dim row As DataGridViewRow = dlg.grdCPtInfo.Rows(0)
                    Assert.That({CInt(row.Cells(0).Value), CInt(row.Cells(4).Value), CInt(row.Cells(5).Value)}, [Is].EqualTo({1, 1, fno}))
                End Using
            End Using
        End Sub
    End Class
End Namespace
