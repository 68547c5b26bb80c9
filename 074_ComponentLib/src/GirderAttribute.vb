' Girder placement form whose alignment choice is kept in the shared Param, so it survives closing
' and reopening. Load docks the form at the desktop's bottom-right and restores the combo from
' Param. The three buttons and the combo's LostFocus all write back to Param, which holds "居中",
' "靠左", "靠右" or a numeric width.
Imports System.Windows.Forms
Imports System.Data.SqlServerCe

Public Class GirderAttribute

    ''' <summary>
    ''' Shared by all instances and starts as "居中" until a button or a valid entry changes it.
    ''' </summary>
    Public Shared Param As String = "居中"

    Private Sub GirderAttribute_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MyRect As System.Drawing.Rectangle '定义Rect
        MyRect = Nothing

        MyRect = System.Windows.Forms.SystemInformation.WorkingArea '设置Rect为桌面大小
        ' Aligns to the working area's right and bottom edges, so the taskbar is not covered.
        Me.Left = MyRect.Right - Me.Size.Width
        Me.Top = MyRect.Bottom - Me.Size.Height
        ComboLeftWidth.Text = Param
        ComboDBG.SelectedIndex = 0
    End Sub

    Private Sub ComboLeftWidth__LostFocus( _
        ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ComboLeftWidth.LostFocus
        ' Only "靠左" leaves the combo editable; a numeric entry is stored as typed, and any other
        ' text falls back to "居中".
        If ComboLeftWidth.Text = "居中" Or ComboLeftWidth.Text = "靠左" Or ComboLeftWidth.Text = "靠右" Then
            Param = ComboLeftWidth.Text

            If ComboLeftWidth.Text = "靠左" Then
                ComboLeftWidth.Enabled = True
            Else
                ComboLeftWidth.Enabled = False
            End If
        Else
            If Not IsNumeric(ComboLeftWidth.Text) Then
                Param = "居中"
                ComboLeftWidth.Text = Param
                ComboLeftWidth.Enabled = False
            Else
                Param = ComboLeftWidth.Text
            End If
        End If
    End Sub

    Private Sub BtnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLeft.Click
        ComboLeftWidth.Text = "靠左"
        ComboLeftWidth.Enabled = True
        Param = ComboLeftWidth.Text

    End Sub

    Private Sub BtnMid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMid.Click
        ComboLeftWidth.Text = "居中"
        ComboLeftWidth.Enabled = False
        Param = ComboLeftWidth.Text
    End Sub

    Private Sub BtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRight.Click
        ComboLeftWidth.Text = "靠右"
        ComboLeftWidth.Enabled = False
        Param = ComboLeftWidth.Text

    End Sub

    Private Sub GirderAttribute_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

End Class
