<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComponentTypeTreeCControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.tvwClass = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'tvwClass
        '
        Me.tvwClass.BackColor = System.Drawing.SystemColors.HighlightText
        Me.tvwClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwClass.Location = New System.Drawing.Point(0, 0)
        Me.tvwClass.Name = "tvwClass"
        Me.tvwClass.Size = New System.Drawing.Size(207, 529)
        Me.tvwClass.TabIndex = 11
        '
        'ComponentTypeTreeCControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvwClass)
        Me.Name = "ComponentTypeTreeCControl"
        Me.Size = New System.Drawing.Size(207, 529)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwClass As System.Windows.Forms.TreeView
End Class
