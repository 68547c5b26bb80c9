<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateOutWallDialog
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
        Me.RadioBtnDraw = New System.Windows.Forms.RadioButton()
        Me.RadioBtnLay = New System.Windows.Forms.RadioButton()
        Me.RadioBtnAutoCreate = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(23, 118)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(110, 118)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnDraw)
        Me.GroupBox1.Controls.Add(Me.RadioBtnLay)
        Me.GroupBox1.Controls.Add(Me.RadioBtnAutoCreate)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(165, 100)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "生成外墙装饰方式"
        '
        'RadioBtnDraw
        '
        Me.RadioBtnDraw.AutoSize = True
        Me.RadioBtnDraw.Location = New System.Drawing.Point(21, 64)
        Me.RadioBtnDraw.Name = "RadioBtnDraw"
        Me.RadioBtnDraw.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnDraw.TabIndex = 0
        Me.RadioBtnDraw.TabStop = True
        Me.RadioBtnDraw.Text = "手工绘制"
        Me.RadioBtnDraw.UseVisualStyleBackColor = True
        '
        'RadioBtnLay
        '
        Me.RadioBtnLay.AutoSize = True
        Me.RadioBtnLay.Location = New System.Drawing.Point(21, 42)
        Me.RadioBtnLay.Name = "RadioBtnLay"
        Me.RadioBtnLay.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnLay.TabIndex = 0
        Me.RadioBtnLay.TabStop = True
        Me.RadioBtnLay.Text = "靠墙布置"
        Me.RadioBtnLay.UseVisualStyleBackColor = True
        '
        'RadioBtnAutoCreate
        '
        Me.RadioBtnAutoCreate.AutoSize = True
        Me.RadioBtnAutoCreate.Location = New System.Drawing.Point(21, 20)
        Me.RadioBtnAutoCreate.Name = "RadioBtnAutoCreate"
        Me.RadioBtnAutoCreate.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnAutoCreate.TabIndex = 0
        Me.RadioBtnAutoCreate.TabStop = True
        Me.RadioBtnAutoCreate.Text = "自动生成"
        Me.RadioBtnAutoCreate.UseVisualStyleBackColor = True
        '
        'CreateOutWallDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(194, 154)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateOutWallDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "外墙面装饰"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnDraw As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnLay As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnAutoCreate As System.Windows.Forms.RadioButton

End Class
