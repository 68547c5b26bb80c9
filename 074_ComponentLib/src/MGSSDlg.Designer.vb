<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MGSSDlg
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioBtnDraw = New System.Windows.Forms.RadioButton
        Me.RadioBtnCreate = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(98, 108)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 21)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "取消"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 108)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(67, 21)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "确定"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnDraw)
        Me.GroupBox1.Controls.Add(Me.RadioBtnCreate)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(179, 100)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "脚手架方式"
        '
        'RadioBtnDraw
        '
        Me.RadioBtnDraw.AutoSize = True
        Me.RadioBtnDraw.Location = New System.Drawing.Point(28, 54)
        Me.RadioBtnDraw.Name = "RadioBtnDraw"
        Me.RadioBtnDraw.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnDraw.TabIndex = 0
        Me.RadioBtnDraw.TabStop = True
        Me.RadioBtnDraw.Text = "绘制明沟散水"
        Me.RadioBtnDraw.UseVisualStyleBackColor = True
        '
        'RadioBtnCreate
        '
        Me.RadioBtnCreate.AutoSize = True
        Me.RadioBtnCreate.Location = New System.Drawing.Point(28, 21)
        Me.RadioBtnCreate.Name = "RadioBtnCreate"
        Me.RadioBtnCreate.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnCreate.TabIndex = 0
        Me.RadioBtnCreate.TabStop = True
        Me.RadioBtnCreate.Text = "生成明沟散水"
        Me.RadioBtnCreate.UseVisualStyleBackColor = True
        '
        'MGSSDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(194, 139)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MGSSDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "明沟散水"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnDraw As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnCreate As System.Windows.Forms.RadioButton
End Class
