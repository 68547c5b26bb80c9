''' <summary>
''' Opens a JCLForm on Init and sends the user's CAD mouse clicks to it, choosing the action by the
''' public staType mode. Mode 0 ignores clicks, and each finished action sets it back to 0. In modes
''' 2 and 3, num links a left click to the right click that follows it.
''' </summary>
Public Class JCLConverClass
    Inherits BaseComponet
    Public staType As Integer = 0
    Public form As JCLForm
    Public num As Integer
    ''' <summary>
    ''' 初始化，显示窗体
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Init()
        SetInitState()
        form = New JCLForm()
        form.Init(CadObj, ReckonObj, Me)
        form.Show()

    End Sub
    ''' <summary>
    ''' Modes 1 and 4 act and reset on one right click. Modes 2 and 3 act only when num is 1 (a left
    ''' click came first), then set num to 2, so a second right click resets to idle.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1 '提取
                form.RightClickTiqu()
                SetInitState()
                staType = 0
            Case 2 '测点
                If num = 1 Then
                    num = 2
                    CadObj.GetSelectedObj()
                    If CadObj.SelectFno IsNot Nothing Then
                        ' An empty selection returns with num already 2, so the next right click
                        ' ends the mode.
                        If CadObj.SelectFno.Length = 0 Then
                            Return
                        End If
                    End If
                    If CadObj.SelectFno IsNot Nothing Then
                        ' Only the last selected entry of SelectFno and SelectFid is passed.
                        form.PointChangle(CadObj.SelectFno(CadObj.SelectFno.Length - 1), CadObj.SelectFid(CadObj.SelectFid.Length - 1))
                    End If
                Else
                    SetInitState()
                    staType = 0
                End If
            Case 3 '传点
                If num = 1 Then
                    num = 2
                    form.ChuanKouChangle()
                Else
                    SetInitState()
                    staType = 0
                End If
            Case 4 '删除
                form.RightClickDelete()
                SetInitState()
                staType = 0
        End Select
    End Sub
    Public Overrides Sub KeyPress(key As Integer)
        ' 27 is the Escape key code.
        If key = 27 Then
            ResetState()
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1  '提取
                form.LeftClickTiqu()
            Case 2  '测点
                ' This only arms num; the work happens on the next right click.
                num = 1
            Case 3 '传点
                num = 1
        End Select
    End Sub
    Public Overrides Sub Leave()
        ' The form is Nothing if Init never ran.
        If form IsNot Nothing Then form.Close()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' 设置初始状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitState()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(0)
        CadObj.SetTipInfo(4, "", "")
        CadObj.SetStatusTip("")
    End Sub
    ''' <summary>
    ''' 设置原始状态但是无提示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(0)
        CadObj.SetTipInfo(4, "", "")
        CadObj.SetStatusTip("")
    End Sub
End Class
