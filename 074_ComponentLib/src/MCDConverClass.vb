' Drives an interactive tool that opens ChangleMCDForm on Init and forwards CAD mouse clicks to it
' according to staType; nothing in this class sets staType above 0. Mode 3 takes two steps: a left
' click sets num to 1, and the next right click calls ChuanKouChangle instead of ending the mode.
' Other right clicks restore the default cursor, tips and selection and return to mode 0, while
' Escape and Leave end the tool.
Imports CadLib
Imports Func
Public Class MCDConverClass
    Inherits BaseComponet

    Public staType As Integer = 0
    Public form As ChangleMCDForm
    Public num As Integer


    Public Overrides Sub Init()
        SetInitState()
        form = New ChangleMCDForm()
        form.Init(CadObj, ReckonObj, Me)
        form.Show()
    End Sub


    ''' <summary>
    ''' Modes 1 and 4 let the form finish its pick or delete before the state is cleared.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1 '类型1为提取端点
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
        If key = Keys.Escape Then
            ResetState()
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1
                form.LeftClickTiqu()
            Case 2
                ' Passes the most recent traced point; a missing or empty trace is ignored.
                If CadObj.TraceReal IsNot Nothing Then
                    If CadObj.TraceReal.Length = 0 Then Exit Sub
                    form.PointChangle(CadObj.TraceReal(CadObj.TraceReal.Length - 1))
                End If
            Case 3
                num = 1
        End Select
    End Sub


    Public Overrides Sub Leave()
        ' A form that was never created, because Init never ran, is skipped.
        If form IsNot Nothing Then
            form.Close()
        End If
        Me.ClearState()
        CadObj.Repaint(1)
    End Sub


    Private Sub SetInitState()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Default)
        CadObj.SetTipInfo(TipType.NoneTip, "", "")
        CadObj.SetStatusTip("")
    End Sub

    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Default)
        CadObj.SetTipInfo(TipType.NoneTip, "", "")
        CadObj.SetStatusTip("")
    End Sub
End Class
