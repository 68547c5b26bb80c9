<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManyOffSetDlg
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
        Me.pnlSketchMap = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtb2 = New System.Windows.Forms.TextBox()
        Me.txtb1 = New System.Windows.Forms.TextBox()
        Me.Radiob2 = New System.Windows.Forms.RadioButton()
        Me.Radiob1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txth2 = New System.Windows.Forms.TextBox()
        Me.txth1 = New System.Windows.Forms.TextBox()
        Me.Radioh2 = New System.Windows.Forms.RadioButton()
        Me.Radioh1 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(268, 251)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "确定"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(350, 251)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "取消"
        '
        'pnlSketchMap
        '
        Me.pnlSketchMap.Location = New System.Drawing.Point(12, 33)
        Me.pnlSketchMap.Name = "pnlSketchMap"
        Me.pnlSketchMap.Size = New System.Drawing.Size(223, 209)
        Me.pnlSketchMap.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtb2)
        Me.GroupBox1.Controls.Add(Me.txtb1)
        Me.GroupBox1.Controls.Add(Me.Radiob2)
        Me.GroupBox1.Controls.Add(Me.Radiob1)
        Me.GroupBox1.Location = New System.Drawing.Point(259, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(164, 89)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "水平参数"
        '
        'txtb2
        '
        Me.txtb2.Location = New System.Drawing.Point(62, 51)
        Me.txtb2.Name = "txtb2"
        Me.txtb2.Size = New System.Drawing.Size(96, 21)
        Me.txtb2.TabIndex = 1
        '
        'txtb1
        '
        Me.txtb1.Location = New System.Drawing.Point(61, 19)
        Me.txtb1.Name = "txtb1"
        Me.txtb1.Size = New System.Drawing.Size(97, 21)
        Me.txtb1.TabIndex = 1
        '
        'Radiob2
        '
        Me.Radiob2.AutoSize = True
        Me.Radiob2.Location = New System.Drawing.Point(8, 56)
        Me.Radiob2.Name = "Radiob2"
        Me.Radiob2.Size = New System.Drawing.Size(47, 16)
        Me.Radiob2.TabIndex = 0
        Me.Radiob2.TabStop = True
        Me.Radiob2.Text = "b2 ="
        Me.Radiob2.UseVisualStyleBackColor = True
        '
        'Radiob1
        '
        Me.Radiob1.AutoSize = True
        Me.Radiob1.Location = New System.Drawing.Point(8, 20)
        Me.Radiob1.Name = "Radiob1"
        Me.Radiob1.Size = New System.Drawing.Size(47, 16)
        Me.Radiob1.TabIndex = 0
        Me.Radiob1.TabStop = True
        Me.Radiob1.Text = "b1 ="
        Me.Radiob1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txth2)
        Me.GroupBox2.Controls.Add(Me.txth1)
        Me.GroupBox2.Controls.Add(Me.Radioh2)
        Me.GroupBox2.Controls.Add(Me.Radioh1)
        Me.GroupBox2.Location = New System.Drawing.Point(262, 155)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(161, 87)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "垂直参数"
        '
        'txth2
        '
        Me.txth2.Location = New System.Drawing.Point(59, 55)
        Me.txth2.Name = "txth2"
        Me.txth2.Size = New System.Drawing.Size(96, 21)
        Me.txth2.TabIndex = 1
        '
        'txth1
        '
        Me.txth1.Location = New System.Drawing.Point(58, 20)
        Me.txth1.Name = "txth1"
        Me.txth1.Size = New System.Drawing.Size(97, 21)
        Me.txth1.TabIndex = 1
        '
        'Radioh2
        '
        Me.Radioh2.AutoSize = True
        Me.Radioh2.Location = New System.Drawing.Point(6, 56)
        Me.Radioh2.Name = "Radioh2"
        Me.Radioh2.Size = New System.Drawing.Size(47, 16)
        Me.Radioh2.TabIndex = 0
        Me.Radioh2.TabStop = True
        Me.Radioh2.Text = "h2 ="
        Me.Radioh2.UseVisualStyleBackColor = True
        '
        'Radioh1
        '
        Me.Radioh1.AutoSize = True
        Me.Radioh1.Location = New System.Drawing.Point(6, 20)
        Me.Radioh1.Name = "Radioh1"
        Me.Radioh1.Size = New System.Drawing.Size(47, 16)
        Me.Radioh1.TabIndex = 0
        Me.Radioh1.TabStop = True
        Me.Radioh1.Text = "h1 ="
        Me.Radioh1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 260)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "单位:mm"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "示意图:"
        '
        'ManyOffSetDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(435, 291)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnlSketchMap)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ManyOffSetDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "批量偏心设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents pnlSketchMap As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtb2 As System.Windows.Forms.TextBox
    Friend WithEvents txtb1 As System.Windows.Forms.TextBox
    Friend WithEvents Radiob2 As System.Windows.Forms.RadioButton
    Friend WithEvents Radiob1 As System.Windows.Forms.RadioButton
    Friend WithEvents txth2 As System.Windows.Forms.TextBox
    Friend WithEvents txth1 As System.Windows.Forms.TextBox
    Friend WithEvents Radioh2 As System.Windows.Forms.RadioButton
    Friend WithEvents Radioh1 As System.Windows.Forms.RadioButton

End Class
