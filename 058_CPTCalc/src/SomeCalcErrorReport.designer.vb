<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SomeCalcErrorReport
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
        Me.lbErrorElem = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lbErrorElem
        '
        Me.lbErrorElem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbErrorElem.FormattingEnabled = True
        Me.lbErrorElem.ItemHeight = 12
        Me.lbErrorElem.Location = New System.Drawing.Point(0, 0)
        Me.lbErrorElem.Name = "lbErrorElem"
        Me.lbErrorElem.Size = New System.Drawing.Size(418, 166)
        Me.lbErrorElem.TabIndex = 0
        '
        'SomeCalcErrorReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 166)
        Me.Controls.Add(Me.lbErrorElem)
        Me.Name = "SomeCalcErrorReport"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "场地错误"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbErrorElem As System.Windows.Forms.ListBox
End Class
