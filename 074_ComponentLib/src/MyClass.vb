' Two IComparer classes sort objects for the CAD code: one orders zfSign items by their origpt,
' the other orders line items by the result of GetDirection. DLJCConverClass opens a DLJForm in
' Init, then sends mouse clicks to it according to staType. Right-click ends the current action,
' resets the CAD cursor, tips and selection, and puts staType back to 0. Leave closes the form and
' repaints.
Imports CadLib
Imports CadLib.CadBaseLib

Imports Func.ComponentMath
Imports Func.CadFunc
Imports Func.EntFunc
Imports CadLib.EntityFunc
Imports System.Windows.Forms
Public Class myReverserClass
    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim a = DirectCast(x, zfSign)
        Dim p1 As PointDouble = a.origpt
        Dim b = DirectCast(y, zfSign)
        Dim p2 As PointDouble = b.origpt
        ' The angle from p2 to p1 is folded into 0 to 360, so -90 becomes 270 and counts as near
        ' vertical.
        Dim ang As Double = GetLineAngle(p2, p1)
        If ang < 0 Then
            ang = ang + 360
        End If
        ' Within 3 degrees of vertical, the pair is ordered by Y, otherwise by X. Ties return 0.
        If Math.Abs(ang - 90) < 3 Or Math.Abs(ang - 270) < 3 Then
            If p1.Y < p2.Y Then
                Return -1
            ElseIf p1.Y > p2.Y Then
                Return 1
            Else
                Return 0
            End If
        Else
            If p1.X < p2.X Then
                Return -1
            ElseIf p1.X > p2.X Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function
End Class
Public Class myReverserClass1
    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Both arguments must be line objects, or DirectCast throws.
        Dim compareL1 = DirectCast(x, line)
        Dim compareL2 = DirectCast(y, line)
        ' Only a GetDirection result of -1 puts x first. The same line or a result of 0 returns 0,
        ' every other result returns 1.
        Dim dir = GetDirection(compareL1.linept0, compareL1.linept1, compareL2.linept0)
        If x Is y OrElse dir = 0 Then
            Return 0
        ElseIf dir = -1 Then
            Return -1
        Else
            Return 1

        End If

    End Function
End Class

Public Class GetSignsLineClass : Inherits ComponentLib.BaseComponet
End Class

Public Class DLJCConverClass : Inherits ComponentLib.BaseComponet
    ''' <summary>
    ''' Selects what the next click does: 1 to 4 are handled cases, and 0 means no pending action,
    ''' so clicks do nothing.
    ''' </summary>
    Public staType As Integer = 0
    Public form As ComponentLib.DLJForm
    ''' <summary>
    ''' Used only in mode 3: a left click sets it to 1, the next right click sets it to 2 and calls
    ''' ChuanKouChangle, and a further right click resets the state.
    ''' </summary>
    Public num As Integer
    Public Overrides Sub Init()
        SetInitState()
        form = New ComponentLib.DLJForm
        ' The click handlers call form members directly, so Init must run before any click.
        form.Init(CadObj, ReckonObj, Me)
        form.Show()
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1

                form.RightClickTiqu()
                SetInitState()
                staType = 0
            Case 2
                SetInitState()
                staType = 0
            Case 3
                If num = 1 Then
                    num = 2
                    form.ChuanKouChangle()
                Else
                    SetInitState()
                    staType = 0
                End If
            Case 4
                form.RightClickDelete()
                SetInitState()
                staType = 0
        End Select

    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Escape resets through the base ResetState, not SetInitState.
        If key = Keys.Escape Then ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1 '提取
                form.LeftClickTiqu()
            Case 2
                ''专业变更

                If CadObj.TraceReal IsNot Nothing Then
                    ' An empty trace is ignored. Otherwise only the last traced point goes to the
                    ' form.
                    If CadObj.TraceReal.Length = 0 Then
                        Return
                    End If
                    Dim maxptd = CadObj.TraceReal(CadObj.TraceReal.Length - 1)


                    form.PointChangle(maxptd)

                End If
            Case 3
                ''修改串口
                num = 1
        End Select
    End Sub
    Public Overrides Sub Leave()
        ' Checked because Leave may run before Init has created the form.
        If form IsNot Nothing Then
            form.Close()
        End If
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(TipType.None, "", "")
        CadObj.SetStatusTip("")
    End Sub
    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(TipType.None, "", "")
        CadObj.SetStatusTip("")
    End Sub
End Class
