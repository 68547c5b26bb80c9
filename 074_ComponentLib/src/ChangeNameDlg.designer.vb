<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeNameDlg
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
        Me.TreeViewChangeName = New System.Windows.Forms.TreeView()
        Me.BtncptEdit = New System.Windows.Forms.Button()
        Me.RadioBtnFloor = New System.Windows.Forms.RadioButton()
        Me.RadioBtnAll = New System.Windows.Forms.RadioButton()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(23, 398)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(119, 398)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'TreeViewChangeName
        '
        Me.TreeViewChangeName.Location = New System.Drawing.Point(6, 12)
        Me.TreeViewChangeName.Name = "TreeViewChangeName"
        Me.TreeViewChangeName.Size = New System.Drawing.Size(196, 334)
        Me.TreeViewChangeName.TabIndex = 1
        '
        'BtncptEdit
        '
        Me.BtncptEdit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtncptEdit.Location = New System.Drawing.Point(23, 371)
        Me.BtncptEdit.Name = "BtncptEdit"
        Me.BtncptEdit.Size = New System.Drawing.Size(163, 21)
        Me.BtncptEdit.TabIndex = 2
        Me.BtncptEdit.Text = "构件编辑"
        '
        'RadioBtnFloor
        '
        Me.RadioBtnFloor.AutoSize = True
        Me.RadioBtnFloor.Checked = True
        Me.RadioBtnFloor.Location = New System.Drawing.Point(33, 352)
        Me.RadioBtnFloor.Name = "RadioBtnFloor"
        Me.RadioBtnFloor.Size = New System.Drawing.Size(47, 16)
        Me.RadioBtnFloor.TabIndex = 3
        Me.RadioBtnFloor.TabStop = True
        Me.RadioBtnFloor.Text = "本层"
        Me.RadioBtnFloor.UseVisualStyleBackColor = True
        '
        'RadioBtnAll
        '
        Me.RadioBtnAll.AutoSize = True
        Me.RadioBtnAll.Location = New System.Drawing.Point(119, 352)
        Me.RadioBtnAll.Name = "RadioBtnAll"
        Me.RadioBtnAll.Size = New System.Drawing.Size(47, 16)
        Me.RadioBtnAll.TabIndex = 3
        Me.RadioBtnAll.Text = "全部"
        Me.RadioBtnAll.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'ChangeNameDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(210, 430)
        Me.Controls.Add(Me.RadioBtnAll)
        Me.Controls.Add(Me.RadioBtnFloor)
        Me.Controls.Add(Me.BtncptEdit)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.TreeViewChangeName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangeNameDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "构件更换"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TreeViewChangeName As System.Windows.Forms.TreeView
    Friend WithEvents BtncptEdit As System.Windows.Forms.Button
    Friend WithEvents RadioBtnFloor As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnAll As System.Windows.Forms.RadioButton
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

End Class
