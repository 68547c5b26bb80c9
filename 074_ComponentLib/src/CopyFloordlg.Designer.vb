<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyFloordlg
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
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboPaperType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboOriFloor As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNotAll As System.Windows.Forms.Button
    Friend WithEvents BtnAll As System.Windows.Forms.Button
    Friend WithEvents TreeViewCom As System.Windows.Forms.TreeView
    Friend WithEvents Btnclose As System.Windows.Forms.Button
    Friend WithEvents TreeViewFloor As System.Windows.Forms.CheckedListBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboPaperType = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboOriFloor = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TreeViewFloor = New System.Windows.Forms.CheckedListBox
        Me.BtnNotAll = New System.Windows.Forms.Button
        Me.BtnAll = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TreeViewCom = New System.Windows.Forms.TreeView
        Me.Btnclose = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(37, 354)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(82, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(156, 354)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(86, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "图纸类型："
        '
        'ComboPaperType
        '
        Me.ComboPaperType.FormattingEnabled = True
        Me.ComboPaperType.Location = New System.Drawing.Point(71, 12)
        Me.ComboPaperType.Name = "ComboPaperType"
        Me.ComboPaperType.Size = New System.Drawing.Size(108, 20)
        Me.ComboPaperType.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "源楼层："
        '
        'ComboOriFloor
        '
        Me.ComboOriFloor.FormattingEnabled = True
        Me.ComboOriFloor.Location = New System.Drawing.Point(71, 38)
        Me.ComboOriFloor.Name = "ComboOriFloor"
        Me.ComboOriFloor.Size = New System.Drawing.Size(108, 20)
        Me.ComboOriFloor.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeViewFloor)
        Me.GroupBox1.Controls.Add(Me.BtnNotAll)
        Me.GroupBox1.Controls.Add(Me.BtnAll)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(165, 284)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "目标楼层"
        '
        'TreeViewFloor
        '
        Me.TreeViewFloor.CheckOnClick = True
        Me.TreeViewFloor.FormattingEnabled = True
        Me.TreeViewFloor.Location = New System.Drawing.Point(6, 20)
        Me.TreeViewFloor.Name = "TreeViewFloor"
        Me.TreeViewFloor.Size = New System.Drawing.Size(153, 228)
        Me.TreeViewFloor.TabIndex = 1
        Me.TreeViewFloor.ThreeDCheckBoxes = True
        '
        'BtnNotAll
        '
        Me.BtnNotAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnNotAll.Location = New System.Drawing.Point(84, 257)
        Me.BtnNotAll.Name = "BtnNotAll"
        Me.BtnNotAll.Size = New System.Drawing.Size(67, 21)
        Me.BtnNotAll.TabIndex = 0
        Me.BtnNotAll.Text = "全不选"
        '
        'BtnAll
        '
        Me.BtnAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnAll.Location = New System.Drawing.Point(11, 257)
        Me.BtnAll.Name = "BtnAll"
        Me.BtnAll.Size = New System.Drawing.Size(67, 21)
        Me.BtnAll.TabIndex = 0
        Me.BtnAll.Text = "全选"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TreeViewCom)
        Me.GroupBox2.Location = New System.Drawing.Point(185, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(198, 336)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件列表"
        '
        'TreeViewCom
        '
        Me.TreeViewCom.CheckBoxes = True
        Me.TreeViewCom.Location = New System.Drawing.Point(6, 20)
        Me.TreeViewCom.Name = "TreeViewCom"
        Me.TreeViewCom.Size = New System.Drawing.Size(188, 300)
        Me.TreeViewCom.TabIndex = 0
        '
        'Btnclose
        '
        Me.Btnclose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Btnclose.Location = New System.Drawing.Point(275, 354)
        Me.Btnclose.Name = "Btnclose"
        Me.Btnclose.Size = New System.Drawing.Size(82, 21)
        Me.Btnclose.TabIndex = 0
        Me.Btnclose.Text = "关闭"
        '
        'CopyFloordlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(390, 384)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ComboOriFloor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboPaperType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Btnclose)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyFloordlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "图纸楼层复制"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
