<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WQJSJDialog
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
        Me.RadioBtnLay = New System.Windows.Forms.RadioButton()
        Me.RadioBtnDraw = New System.Windows.Forms.RadioButton()
        Me.RadioBtnCreate = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(40, 135)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(136, 135)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnLay)
        Me.GroupBox1.Controls.Add(Me.RadioBtnDraw)
        Me.GroupBox1.Controls.Add(Me.RadioBtnCreate)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 117)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "脚手架方式"
        '
        'RadioBtnLay
        '
        Me.RadioBtnLay.AutoSize = True
        Me.RadioBtnLay.Location = New System.Drawing.Point(28, 50)
        Me.RadioBtnLay.Name = "RadioBtnLay"
        Me.RadioBtnLay.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnLay.TabIndex = 0
        Me.RadioBtnLay.TabStop = True
        Me.RadioBtnLay.Text = "按墙边线布置"
        Me.RadioBtnLay.UseVisualStyleBackColor = True
        '
        'RadioBtnDraw
        '
        Me.RadioBtnDraw.AutoSize = True
        Me.RadioBtnDraw.Location = New System.Drawing.Point(28, 78)
        Me.RadioBtnDraw.Name = "RadioBtnDraw"
        Me.RadioBtnDraw.Size = New System.Drawing.Size(83, 16)
        Me.RadioBtnDraw.TabIndex = 0
        Me.RadioBtnDraw.TabStop = True
        Me.RadioBtnDraw.Text = "绘制脚手架"
        Me.RadioBtnDraw.UseVisualStyleBackColor = True
        '
        'RadioBtnCreate
        '
        Me.RadioBtnCreate.AutoSize = True
        Me.RadioBtnCreate.Location = New System.Drawing.Point(28, 21)
        Me.RadioBtnCreate.Name = "RadioBtnCreate"
        Me.RadioBtnCreate.Size = New System.Drawing.Size(83, 16)
        Me.RadioBtnCreate.TabIndex = 0
        Me.RadioBtnCreate.TabStop = True
        Me.RadioBtnCreate.Text = "生成脚手架"
        Me.RadioBtnCreate.UseVisualStyleBackColor = True
        '
        'WQJSJDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(234, 163)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WQJSJDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "外墙脚手架"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnCreate As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnDraw As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnLay As System.Windows.Forms.RadioButton
End Class
