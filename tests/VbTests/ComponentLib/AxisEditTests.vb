Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' S1 (DALVONO) 轴网 menu, the commands on a drawn grid (ReckonFormClass.SetComponentMode: AxesMove, AxesLineAdd,
    ''' AxesLineDel, AxesLineMove, AxesLineRotate, AxesRename, AxesExtenLine, AxesDelete), each by the user's clicks on
    ''' the drawing and the values typed for its tip.
    ''' </summary>
    <TestFixture>
    Public Class AxisEditTests

        ''' <summary>
        ''' 绘制轴网 with a click at (1000, 2000): axes 1, 2, 3 at x = 1000, 7000, 13000 (y 2000 to 6500), A and B at
        ''' y = 2000 and 6500 (x 1000 to 13000), on the axis paper's layer 100001.
        ''' </summary>
        Private Shared Sub DrawGrid(p As ComponentProject)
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
        End Sub

        ''' <summary>The axes of the grid by their label: the ends of each.</summary>
        Private Shared Function Axes(p As ComponentProject) As Dictionary(Of String, PointDouble())
            Return p.Objects(100001).Values.ToDictionary(Function(a) a.Value.caption, Function(a) CType(a.Key, PolyLineBlock).ps)
        End Function

        <Test>
        Public Sub MovingTheGridTakesAllItsAxesFromTheBasePointToTheTarget()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesMove)
                Click(p.Reckon, New PointDouble(7000, 4000))
                Click(p.Reckon, New PointDouble(1000, 2000))
                Click(p.Reckon, New PointDouble(2000, 3000))
                Assert.That(Axes(p)("2"), [Is].EqualTo({New PointDouble(8000, 3000), New PointDouble(8000, 7500)}))
                Assert.That(Axes(p)("B"), [Is].EqualTo({New PointDouble(2000, 7500), New PointDouble(14000, 7500)}))
            End Using
        End Sub

        <Test>
        Public Sub AnAddedAxisLiesAtTheTypedDistanceFromTheClickedOneWithTheTypedLabel()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesLineAdd)
                Click(p.Reckon, New PointDouble(1000, 4000))
                Type(p.Cad, "1500")
                Type(p.Cad, "4")
                Assert.That(Axes(p)("4"), [Is].EqualTo({New PointDouble(2500, 2000), New PointDouble(2500, 6500)}))
                Assert.That(Axes(p).Count, [Is].EqualTo(6))
            End Using
        End Sub

        <Test>
        Public Sub ADeletedAxisIsGoneAfterTheRightClick()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesLineDel)
                Click(p.Reckon, New PointDouble(7000, 4000))
                RightClick(p.Cad)
                Assert.That(Axes(p).Keys, [Is].EquivalentTo({"1", "3", "A", "B"}))
            End Using
        End Sub

        <Test>
        Public Sub AnOffsetAxisMovesByTheTypedDistance()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesLineMove)
                Click(p.Reckon, New PointDouble(7000, 4000))
                Type(p.Cad, "1000")
                Assert.That(Axes(p)("2"), [Is].EqualTo({New PointDouble(8000, 2000), New PointDouble(8000, 6500)}))
                Assert.That(Axes(p).Count, [Is].EqualTo(5))
            End Using
        End Sub

        <Test>
        Public Sub ARotatedAxisTurnsByTheTypedAngleAboutTheBasePoint()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesLineRotate)
                Click(p.Reckon, New PointDouble(7000, 6500))
                Click(p.Reckon, New PointDouble(1000, 6500))
                Type(p.Cad, "30")
                Dim b As PointDouble() = Axes(p)("B")
                Assert.That(Func.ComponentMath.GetLineAngle(b(1), b(0)), [Is].EqualTo(30).Within(0.01))
            End Using
        End Sub

        <Test>
        Public Sub ARenamedAxisTakesTheTypedLabel()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesRename)
                Click(p.Reckon, New PointDouble(4000, 2000))
                Type(p.Cad, "C")
                Assert.That(Axes(p).Keys, [Is].EquivalentTo({"1", "2", "3", "C", "B"}))
            End Using
        End Sub

        <Test>
        Public Sub AnAxisIsExtendedToTheReferenceAxis()
            Using p As New ComponentProject("轴网")
                DrawGrid(p)
                ' axis 3 taken out to x = 16000 first, beyond the ends of A and B
                p.Reckon.SetComponentMode(ComponentType.AxesLineMove)
                Click(p.Reckon, New PointDouble(13000, 4000))
                Type(p.Cad, "3000")
                p.Reckon.SetComponentMode(ComponentType.AxesExtenLine)
                Click(p.Reckon, New PointDouble(4000, 2000))
                Click(p.Reckon, New PointDouble(16000, 4000))
                Assert.That(Axes(p)("A"), [Is].EqualTo({New PointDouble(1000, 2000), New PointDouble(16000, 2000)}))
            End Using
        End Sub

        <Test>
        Public Sub ADeletedGridLeavesNoAxisOnceTheDeletionIsConfirmed()
            Using p As New ComponentProject("轴网"), watcher As New MessageBoxWatcher(DialogResult.Yes)
                DrawGrid(p)
                p.Reckon.SetComponentMode(ComponentType.AxesDelete)
                Click(p.Reckon, New PointDouble(7000, 4000))
                RightClick(p.Cad)
                Assert.That(watcher.Texts, [Is].EqualTo({"是否确定删除轴网"}))
                Assert.That(p.Objects(100001), [Is].Empty)
            End Using
        End Sub
    End Class
End Namespace
