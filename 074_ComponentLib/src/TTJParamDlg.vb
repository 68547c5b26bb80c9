''' <summary>
''' Picks a placement parameter that is kept in the shared Param field, so the choice outlives each
''' dialog instance and is shown again on the next load. The three buttons set one of the preset
''' words (centre, left, right) directly. Text typed into the combo box is checked when the box
''' loses focus.
''' </summary>
Public Class TTJParamDlg
    Public Shared Param As String = "居中"
    Private Sub TTJParamDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim gc As System.Drawing.Rectangle
        gc = New System.Drawing.Rectangle
        'gc为WorkingArea（工作区），不包含任务栏 系统消息栏所在的矩形区域
        gc = System.Windows.Forms.SystemInformation.WorkingArea
        ' Subtracting the dialog's own size from the right and bottom edges places it flush in the
        ' bottom-right corner of the working area.
        Me.Left = (gc.Right - Me.Size.Width)
        Me.Top = (gc.Bottom - Me.Size.Height)
        Me.ComboParam.Text = Param
    End Sub

    Private Sub ComboParam_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboParam.LostFocus
        ' Param accepts a preset word or any numeric text. Anything else, such as "abc", is stored
        ' as "居中", but the combo box still shows the typed text.
        If Me.ComboParam.Text = "居中" Or Me.ComboParam.Text = "靠左" Or Me.ComboParam.Text = "靠右" Then
            TTJParamDlg.Param = Me.ComboParam.Text
        Else
            If IsNumeric(Me.ComboParam.Text) = False Then
                TTJParamDlg.Param = "居中"
            Else
                TTJParamDlg.Param = Me.ComboParam.Text
            End If
        End If
    End Sub


    Private Sub Btnleft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnleft.Click
        Me.ComboParam.Text = "靠左"
        Param = Me.ComboParam.Text
    End Sub

    Private Sub BtnMid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMid.Click
        Me.ComboParam.Text = "居中"
        Param = Me.ComboParam.Text
    End Sub

    Private Sub BtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRight.Click
        Me.ComboParam.Text = "靠右"
        Param = Me.ComboParam.Text
    End Sub
End Class
