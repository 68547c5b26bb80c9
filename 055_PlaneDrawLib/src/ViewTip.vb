''' <summary>
''' Confirmation dialog for removing a view already placed on a sheet; the public fields must be set
''' before it loads.
''' </summary>
Public Class ViewTip
    Public viewNum As Integer
    Public currentView As Integer
    Public viewname As String
    Public sheetname As String

    Private Sub ViewTip_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If viewNum = 1 Then
            ChE_Tip.Visible = False
        Else
            ChE_Tip.Visible = True
            ' Counts the conflicts still to come, e.g. viewNum 5 and currentView 1 give 3.
            ChE_Tip.Text = "为之后的" & (viewNum - currentView - 1) & "冲突执行提示框"
        End If
        Label1.Text = viewname & "视图已放置在图纸：" & sheetname & "上，是否将其从该图纸移除?"
        If Me.Width < Label1.Width + 15 Then
            ' Sets the width to Label1.Width + 80.
            Me.Width += Label1.Width - Me.Width + 80
        End If
    End Sub

    Private Sub BtnOK_Tip_Click(sender As Object, e As EventArgs) Handles BtnOK_Tip.Click
        ' Setting DialogResult closes a modal dialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Tip_Click(sender As Object, e As EventArgs) Handles BtnCancel_Tip.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
