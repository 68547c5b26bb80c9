''' <summary>
''' The study-version notice (学习版提示) that Prompt.ShowWithOutElementMessage shows when no licence lets a result
''' out: a plain modal notice. Written from its caller; it decides nothing itself. Its wording is chosen here (the
''' caller shows none).
''' </summary>
Public Class WELSAVIOLockPromptForm
    Inherits Form

    Public Sub New()
        Me.Text = "提示"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(320, 110)
        Dim notice As New Label With {.Location = New Point(12, 12), .Size = New Size(296, 50),
            .Text = "未检测到加密锁，当前为学习版，不能查看或导出该结果。"}
        Dim ok As New Button With {.Text = "确 定", .Location = New Point(233, 75), .Size = New Size(75, 23), .DialogResult = DialogResult.OK}
        Me.Controls.Add(notice)
        Me.Controls.Add(ok)
        Me.AcceptButton = ok
    End Sub
End Class
