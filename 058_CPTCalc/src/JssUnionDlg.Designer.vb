<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JssUnionDlg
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.CheckBoxM = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxkjz = New System.Windows.Forms.CheckBox()
        Me.CheckBoxgzz = New System.Windows.Forms.CheckBox()
        Me.CheckBoxC = New System.Windows.Forms.CheckBox()
        Me.CheckBoxD = New System.Windows.Forms.CheckBox()
        Me.CheckBoxdlzm = New System.Windows.Forms.CheckBox()
        Me.CheckBoxnqm = New System.Windows.Forms.CheckBox()
        Me.CheckBoxwqm = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(24, 240)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(97, 240)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'CheckBoxM
        '
        Me.CheckBoxM.AutoSize = True
        Me.CheckBoxM.Checked = True
        Me.CheckBoxM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxM.Location = New System.Drawing.Point(20, 20)
        Me.CheckBoxM.Name = "CheckBoxM"
        Me.CheckBoxM.Size = New System.Drawing.Size(36, 16)
        Me.CheckBoxM.TabIndex = 1
        Me.CheckBoxM.Text = "门"
        Me.CheckBoxM.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxwqm)
        Me.GroupBox1.Controls.Add(Me.CheckBoxnqm)
        Me.GroupBox1.Controls.Add(Me.CheckBoxdlzm)
        Me.GroupBox1.Controls.Add(Me.CheckBoxD)
        Me.GroupBox1.Controls.Add(Me.CheckBoxC)
        Me.GroupBox1.Controls.Add(Me.CheckBoxgzz)
        Me.GroupBox1.Controls.Add(Me.CheckBoxkjz)
        Me.GroupBox1.Controls.Add(Me.CheckBoxM)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(161, 211)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择合并的构件"
        '
        'CheckBoxkjz
        '
        Me.CheckBoxkjz.AutoSize = True
        Me.CheckBoxkjz.Checked = True
        Me.CheckBoxkjz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxkjz.Location = New System.Drawing.Point(20, 86)
        Me.CheckBoxkjz.Name = "CheckBoxkjz"
        Me.CheckBoxkjz.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxkjz.TabIndex = 1
        Me.CheckBoxkjz.Text = "框架柱"
        Me.CheckBoxkjz.UseVisualStyleBackColor = True
        '
        'CheckBoxgzz
        '
        Me.CheckBoxgzz.AutoSize = True
        Me.CheckBoxgzz.Checked = True
        Me.CheckBoxgzz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxgzz.Location = New System.Drawing.Point(20, 108)
        Me.CheckBoxgzz.Name = "CheckBoxgzz"
        Me.CheckBoxgzz.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxgzz.TabIndex = 1
        Me.CheckBoxgzz.Text = "构造柱"
        Me.CheckBoxgzz.UseVisualStyleBackColor = True
        '
        'CheckBoxC
        '
        Me.CheckBoxC.AutoSize = True
        Me.CheckBoxC.Checked = True
        Me.CheckBoxC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxC.Location = New System.Drawing.Point(20, 42)
        Me.CheckBoxC.Name = "CheckBoxC"
        Me.CheckBoxC.Size = New System.Drawing.Size(36, 16)
        Me.CheckBoxC.TabIndex = 1
        Me.CheckBoxC.Text = "窗"
        Me.CheckBoxC.UseVisualStyleBackColor = True
        '
        'CheckBoxD
        '
        Me.CheckBoxD.AutoSize = True
        Me.CheckBoxD.Checked = True
        Me.CheckBoxD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxD.Location = New System.Drawing.Point(20, 64)
        Me.CheckBoxD.Name = "CheckBoxD"
        Me.CheckBoxD.Size = New System.Drawing.Size(36, 16)
        Me.CheckBoxD.TabIndex = 1
        Me.CheckBoxD.Text = "洞"
        Me.CheckBoxD.UseVisualStyleBackColor = True
        '
        'CheckBoxdlzm
        '
        Me.CheckBoxdlzm.AutoSize = True
        Me.CheckBoxdlzm.Checked = True
        Me.CheckBoxdlzm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxdlzm.Location = New System.Drawing.Point(20, 130)
        Me.CheckBoxdlzm.Name = "CheckBoxdlzm"
        Me.CheckBoxdlzm.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxdlzm.TabIndex = 1
        Me.CheckBoxdlzm.Text = "独立柱面"
        Me.CheckBoxdlzm.UseVisualStyleBackColor = True
        '
        'CheckBoxnqm
        '
        Me.CheckBoxnqm.AutoSize = True
        Me.CheckBoxnqm.Checked = True
        Me.CheckBoxnqm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxnqm.Location = New System.Drawing.Point(20, 152)
        Me.CheckBoxnqm.Name = "CheckBoxnqm"
        Me.CheckBoxnqm.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxnqm.TabIndex = 1
        Me.CheckBoxnqm.Text = "内墙面"
        Me.CheckBoxnqm.UseVisualStyleBackColor = True
        '
        'CheckBoxwqm
        '
        Me.CheckBoxwqm.AutoSize = True
        Me.CheckBoxwqm.Location = New System.Drawing.Point(20, 174)
        Me.CheckBoxwqm.Name = "CheckBoxwqm"
        Me.CheckBoxwqm.Size = New System.Drawing.Size(60, 16)
        Me.CheckBoxwqm.TabIndex = 1
        Me.CheckBoxwqm.Text = "外墙面"
        Me.CheckBoxwqm.UseVisualStyleBackColor = True
        '
        'JssUnionDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(186, 273)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JssUnionDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "计算式合并"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents CheckBoxM As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxdlzm As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxD As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxC As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxgzz As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxkjz As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxwqm As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxnqm As System.Windows.Forms.CheckBox

End Class
