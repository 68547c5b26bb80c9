' Drives a girder-changing command by routing mouse clicks to a GirderChangleForm, according to
' the mode in staType. Init clears the canvas state and opens the form, passing it the CAD and
' reckon objects and this component. In modes 2 and 3, a left click arms the next right click;
' that right click runs the form action once, and a later right click ends the mode.
Imports CadLib
Imports System.Windows.Forms

Public Class GirderConverClass
    Inherits BaseComponet
    Public form As GirderChangleForm
    ''' <summary>
    ''' 0 means no active mode; 1 to 4 select which form calls the clicks make, and each exit path
    ''' sets it back to 0.
    ''' </summary>
    Public staType As Int32 = 0
    ''' <summary>
    ''' 1 means armed by a left click; 2 means the action already ran. Example in mode 2: left sets
    ''' 1, right runs PointChangle and sets 2, and a second right resets to mode 0.
    ''' </summary>
    Public num As Integer
    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        SetInitState()
        form = New GirderChangleForm
        form.Init(CadObj, ReckonObj, Me)
        form.Show()


    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1
                form.RightClickTiqu()
                '退出命令状态
                SetInitState()
                staType = 0
            Case 2
                If num = 1 Then
                    num = 2
                    '梁跨变更
                    '获取选中对象

                    CadObj.GetSelectedObj()

                    If CadObj.SelectFno Is Nothing Then
                    Else
                        ' With an empty selection the handler leaves with num already 2, so the
                        ' next right click exits the mode.
                        If CadObj.SelectFno.Length = 0 Then
                            Exit Sub
                        End If
                        ' SelectFno and SelectFid are read at the same last index, so only the
                        ' most recent selection is changed.
                        form.PointChangle(CadObj.SelectFno(CadObj.SelectFno.Length - 1), CadObj.SelectFid(CadObj.SelectFid.Length - 1))
                    End If
                Else
                    SetInitState()
                    staType = 0

                End If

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
                '退出命令状态
                SetInitState()
                staType = 0
        End Select
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' 27 is the Escape key code.
        If key = 27 Then
            ResetState()
        End If


    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Select Case staType
            Case 1
                form.LeftClickTiqu()
            Case 2
                num = 1

            Case 3
                num = 1
        End Select
    End Sub
    Public Overrides Sub Leave()
        ' form stays Nothing if Init never ran.
        If Not form Is Nothing Then
            form.Close()
        End If
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Private Sub SetInitState()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(CadLib.TipType.Analysis, "", "")
        CadObj.SetStatusTip("")
    End Sub
    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(CadLib.TipType.Analysis, "", "")
        CadObj.SetStatusTip("")
    End Sub
End Class
