''' <summary>
''' The question window that RevitCPUClass shows before it overwrites components ("是否覆盖已有构件"): the question and
''' 确定/取消; the window's DialogResult is OK or Cancel. The tree lacks it; written from those callers.
''' </summary>
Public Class MsgBoxFrm
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblMessage As New Label With {.AutoSize = False, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly btnOK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Size = New Size(75, 25)}
    Private ReadOnly btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Size = New Size(75, 25)}

    Public Sub New()
        Me.Text = "提示"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(300, 120)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 35, .FlowDirection = FlowDirection.RightToLeft}
        buttons.Controls.Add(btnCancel)
        buttons.Controls.Add(btnOK)
        Me.Controls.Add(lblMessage)
        Me.Controls.Add(buttons)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>Sets the question shown.</summary>
    Public Sub init(ByVal message As String)
        lblMessage.Text = message
    End Sub
End Class
