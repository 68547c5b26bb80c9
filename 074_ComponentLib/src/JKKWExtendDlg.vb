''' <summary>
''' Reads an extension length for the shared JKKWClass.ExtendLen. The text box starts at "120". OK
''' writes the value only after IsNumeric passes and CInt does not overflow. Otherwise a message box
''' appears and the dialog stays open. CInt rounds fractions, so "120.5" stores 120. Cancel leaves
''' ExtendLen unchanged.
''' </summary>
Public Class JKKWExtendDlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not IsNumeric(Me.txtWidth.Text) Then
            MsgBox("输入不合法")
            Exit Sub
        End If
        Try
            JKKWClass.ExtendLen = CInt(Me.txtWidth.Text)
        Catch ex As OverflowException
            MsgBox("输入不合法")
            Exit Sub
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub JKKWExtendDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtWidth.Text = "120"
    End Sub

End Class
