' Moves selected rebar entities from a picked start point to a picked or typed end point, and
' repeats until the user escapes. CommandRunning switches between two phases depending on whether
' MoveEntityArr is empty. One phase selects entities and highlights them; the other reads spt and
' the end point. Both points come from alignPt, which DynWorldDrawing sets to the cursor position
' while entities are selected, and sign tells that handler which prompt and preview to show. After
' each move the list is cleared, so the next pass goes back to selection.
Imports MxDrawFunction.Command
Imports Rebar_DBLib
Imports System.Data.SqlClient
Imports RebarDraw
Imports DevExpress.Utils.Drawing
Imports RebarEngine
Imports MxDrawXLib
Imports RaldaZa.MxBase

Public Class CxTool_Move
    Inherits CxTool_Base_Command

    ''' <summary>
    ''' Entities chosen for the current move. An empty list sends CommandRunning back to the
    ''' selection phase, and ClearCommandData restores that empty state.
    ''' </summary>
    Private MoveEntityArr As New List(Of MxDrawEntity)
    ''' <summary>
    ''' Phase marker read by DynWorldDrawing: 1 while picking the start point and 2 while picking
    ''' the end point.
    ''' </summary>
    Private sign As Integer = 0
    ''' <summary>
    ''' Start point of the move, shared with DynWorldDrawing so the preview can draw from it; it is
    ''' reset at the top of each outer pass.
    ''' </summary>
    Private spt As MxDrawPoint = Nothing
    Protected Overrides Sub CommandRunning(id As Short, ByVal ParamArray inObjs() As Object)
        StartDynDraw(inObjs)
        ' Each pass is either a selection phase or a move phase; the command only ends through the
        ' exit and cancel checks inside.
        Do While True
            spt = Nothing
            Dim ept As MxDrawPoint = Nothing
            If MoveEntityArr Is Nothing OrElse MoveEntityArr.Count = 0 Then
                Dim pso As New PickObject(CadObj)
                Do While True
                    Dim sttt = pso.go("纵筋图层,平行钢筋,垂直箍筋,水平箍筋")
                    ' Escape or right click ends selection: with nothing picked the command
                    ' returns, otherwise point picking starts with the entities gathered so far.
                    If IsEscOrMouseRight(inObjs) Then
                        If MoveEntityArr Is Nothing OrElse MoveEntityArr.Count = 0 Then
                            Return
                        Else
                            Exit Do
                        End If
                    End If
                    If IsCancelExit(sttt, inObjs) Then
                        Return
                    End If
                    Dim entArr As MxDrawEntity() = pso.EntityArr
                    If entArr Is Nothing OrElse entArr.Length = 0 Then
                        Continue Do
                    End If
                    For Each ent As MxDrawEntity In entArr
                        ' Picks accumulate across iterations, so several batches can be added
                        ' before right click ends selection.
                        MoveEntityArr.Add(ent)
                        CadObj.MxDraw.AddCurrentSelect(ent.ObjectID, False, False)
                    Next
                Loop
            Else
                Dim pa As New PickPoint(CadObj)
                Do While True
                    sign = 1
                    Dim sttt = pa.go("")
                    If BoolExitCommand(sttt, inObjs) Then
                        Return
                    ElseIf sttt = MCAD_McUiPrStatus.mcOk Then
                        ' alignPt is only set by DynWorldDrawing once entities are selected; until
                        ' it holds a point the pick is retried.
                        If alignPt Is Nothing Then
                            Continue Do
                        Else
                            spt = alignPt
                            Exit Do
                        End If
                    End If
                Loop

                Dim pa1 As New PickPoint(CadObj)
                Do While True
                    sign = 2
                    pa1.ShowDynInput = True
                    Dim sttt = pa1.go("")
                    If BoolExitCommand(sttt, inObjs) Then
                        Return
                    ElseIf sttt = MCAD_McUiPrStatus.mcOk Then
                        If alignPt Is Nothing Then
                            Continue Do
                        Else
                            ept = alignPt
                            Exit Do
                        End If
                    Else
                        ' Any status other than ok or exit is treated as typed dynamic input, a
                        ' distance instead of a clicked point.
                        Dim BoolCheck As Boolean = False
                        If Not IsNumeric(pa1.GetDynInputValue()) Then
                            MsgBox("请输入正确格式，数值为正整数", , "提示")
                            Continue Do
                        End If
                        Dim MoveDis As Double = pa1.GetDynInputValue()
                        If MoveDis > 0 Then
                            If alignPt Is Nothing Then
                                Continue Do
                            Else
                                ' The end point is derived from the cursor position, spt and the
                                ' typed distance, which is passed negated; zero or negative
                                ' distances retry instead.
                                ept = MxMath.GeometryMath.GetExtendPoint(alignPt, Me.spt, -MoveDis)
                                MoveDis = 0
                                Exit Do
                            End If
                        Else
                            Continue Do
                        End If
                    End If
                Loop
                ' NewStep is called once before the loop, so every entity move of this pass
                ' follows the same step mark.
                CadObj.NewStep()
                For Each MoveEntery In MoveEntityArr
                    CadObj.MoveLine(Me.spt, ept, MoveEntery)
                Next
                ' Emptying the list makes the next outer pass start a fresh selection, and the
                ' highlight is removed to match.
                ClearCommandData()
                CadObj.MxDraw.ClearCurrentSelect()
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Runs on each dynamic draw event and shows the prompt for the current phase. In phase 2 it
    ''' previews the move by drawing a line from spt to the cursor and moved clones of every
    ''' selected entity.
    ''' </summary>
    Protected Overrides Sub DynWorldDrawing(e As AxMxDrawXLib._DMxDrawXEvents_DynWorldDrawEvent)
        Dim pWorldDraw As MxDrawWorldDraw = e.pWorldDraw
        pWorldDraw.Layer = CStr(2)
        Dim movePt As MxDrawPoint = MxDrawCreate.NewMxDrawPoint(e.dX, e.dY)

        Dim clr = Color.FromArgb(220, 220, 0)
        If MoveEntityArr Is Nothing OrElse MoveEntityArr.Count = 0 Then
            Me.CadObj.DynInput.SetTipValue($"请选择需要移动的钢筋，单击右键或按ESC退出")
        Else
            If sign = 1 Then
                Me.CadObj.DynInput.SetTipValue($"单击左键指定起点，单击右键或按ESC退出")
            ElseIf sign = 2 Then
                Me.CadObj.DynInput.SetTipValue($"输入移动距离或单击左键指定终点，单击右键或按ESC退出")
                If Not Me.spt Is Nothing AndAlso Not movePt Is Nothing Then
                    Me.DrawingDynLine(New MxDrawPoint() {Me.spt, movePt}, pWorldDraw, clr)
                    For Each MoveEntery In MoveEntityArr
                        ' Clones are moved and drawn so the real entities stay in place until the
                        ' end point is confirmed.
                        Dim mEntery As MxDrawEntity = MoveEntery.Clone()
                        mEntery.Move(Me.spt, movePt)
                        pWorldDraw.DrawEntity(mEntery)
                    Next
                End If

            End If
            ' The cursor position is stored for CommandRunning, which takes it as the picked point
            ' once the pick returns ok.
            Me.alignPt = movePt
        End If
    End Sub

    Private Sub ClearCommandData()
        MoveEntityArr = New List(Of MxDrawEntity)
    End Sub

    ''' <summary>
    ''' Clears the selection highlight when the command closes, including exits that return before
    ''' ClearCommandData runs.
    ''' </summary>
    Protected Overrides Sub OnClosed()
        MyBase.OnClosed()
        CadObj.MxDraw.ClearCurrentSelect()
    End Sub

    Public Overrides Function GetName() As String
        Return "ZJ_YD_Command"
    End Function
End Class
