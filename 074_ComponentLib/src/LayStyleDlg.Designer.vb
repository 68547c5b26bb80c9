<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayStyleDlg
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioBtn4 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn3 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn1 = New System.Windows.Forms.RadioButton()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtn4)
        Me.GroupBox1.Controls.Add(Me.RadioBtn3)
        Me.GroupBox1.Controls.Add(Me.RadioBtn1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(174, 98)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "方式选择"
        '
        'RadioBtn4
        '
        Me.RadioBtn4.AutoSize = True
        Me.RadioBtn4.Location = New System.Drawing.Point(6, 64)
        Me.RadioBtn4.Name = "RadioBtn4"
        Me.RadioBtn4.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtn4.TabIndex = 0
        Me.RadioBtn4.TabStop = True
        Me.RadioBtn4.Text = "轴交叉点布置"
        Me.RadioBtn4.UseVisualStyleBackColor = True
        '
        'RadioBtn3
        '
        Me.RadioBtn3.AutoSize = True
        Me.RadioBtn3.Location = New System.Drawing.Point(6, 42)
        Me.RadioBtn3.Name = "RadioBtn3"
        Me.RadioBtn3.Size = New System.Drawing.Size(83, 16)
        Me.RadioBtn3.TabIndex = 0
        Me.RadioBtn3.TabStop = True
        Me.RadioBtn3.Text = "选择插入点"
        Me.RadioBtn3.UseVisualStyleBackColor = True
        '
        'RadioBtn1
        '
        Me.RadioBtn1.AutoSize = True
        Me.RadioBtn1.Location = New System.Drawing.Point(6, 20)
        Me.RadioBtn1.Name = "RadioBtn1"
        Me.RadioBtn1.Size = New System.Drawing.Size(83, 16)
        Me.RadioBtn1.TabIndex = 0
        Me.RadioBtn1.TabStop = True
        Me.RadioBtn1.Text = "图中选择柱"
        Me.RadioBtn1.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(12, 116)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "确定"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(105, 116)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'LayStyleDlg
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(192, 155)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayStyleDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "请选择布置方式"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtn4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
