<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TJXDlg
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
        Me.RadioBtnDraw = New System.Windows.Forms.RadioButton()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.RadioBtnLay = New System.Windows.Forms.RadioButton()
        Me.BtnCen = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioBtnAuto = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioBtnDraw
        '
        Me.RadioBtnDraw.AutoSize = True
        Me.RadioBtnDraw.Location = New System.Drawing.Point(21, 87)
        Me.RadioBtnDraw.Name = "RadioBtnDraw"
        Me.RadioBtnDraw.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnDraw.TabIndex = 0
        Me.RadioBtnDraw.TabStop = True
        Me.RadioBtnDraw.Text = "手工绘制"
        Me.RadioBtnDraw.UseVisualStyleBackColor = True
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(16, 135)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(67, 21)
        Me.BtnOk.TabIndex = 2
        Me.BtnOk.Text = "确定"
        '
        'RadioBtnLay
        '
        Me.RadioBtnLay.AutoSize = True
        Me.RadioBtnLay.Location = New System.Drawing.Point(21, 54)
        Me.RadioBtnLay.Name = "RadioBtnLay"
        Me.RadioBtnLay.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnLay.TabIndex = 0
        Me.RadioBtnLay.TabStop = True
        Me.RadioBtnLay.Text = "靠墙布置"
        Me.RadioBtnLay.UseVisualStyleBackColor = True
        '
        'BtnCen
        '
        Me.BtnCen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCen.Location = New System.Drawing.Point(98, 135)
        Me.BtnCen.Name = "BtnCen"
        Me.BtnCen.Size = New System.Drawing.Size(67, 21)
        Me.BtnCen.TabIndex = 4
        Me.BtnCen.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnDraw)
        Me.GroupBox1.Controls.Add(Me.RadioBtnAuto)
        Me.GroupBox1.Controls.Add(Me.RadioBtnLay)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(162, 117)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "踢脚线装饰方式"
        '
        'RadioBtnAuto
        '
        Me.RadioBtnAuto.AutoSize = True
        Me.RadioBtnAuto.Location = New System.Drawing.Point(21, 20)
        Me.RadioBtnAuto.Name = "RadioBtnAuto"
        Me.RadioBtnAuto.Size = New System.Drawing.Size(71, 16)
        Me.RadioBtnAuto.TabIndex = 0
        Me.RadioBtnAuto.TabStop = True
        Me.RadioBtnAuto.Text = "自动生成"
        Me.RadioBtnAuto.UseVisualStyleBackColor = True
        '
        'TJXDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(177, 168)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnCen)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TJXDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "踢脚线布置方式"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadioBtnDraw As System.Windows.Forms.RadioButton
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents RadioBtnLay As System.Windows.Forms.RadioButton
    Friend WithEvents BtnCen As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnAuto As System.Windows.Forms.RadioButton
End Class
