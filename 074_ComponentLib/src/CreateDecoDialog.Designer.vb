<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDecoDialog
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
        Me.RadioBtnAreaDeco = New System.Windows.Forms.RadioButton()
        Me.RadioBtnRoom = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(21, 118)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(125, 118)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnAreaDeco)
        Me.GroupBox1.Controls.Add(Me.RadioBtnRoom)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择装饰类型"
        '
        'RadioBtnAreaDeco
        '
        Me.RadioBtnAreaDeco.AutoSize = True
        Me.RadioBtnAreaDeco.Location = New System.Drawing.Point(25, 55)
        Me.RadioBtnAreaDeco.Name = "RadioBtnAreaDeco"
        Me.RadioBtnAreaDeco.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnAreaDeco.TabIndex = 0
        Me.RadioBtnAreaDeco.TabStop = True
        Me.RadioBtnAreaDeco.Text = "区域房间装饰"
        Me.RadioBtnAreaDeco.UseVisualStyleBackColor = True
        '
        'RadioBtnRoom
        '
        Me.RadioBtnRoom.AutoSize = True
        Me.RadioBtnRoom.Location = New System.Drawing.Point(25, 21)
        Me.RadioBtnRoom.Name = "RadioBtnRoom"
        Me.RadioBtnRoom.Size = New System.Drawing.Size(95, 16)
        Me.RadioBtnRoom.TabIndex = 0
        Me.RadioBtnRoom.TabStop = True
        Me.RadioBtnRoom.Text = "点选房间装饰"
        Me.RadioBtnRoom.UseVisualStyleBackColor = True
        '
        'CreateDecoDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(230, 151)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateDecoDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " 生成装饰"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnAreaDeco As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnRoom As System.Windows.Forms.RadioButton

End Class
