<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewComponent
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
        Me.TreeViewFloor = New System.Windows.Forms.CheckedListBox()
        Me.BtnNotAll = New System.Windows.Forms.Button()
        Me.BtnAll = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RBtnClear = New System.Windows.Forms.CheckBox()
        Me.TreeViewCom = New System.Windows.Forms.TreeView()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(30, 338)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(98, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(149, 338)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(94, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeViewFloor)
        Me.GroupBox1.Controls.Add(Me.BtnNotAll)
        Me.GroupBox1.Controls.Add(Me.BtnAll)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(146, 320)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择楼层"
        '
        'TreeViewFloor
        '
        Me.TreeViewFloor.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewFloor.CheckOnClick = True
        Me.TreeViewFloor.FormattingEnabled = True
        Me.TreeViewFloor.Location = New System.Drawing.Point(0, 20)
        Me.TreeViewFloor.Name = "TreeViewFloor"
        Me.TreeViewFloor.Size = New System.Drawing.Size(140, 244)
        Me.TreeViewFloor.TabIndex = 3
        '
        'BtnNotAll
        '
        Me.BtnNotAll.Location = New System.Drawing.Point(73, 282)
        Me.BtnNotAll.Name = "BtnNotAll"
        Me.BtnNotAll.Size = New System.Drawing.Size(67, 21)
        Me.BtnNotAll.TabIndex = 1
        Me.BtnNotAll.Text = "全不选"
        Me.BtnNotAll.UseVisualStyleBackColor = True
        '
        'BtnAll
        '
        Me.BtnAll.Location = New System.Drawing.Point(7, 282)
        Me.BtnAll.Name = "BtnAll"
        Me.BtnAll.Size = New System.Drawing.Size(52, 21)
        Me.BtnAll.TabIndex = 1
        Me.BtnAll.Text = "全选"
        Me.BtnAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RBtnClear)
        Me.GroupBox2.Controls.Add(Me.TreeViewCom)
        Me.GroupBox2.Location = New System.Drawing.Point(164, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(196, 320)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "选择构件类型"
        '
        'RBtnClear
        '
        Me.RBtnClear.AutoSize = True
        Me.RBtnClear.Checked = True
        Me.RBtnClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RBtnClear.Location = New System.Drawing.Point(45, 287)
        Me.RBtnClear.Name = "RBtnClear"
        Me.RBtnClear.Size = New System.Drawing.Size(72, 16)
        Me.RBtnClear.TabIndex = 1
        Me.RBtnClear.Text = "清除缓存"
        Me.RBtnClear.UseVisualStyleBackColor = True
        '
        'TreeViewCom
        '
        Me.TreeViewCom.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeViewCom.CheckBoxes = True
        Me.TreeViewCom.Location = New System.Drawing.Point(5, 20)
        Me.TreeViewCom.Name = "TreeViewCom"
        Me.TreeViewCom.Size = New System.Drawing.Size(184, 245)
        Me.TreeViewCom.TabIndex = 0
        '
        'ViewComponent
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(365, 374)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewComponent"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "选择要显示的楼层"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeViewCom As System.Windows.Forms.TreeView
    Friend WithEvents BtnNotAll As System.Windows.Forms.Button
    Friend WithEvents BtnAll As System.Windows.Forms.Button
    Friend WithEvents RBtnClear As System.Windows.Forms.CheckBox
    Friend WithEvents TreeViewFloor As System.Windows.Forms.CheckedListBox

End Class
