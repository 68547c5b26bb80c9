Imports System.Threading
Imports MxDrawXLib
Imports NUnit.Framework
Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.MxGraphic

''' <summary>
''' 065 MxCadDraw, the drawing window that 009's commands drive, on the MxDraw stand-in: its command runner, undo and
''' redo of its steps, its layers and the entities it picks.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class MxCadDrawTests
    Private mForm As Form
    Private mCad As MxCadDraw

    <SetUp>
    Public Sub OpenWindow()
        mForm = New Form With {.Width = 600, .Height = 400}
        mCad = New MxCadDraw()
        mCad.SetParentControl(mForm)
        mForm.Show()
        Application.DoEvents()
    End Sub

    <TearDown>
    Public Sub CloseWindow()
        If Not mForm.IsDisposed Then mForm.Dispose()
    End Sub

    Private Shared Function Pt(x As Double, y As Double) As MxDrawPoint
        Return GraphicConstruct.ConstructPoint(x, y, 0)
    End Function

    <Test>
    Public Sub Excute_RunsTheCommandAsTheControlsCommand_AndTheWindowClosesOnlyAfterIt()
        Dim args As Object() = Nothing
        Dim runningInside As Boolean
        Dim closeAllowed As Boolean = True
        Dim closeCancelled As Boolean
        mCad.Excute(Sub(cad, param)
                        args = param.inArgs
                        runningInside = cad.MxDraw.IsRuningCommand("")
                        cad.DrawLine(Pt(0, 0), Pt(100, 0))
                        Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
                        closeAllowed = cad.CanCloseMainForm(e)
                        closeCancelled = e.Cancel
                        Assert.That(mForm.IsDisposed, [Is].False, "the window closes only once the command has ended")
                    End Sub, "a", 2)

        Assert.That(args, [Is].EqualTo(New Object() {"a", 2}))
        Assert.That(runningInside, [Is].True)
        Assert.That(closeAllowed, [Is].False)
        Assert.That(closeCancelled, [Is].True)
        Assert.That(mCad.MxDraw.IsRuningCommand(""), [Is].False)
        Assert.That(mCad.IsRuningCommand, [Is].False)
        Assert.That(mForm.IsDisposed, [Is].True)
    End Sub

    <Test>
    Public Sub UndoAndRedoButtons_PutBackTheDrawingOfTheLastStep()
        Dim redoButton As New ToolStripButton, undoButton As New ToolStripButton
        Dim strip As New ToolStrip
        strip.Items.AddRange(New ToolStripItem() {undoButton, redoButton})
        mForm.Controls.Add(strip)
        mCad.SetRedoUndo(redoButton, undoButton)
        Dim id As Long = mCad.DrawLine(Pt(0, 0), Pt(100, 0)).ObjectID
        Assert.That(undoButton.Enabled, [Is].False)

        mCad.NewStep()
        mCad.ObjectIdToEntity(id).Erase()
        Assert.That(undoButton.Enabled, [Is].True)
        Assert.That(mCad.ObjectIdToEntity(id), [Is].Null)

        undoButton.PerformClick()
        Dim back As MxDrawLine = TryCast(mCad.ObjectIdToEntity(id), MxDrawLine)
        Assert.That(back, [Is].Not.Null, "the line is back under its id")
        Assert.That(back.GetEndPoint().x, [Is].EqualTo(100))
        Assert.That(redoButton.Enabled, [Is].True)
        Assert.That(undoButton.Enabled, [Is].False)

        redoButton.PerformClick()
        Assert.That(mCad.ObjectIdToEntity(id), [Is].Null)
    End Sub

    <Test>
    Public Sub Picks_TakeTheNamedLayers_AndLeaveOutLockedLayersAndHatches()
        mCad.CreateLayer("纵筋图层", Color.Red)
        Dim bar As MxDrawLine = mCad.DrawLine(Pt(0, 0), Pt(100, 0))
        mCad.SetEntityLayerColor(bar, "纵筋图层")
        Dim other As MxDrawLine = mCad.DrawLine(Pt(0, 10), Pt(100, 10))
        mCad.SetEntityLayerColor(other, "辅助线", Color.Blue)
        Dim hatch = mCad.DrawHatch(RaldaZa.MxBase.MxMath.PolylineUtil.NewPolyline(New MxDrawPoint() {Pt(-10, -10), Pt(110, -10), Pt(110, 20), Pt(-10, 20)}, True))
        hatch.Layer = "纵筋图层"

        Dim inRect = mCad.GetEntityOfRect(Pt(-50, -50), Pt(200, 200), "纵筋图层")
        Assert.That(inRect.Select(Function(m) m.Entity.ObjectID), [Is].EquivalentTo({bar.ObjectID}))
        Assert.That(mCad.GetAllEntity("纵筋图层").Count, [Is].EqualTo(2), "reading all takes the hatch too")
        Assert.That(mCad.GetEntityOfRect(Pt(-50, -50), Pt(200, 200)).Count, [Is].EqualTo(2))

        RaldaZa.MxBase.Layer.LayerOperate.SetLayerLocked(mCad.MxDraw, "辅助线", True)
        Assert.That(mCad.GetEntityOfRect(Pt(-50, -50), Pt(200, 200)).Select(Function(m) m.Entity.ObjectID), [Is].EquivalentTo({bar.ObjectID}))

    End Sub

    <Test>
    Public Sub DrawBlock_ReplacesTheEntitiesByOneBlockAtTheirCentre()
        Dim l1 = mCad.DrawLine(Pt(0, 0), Pt(100, 0))
        Dim l2 = mCad.DrawLine(Pt(0, 0), Pt(0, 50))
        Dim blk As MxDrawBlockReference = mCad.DrawBlock(New List(Of MxDrawEntity) From {l1, l2})

        Assert.That(blk.Position.x, [Is].EqualTo(50))
        Assert.That(blk.Position.y, [Is].EqualTo(25))
        Dim all = mCad.GetAllEntity("")
        Assert.That(all.Count, [Is].EqualTo(1))
        Dim pMin As MxDrawPoint = Nothing, pMax As MxDrawPoint = Nothing
        all(0).Entity.GetBoundingBox(pMin, pMax)
        Assert.That({pMin.x, pMin.y, pMax.x, pMax.y}, [Is].EqualTo({0.0, 0.0, 100.0, 50.0}).Within(0.000001))
    End Sub

    <Test>
    Public Sub RightClickOrEsc_EndTheRunningCommand_AndOnlyARightClickIsToldAsSuch()
        Dim afterRight, afterEsc As Boolean
        mCad.Excute(Sub(cad, param)
                        Invoke(cad.MxDraw, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
                        Assert.That(cad.MxDraw.IsStopRequested, [Is].True)
                        afterRight = cad.IsEscOrMouseRight()
                    End Sub)
        Assert.That(afterRight AndAlso mCad.IsExitMouseRight, [Is].True)

        mCad.IsExitMouseRight = False
        mCad.Excute(Sub(cad, param)
                        Invoke(cad.MxDraw, "ProcessCmdKey", New Message(), Keys.Escape)
                        afterEsc = cad.IsEscOrMouseRight()
                    End Sub)
        Assert.That(afterEsc, [Is].True)
        Assert.That(mCad.IsExitMouseRight, [Is].False)
    End Sub

    <Test>
    Public Sub Excute_EndsTheCommandStillRunning_BeforeTheNextOne()
        mCad.CreateLayer("纵筋图层")
        Dim edit As New MxDrawFunction.CxTool_FZX_LS_Command()
        mCad.Excute(edit)
        Dim editStillRunning As Boolean = True
        Dim layerLocked As Boolean
        mCad.ExcuteFunc(Sub(cad, param)
                            editStillRunning = edit.IsRunning
                            layerLocked = cad.MxDraw.GetDatabase().GetLayerTable().GetAt("纵筋图层", False).Lock
                        End Sub)
        Assert.That(editStillRunning, [Is].False)
        Assert.That(layerLocked, [Is].True, "the edit command's close has locked the layers again")
    End Sub

    Private Shared Sub Invoke(target As Object, method As String, ParamArray args() As Object)
        Dim m = target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        m.Invoke(target, args)
    End Sub
End Class
