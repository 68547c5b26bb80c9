<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MTJStyleDlg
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioBtndljc = New System.Windows.Forms.RadioButton()
        Me.RadioBtn4 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn3 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn2 = New System.Windows.Forms.RadioButton()
        Me.RadioBtn1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(24, 168)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(121, 168)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtndljc)
        Me.GroupBox1.Controls.Add(Me.RadioBtn4)
        Me.GroupBox1.Controls.Add(Me.RadioBtn3)
        Me.GroupBox1.Controls.Add(Me.RadioBtn2)
        Me.GroupBox1.Controls.Add(Me.RadioBtn1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 150)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择方式"
        '
        'RadioBtndljc
        '
        Me.RadioBtndljc.AutoSize = True
        Me.RadioBtndljc.Location = New System.Drawing.Point(12, 86)
        Me.RadioBtndljc.Name = "RadioBtndljc"
        Me.RadioBtndljc.Size = New System.Drawing.Size(119, 16)
        Me.RadioBtndljc.TabIndex = 1
        Me.RadioBtndljc.TabStop = True
        Me.RadioBtndljc.Text = "按外墙独立基生成"
        Me.RadioBtndljc.UseVisualStyleBackColor = True
        '
        'RadioBtn4
        '
        Me.RadioBtn4.AutoSize = True
        Me.RadioBtn4.Location = New System.Drawing.Point(12, 114)
        Me.RadioBtn4.Name = "RadioBtn4"
        Me.RadioBtn4.Size = New System.Drawing.Size(155, 16)
        Me.RadioBtn4.TabIndex = 1
        Me.RadioBtn4.TabStop = True
        Me.RadioBtn4.Text = "按外墙独立基基础梁生成"
        Me.RadioBtn4.UseVisualStyleBackColor = True
        '
        'RadioBtn3
        '
        Me.RadioBtn3.AutoSize = True
        Me.RadioBtn3.Location = New System.Drawing.Point(12, 64)
        Me.RadioBtn3.Name = "RadioBtn3"
        Me.RadioBtn3.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtn3.TabIndex = 0
        Me.RadioBtn3.TabStop = True
        Me.RadioBtn3.Text = "矩形布置"
        Me.RadioBtn3.UseVisualStyleBackColor = True
        '
        'RadioBtn2
        '
        Me.RadioBtn2.AutoSize = True
        Me.RadioBtn2.Location = New System.Drawing.Point(12, 42)
        Me.RadioBtn2.Name = "RadioBtn2"
        Me.RadioBtn2.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtn2.TabIndex = 0
        Me.RadioBtn2.TabStop = True
        Me.RadioBtn2.Text = "手动绘制"
        Me.RadioBtn2.UseVisualStyleBackColor = True
        '
        'RadioBtn1
        '
        Me.RadioBtn1.AutoSize = True
        Me.RadioBtn1.Location = New System.Drawing.Point(12, 20)
        Me.RadioBtn1.Name = "RadioBtn1"
        Me.RadioBtn1.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtn1.TabIndex = 0
        Me.RadioBtn1.TabStop = True
        Me.RadioBtn1.Text = "按墙体自动布置"
        Me.RadioBtn1.UseVisualStyleBackColor = True
        '
        'MTJStyleDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(225, 201)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MTJStyleDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "满堂基础布置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtn3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtn4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtndljc As System.Windows.Forms.RadioButton

End Class
