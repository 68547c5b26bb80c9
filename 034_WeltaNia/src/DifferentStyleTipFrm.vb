''' <summary>
''' The tip that the custom summary tab's link (ChaKanForm llblTip) opens: what its three summary styles do
''' (ZdyhzView: 关闭合计选项, 单参数汇总, 多参数汇总, ReportCharacter.totalMode 0, 1, 2). Written from its caller; the
''' wording is chosen here from what ZdyhzView does with each mode.
''' </summary>
Public Class DifferentStyleTipFrm
    Inherits Form

    Public Sub New()
        Me.Text = "汇总样式说明"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(420, 170)
        Dim tip As New Label With {.Location = New Point(12, 12), .Size = New Size(396, 110),
            .Text = "样式一：不显示合计行，按汇总特征分组排列。" & vbCrLf & vbCrLf &
                    "样式二：按每个汇总特征分别添加小计行（单参数汇总）。" & vbCrLf & vbCrLf &
                    "样式三：按全部汇总特征的组合添加小计行（多参数汇总）。"}
        Dim ok As New Button With {.Text = "确 定", .Location = New Point(333, 135), .Size = New Size(75, 23), .DialogResult = DialogResult.OK}
        Me.Controls.Add(tip)
        Me.Controls.Add(ok)
        Me.AcceptButton = ok
    End Sub
End Class
