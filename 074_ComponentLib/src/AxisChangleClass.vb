' Runs an interactive CAD command by opening an AxisFrom window tied to CadObj, ReckonObj and this
' component, then passing mouse clicks to that form according to staType. Only staType values 1
' and 3 react to clicks. Leaving closes the form, clears state and repaints.
Imports System.Windows.Forms
Imports CadLib

Partial Public Class AxisChangleClass
    Inherits BaseComponet

    Public staType As Integer = 0 '状态量
    Public form As AxisFrom
    ''' <summary>
    ''' In state 3, a left click sets num to 1, the next right click moves it to 2 and calls the
    ''' form, and a later right click ends state 3.
    ''' </summary>
    Public num As Integer

    Public Overrides Sub Init()
        SetInitState()
        form = New AxisFrom
        form.Init(CadObj, ReckonObj, Me)

        form.Show()

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            ' In state 1, a right click is handed to the form, then selection and tips are reset
            ' and staType returns to 0.
            Case 1
                form.RightClickTiqu()
                SetInitState()
                staType = 0
                Exit Sub
            Case 3
                If num = 1 Then
                    num = 2
                    form.ChuanKouChangle()
                Else
                    SetInitState()
                    staType = 0
                End If
        End Select
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = Keys.Escape Then
            ResetState()
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1
                form.LeftClickTiqu()
            Case 3
                num = 1
                Exit Sub
        End Select
    End Sub

    Public Overrides Sub Leave()
        If form IsNot Nothing Then
            form.Close()
        End If
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Clears the selection, cursor, order tip and status tip after each finished step.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Default)
        CadObj.SetTipInfo(TipType.Order, "", "")
        CadObj.SetStatusTip("")
    End Sub
    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Default)
        CadObj.SetTipInfo(TipType.Order, "", "")
        CadObj.SetStatusTip("")
    End Sub

End Class
