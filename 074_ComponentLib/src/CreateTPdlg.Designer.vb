<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateTPdlg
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
        Me.RadioBtnCreatebyBoard = New System.Windows.Forms.RadioButton()
        Me.RadioBtnCreate = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(12, 143)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(95, 143)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioBtnCreatebyBoard)
        Me.GroupBox1.Controls.Add(Me.RadioBtnCreate)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(163, 125)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "生成方式"
        '
        'RadioBtnCreatebyBoard
        '
        Me.RadioBtnCreatebyBoard.AutoSize = True
        Me.RadioBtnCreatebyBoard.Location = New System.Drawing.Point(18, 74)
        Me.RadioBtnCreatebyBoard.Name = "RadioBtnCreatebyBoard"
        Me.RadioBtnCreatebyBoard.Size = New System.Drawing.Size(107, 16)
        Me.RadioBtnCreatebyBoard.TabIndex = 2
        Me.RadioBtnCreatebyBoard.TabStop = True
        Me.RadioBtnCreatebyBoard.Text = "点选生成(按板)"
        Me.RadioBtnCreatebyBoard.UseVisualStyleBackColor = True
        '
        'RadioBtnCreate
        '
        Me.RadioBtnCreate.AutoSize = True
        Me.RadioBtnCreate.Location = New System.Drawing.Point(16, 20)
        Me.RadioBtnCreate.Name = "RadioBtnCreate"
        Me.RadioBtnCreate.Size = New System.Drawing.Size(119, 16)
        Me.RadioBtnCreate.TabIndex = 1
        Me.RadioBtnCreate.TabStop = True
        Me.RadioBtnCreate.Text = "点选生成(按房间)"
        Me.RadioBtnCreate.UseVisualStyleBackColor = True
        '
        'CreateTPdlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(188, 184)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateTPdlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "生成天棚"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioBtnCreatebyBoard As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnCreate As System.Windows.Forms.RadioButton

End Class
