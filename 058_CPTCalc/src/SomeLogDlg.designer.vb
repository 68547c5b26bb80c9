<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SomeLogDlg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbSomeLog = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lbSomeLog
        '
        Me.lbSomeLog.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lbSomeLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbSomeLog.FormattingEnabled = True
        Me.lbSomeLog.ItemHeight = 12
        Me.lbSomeLog.Location = New System.Drawing.Point(0, 0)
        Me.lbSomeLog.Name = "lbSomeLog"
        Me.lbSomeLog.Size = New System.Drawing.Size(425, 160)
        Me.lbSomeLog.TabIndex = 0
        '
        'SomeLogDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(425, 160)
        Me.Controls.Add(Me.lbSomeLog)
        Me.Name = "SomeLogDlg"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "日志"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbSomeLog As ListBox
End Class
