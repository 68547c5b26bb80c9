<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BranchPipeSupportForm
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DiameterBox = New System.Windows.Forms.TextBox()
        Me.disBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "距末端距离："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "支管管径：≤"
        '
        'DiameterBox
        '
        Me.DiameterBox.Location = New System.Drawing.Point(143, 25)
        Me.DiameterBox.Name = "DiameterBox"
        Me.DiameterBox.Size = New System.Drawing.Size(146, 21)
        Me.DiameterBox.TabIndex = 7
        Me.DiameterBox.Text = "65"
        '
        'disBox
        '
        Me.disBox.Location = New System.Drawing.Point(143, 73)
        Me.disBox.Name = "disBox"
        Me.disBox.Size = New System.Drawing.Size(146, 21)
        Me.disBox.TabIndex = 8
        Me.disBox.Text = "400"
        '
        'BranchPipeSupportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 123)
        Me.Controls.Add(Me.disBox)
        Me.Controls.Add(Me.DiameterBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BranchPipeSupportForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "支管支架"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DiameterBox As System.Windows.Forms.TextBox
    Friend WithEvents disBox As System.Windows.Forms.TextBox
End Class
