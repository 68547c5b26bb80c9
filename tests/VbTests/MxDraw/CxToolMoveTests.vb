Imports System.Threading
Imports MxDrawFunction
Imports MxDrawXLib
Imports NUnit.Framework
Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.MxGraphic

''' <summary>
''' 009 CxTool_Move (moving bars) run on the rebar tool's drawing window: the user picks bars, then a base point and an
''' end point (the picks answered through the MxDraw stand-in's input queue); the picked bars, and only those on the
''' bar layers, move by that step, as one step to undo.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class CxToolMoveTests
    <TearDown>
    Public Sub ClearInput()
        MxDrawUserInput.Clear()
    End Sub

    Private Shared Function Pt(x As Double, y As Double) As MxDrawPoint
        Return GraphicConstruct.ConstructPoint(x, y, 0)
    End Function

    Private Shared Function MinCorner(ent As MxDrawEntity) As String
        Dim a As MxDrawPoint = Nothing, b As MxDrawPoint = Nothing
        ent.GetBoundingBox(a, b)
        Return a.x & "," & a.y
    End Function

    <Test>
    Public Sub PickedBarsMoveByTheStepBetweenTheTwoPoints_OthersStay()
        Using form As New Form With {.Width = 600, .Height = 400}
            Dim cad As New MxCadObject()
            cad.SetParentControl(form)
            form.Show()
            Dim bar = cad.DrawLine(Pt(0, 0), Pt(1000, 0))
            cad.SetEntityLayerColor(bar, "纵筋图层")
            Dim aux = cad.DrawLine(Pt(0, 500), Pt(1000, 500))
            cad.SetEntityLayerColor(aux, "辅助线")

            ' bars: the bar, the auxiliary line (not a bar: left out), then Esc ends the picking
            MxDrawUserInput.QueueEntity(bar.ObjectID)
            MxDrawUserInput.QueueEntity(aux.ObjectID)
            MxDrawUserInput.QueueCancel()
            ' base point and end point; then Esc with no bar picked ends the command
            MxDrawUserInput.QueuePoint(0, 0)
            MxDrawUserInput.QueuePoint(200, 300)
            MxDrawUserInput.QueueCancel()

            cad.Excute(New CxTool_Move())

            Assert.That(MinCorner(bar), [Is].EqualTo("200,300"))
            Assert.That(MinCorner(aux), [Is].EqualTo("0,500"))
            Assert.That(cad.IsRuningCommand, [Is].False)
            Assert.That(MxDrawUserInput.Count, [Is].EqualTo(0))
            Dim undo As New UndoDataClass(cad)
            undo.Undo()
            Assert.That(MinCorner(CType(cad.ObjectIdToEntity(bar.ObjectID), MxDrawEntity)), [Is].EqualTo("0,0"), "the move is one step to undo")
        End Using
    End Sub

    <Test>
    Public Sub EscAtTheBasePoint_EndsTheCommand_NothingMovesAndThePickedBarIsNoLongerHighlighted()
        Using form As New Form With {.Width = 600, .Height = 400}
            Dim cad As New MxCadObject()
            cad.SetParentControl(form)
            form.Show()
            Dim bar = cad.DrawLine(Pt(0, 0), Pt(1000, 0))
            cad.SetEntityLayerColor(bar, "纵筋图层")

            MxDrawUserInput.QueueEntity(bar.ObjectID)
            MxDrawUserInput.QueueCancel()
            MxDrawUserInput.QueueCancel()
            ' what would follow, had the command not ended
            MxDrawUserInput.QueuePoint(0, 0)

            cad.Excute(New CxTool_Move())

            Assert.That(MxDrawUserInput.Count, [Is].EqualTo(1), "Esc at the base point ends the command")
            Assert.That(MinCorner(bar), [Is].EqualTo("0,0"))
            Assert.That(cad.IsRuningCommand, [Is].False)
            Assert.That(cad.GetSeletEntitys(), [Is].Empty)
            Assert.That(MxCustomMethod.CanUndo(cad.MxDraw), [Is].False)
        End Using
    End Sub
End Class
