' UserProbLib.Form1: the form in which the user reports a problem with the program, written from its caller
' (the library is absent from the first commit). 015's UserProbClass command shows it modeless beside Revit.
' The program takes problem reports by e-mail ("问题反馈", 061's HelpBox): 发送 opens the user's mail program
' with a message to that address holding what the user wrote; nothing is sent by the form itself.
Public Class Form1
    Inherits Form

    Friend Const SupportAddress As String = "support@service.example"

    Private ReadOnly lblProblem As New Label()
    Friend ReadOnly txtProblem As New TextBox()
    Private ReadOnly lblContact As New Label()
    Friend ReadOnly txtContact As New TextBox()
    Friend WithEvents btnSend As New Button()
    Friend WithEvents btnClose As New Button()

    Public Sub New()
        Text = "问题反馈"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(460, 330)

        lblProblem.Text = "请尽量详细地描述您遇到的问题："
        lblProblem.SetBounds(12, 12, 436, 20)
        txtProblem.Multiline = True
        txtProblem.ScrollBars = ScrollBars.Vertical
        txtProblem.SetBounds(12, 36, 436, 200)
        lblContact.Text = "联系方式："
        lblContact.SetBounds(12, 250, 80, 20)
        txtContact.SetBounds(92, 247, 356, 22)
        btnSend.Text = "发送"
        btnSend.SetBounds(292, 290, 75, 26)
        btnClose.Text = "关闭"
        btnClose.SetBounds(373, 290, 75, 26)
        Controls.AddRange(New Control() {lblProblem, txtProblem, lblContact, txtContact, btnSend, btnClose})
        AcceptButton = btnSend
        CancelButton = btnClose
    End Sub

    ''' <summary>The mailto: address of the report, its text escaped for the address.</summary>
    Friend Function MailAddress() As String
        Dim body As String = txtProblem.Text.Trim()
        If txtContact.Text.Trim() <> "" Then body &= vbCrLf & vbCrLf & "联系方式：" & txtContact.Text.Trim()
        Return "mailto:" & SupportAddress & "?subject=" & Uri.EscapeDataString("问题反馈") & "&body=" & Uri.EscapeDataString(body)
    End Function

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        If txtProblem.Text.Trim() = "" Then
            MessageBox.Show("请填写您遇到的问题。", "问题反馈", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtProblem.Focus()
            Return
        End If
        Try
            Process.Start(MailAddress())
            Close()
        Catch ex As Exception
            MessageBox.Show("无法打开邮件程序，请将问题发送至 " & SupportAddress & "。", "问题反馈", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub
End Class
