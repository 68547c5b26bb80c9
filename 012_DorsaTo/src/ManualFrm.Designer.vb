<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManualFrm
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
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.radioBtnRight = New System.Windows.Forms.RadioButton()
		Me.radioBtnLeft = New System.Windows.Forms.RadioButton()
		Me.radioBtnDowm = New System.Windows.Forms.RadioButton()
		Me.radioBtnUp = New System.Windows.Forms.RadioButton()
		Me.btnClose = New System.Windows.Forms.Button()
		Me.groupBox5 = New System.Windows.Forms.GroupBox()
		Me.richTextBox1 = New System.Windows.Forms.RichTextBox()
		Me.btnRepeal = New System.Windows.Forms.Button()
		Me.groupBox4 = New System.Windows.Forms.GroupBox()
		Me.RbOut = New System.Windows.Forms.RadioButton()
		Me.RbCenter = New System.Windows.Forms.RadioButton()
		Me.txtExcursionDistance = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.groupBox3 = New System.Windows.Forms.GroupBox()
		Me.radioBtnDouble = New System.Windows.Forms.RadioButton()
		Me.radioBtnSingle = New System.Windows.Forms.RadioButton()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.radioBtn30 = New System.Windows.Forms.RadioButton()
		Me.radioBtn45 = New System.Windows.Forms.RadioButton()
		Me.radioBtn60 = New System.Windows.Forms.RadioButton()
		Me.radioBtn90 = New System.Windows.Forms.RadioButton()
		Me.pictureBox1 = New System.Windows.Forms.PictureBox()
		Me.groupBox1.SuspendLayout()
		Me.groupBox5.SuspendLayout()
		Me.groupBox4.SuspendLayout()
		Me.groupBox3.SuspendLayout()
		Me.groupBox2.SuspendLayout()
		CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'groupBox1
		'
		Me.groupBox1.Controls.Add(Me.radioBtnRight)
		Me.groupBox1.Controls.Add(Me.radioBtnLeft)
		Me.groupBox1.Controls.Add(Me.radioBtnDowm)
		Me.groupBox1.Controls.Add(Me.radioBtnUp)
		Me.groupBox1.Location = New System.Drawing.Point(14, 19)
		Me.groupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox1.Size = New System.Drawing.Size(229, 60)
		Me.groupBox1.TabIndex = 24
		Me.groupBox1.TabStop = False
		Me.groupBox1.Text = "绕弯方向"
		'
		'radioBtnRight
		'
		Me.radioBtnRight.AutoSize = True
		Me.radioBtnRight.Location = New System.Drawing.Point(176, 27)
		Me.radioBtnRight.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnRight.Name = "radioBtnRight"
		Me.radioBtnRight.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnRight.TabIndex = 1
		Me.radioBtnRight.Text = "向右"
		Me.radioBtnRight.UseVisualStyleBackColor = True
		'
		'radioBtnLeft
		'
		Me.radioBtnLeft.AutoSize = True
		Me.radioBtnLeft.Location = New System.Drawing.Point(122, 27)
		Me.radioBtnLeft.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnLeft.Name = "radioBtnLeft"
		Me.radioBtnLeft.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnLeft.TabIndex = 1
		Me.radioBtnLeft.Text = "向左"
		Me.radioBtnLeft.UseVisualStyleBackColor = True
		'
		'radioBtnDowm
		'
		Me.radioBtnDowm.AutoSize = True
		Me.radioBtnDowm.Location = New System.Drawing.Point(66, 27)
		Me.radioBtnDowm.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnDowm.Name = "radioBtnDowm"
		Me.radioBtnDowm.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnDowm.TabIndex = 1
		Me.radioBtnDowm.Text = "向下"
		Me.radioBtnDowm.UseVisualStyleBackColor = True
		'
		'radioBtnUp
		'
		Me.radioBtnUp.AutoSize = True
		Me.radioBtnUp.Checked = True
		Me.radioBtnUp.Location = New System.Drawing.Point(13, 27)
		Me.radioBtnUp.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnUp.Name = "radioBtnUp"
		Me.radioBtnUp.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnUp.TabIndex = 0
		Me.radioBtnUp.TabStop = True
		Me.radioBtnUp.Text = "向上"
		Me.radioBtnUp.UseVisualStyleBackColor = True
		'
		'btnClose
		'
		Me.btnClose.Location = New System.Drawing.Point(290, 334)
		Me.btnClose.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(74, 23)
		Me.btnClose.TabIndex = 23
		Me.btnClose.Text = "关闭"
		Me.btnClose.UseVisualStyleBackColor = True
		'
		'groupBox5
		'
		Me.groupBox5.Controls.Add(Me.richTextBox1)
		Me.groupBox5.Location = New System.Drawing.Point(254, 173)
		Me.groupBox5.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox5.Name = "groupBox5"
		Me.groupBox5.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox5.Size = New System.Drawing.Size(110, 151)
		Me.groupBox5.TabIndex = 22
		Me.groupBox5.TabStop = False
		Me.groupBox5.Text = "说明"
		'
		'richTextBox1
		'
		Me.richTextBox1.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.richTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.richTextBox1.Enabled = False
		Me.richTextBox1.ForeColor = System.Drawing.Color.Red
		Me.richTextBox1.Location = New System.Drawing.Point(2, 17)
		Me.richTextBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.richTextBox1.Name = "richTextBox1"
		Me.richTextBox1.Size = New System.Drawing.Size(106, 131)
		Me.richTextBox1.TabIndex = 0
		Me.richTextBox1.Text = "1、单侧绕弯需先选一个弯折点，再选择偏移侧点" & Global.Microsoft.VisualBasic.ChrW(10) & "2、双侧绕弯需选择2个弯折点"
		'
		'btnRepeal
		'
		Me.btnRepeal.Location = New System.Drawing.Point(192, 334)
		Me.btnRepeal.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.btnRepeal.Name = "btnRepeal"
		Me.btnRepeal.Size = New System.Drawing.Size(74, 23)
		Me.btnRepeal.TabIndex = 20
		Me.btnRepeal.Text = "撤回"
		Me.btnRepeal.UseVisualStyleBackColor = True
		'
		'groupBox4
		'
		Me.groupBox4.Controls.Add(Me.RbOut)
		Me.groupBox4.Controls.Add(Me.RbCenter)
		Me.groupBox4.Controls.Add(Me.txtExcursionDistance)
		Me.groupBox4.Controls.Add(Me.Label3)
		Me.groupBox4.Controls.Add(Me.label2)
		Me.groupBox4.Location = New System.Drawing.Point(14, 247)
		Me.groupBox4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox4.Name = "groupBox4"
		Me.groupBox4.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox4.Size = New System.Drawing.Size(229, 77)
		Me.groupBox4.TabIndex = 19
		Me.groupBox4.TabStop = False
		Me.groupBox4.Text = "绕弯距离"
		'
		'RbOut
		'
		Me.RbOut.AutoSize = True
		Me.RbOut.Location = New System.Drawing.Point(136, 21)
		Me.RbOut.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.RbOut.Name = "RbOut"
		Me.RbOut.Size = New System.Drawing.Size(71, 16)
		Me.RbOut.TabIndex = 3
		Me.RbOut.Text = "按管外壁"
		Me.RbOut.UseVisualStyleBackColor = True
		'
		'RbCenter
		'
		Me.RbCenter.AutoSize = True
		Me.RbCenter.Checked = True
		Me.RbCenter.Location = New System.Drawing.Point(19, 21)
		Me.RbCenter.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.RbCenter.Name = "RbCenter"
		Me.RbCenter.Size = New System.Drawing.Size(71, 16)
		Me.RbCenter.TabIndex = 2
		Me.RbCenter.TabStop = True
		Me.RbCenter.Text = "按管中心"
		Me.RbCenter.UseVisualStyleBackColor = True
		'
		'txtExcursionDistance
		'
		Me.txtExcursionDistance.Location = New System.Drawing.Point(103, 45)
		Me.txtExcursionDistance.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.txtExcursionDistance.Name = "txtExcursionDistance"
		Me.txtExcursionDistance.Size = New System.Drawing.Size(100, 21)
		Me.txtExcursionDistance.TabIndex = 3
		Me.txtExcursionDistance.Text = "1000"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(209, 49)
		Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(17, 12)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "mm"
		'
		'label2
		'
		Me.label2.AutoSize = True
		Me.label2.Location = New System.Drawing.Point(14, 49)
		Me.label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(77, 12)
		Me.label2.TabIndex = 2
		Me.label2.Text = "偏移距离(H):"
		'
		'groupBox3
		'
		Me.groupBox3.Controls.Add(Me.radioBtnDouble)
		Me.groupBox3.Controls.Add(Me.radioBtnSingle)
		Me.groupBox3.Location = New System.Drawing.Point(11, 173)
		Me.groupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox3.Name = "groupBox3"
		Me.groupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox3.Size = New System.Drawing.Size(232, 57)
		Me.groupBox3.TabIndex = 18
		Me.groupBox3.TabStop = False
		Me.groupBox3.Text = "绕弯方式"
		'
		'radioBtnDouble
		'
		Me.radioBtnDouble.AutoSize = True
		Me.radioBtnDouble.Location = New System.Drawing.Point(139, 27)
		Me.radioBtnDouble.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnDouble.Name = "radioBtnDouble"
		Me.radioBtnDouble.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnDouble.TabIndex = 1
		Me.radioBtnDouble.Text = "双侧"
		Me.radioBtnDouble.UseVisualStyleBackColor = True
		'
		'radioBtnSingle
		'
		Me.radioBtnSingle.AutoSize = True
		Me.radioBtnSingle.Checked = True
		Me.radioBtnSingle.Location = New System.Drawing.Point(22, 27)
		Me.radioBtnSingle.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtnSingle.Name = "radioBtnSingle"
		Me.radioBtnSingle.Size = New System.Drawing.Size(47, 16)
		Me.radioBtnSingle.TabIndex = 0
		Me.radioBtnSingle.TabStop = True
		Me.radioBtnSingle.Text = "单侧"
		Me.radioBtnSingle.UseVisualStyleBackColor = True
		'
		'groupBox2
		'
		Me.groupBox2.Controls.Add(Me.radioBtn30)
		Me.groupBox2.Controls.Add(Me.radioBtn45)
		Me.groupBox2.Controls.Add(Me.radioBtn60)
		Me.groupBox2.Controls.Add(Me.radioBtn90)
		Me.groupBox2.Location = New System.Drawing.Point(11, 104)
		Me.groupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.groupBox2.Size = New System.Drawing.Size(229, 53)
		Me.groupBox2.TabIndex = 17
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = "绕弯角度"
		'
		'radioBtn30
		'
		Me.radioBtn30.AutoSize = True
		Me.radioBtn30.Location = New System.Drawing.Point(181, 25)
		Me.radioBtn30.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtn30.Name = "radioBtn30"
		Me.radioBtn30.Size = New System.Drawing.Size(47, 16)
		Me.radioBtn30.TabIndex = 3
		Me.radioBtn30.Text = "30°"
		Me.radioBtn30.UseVisualStyleBackColor = True
		'
		'radioBtn45
		'
		Me.radioBtn45.AutoSize = True
		Me.radioBtn45.Location = New System.Drawing.Point(126, 25)
		Me.radioBtn45.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtn45.Name = "radioBtn45"
		Me.radioBtn45.Size = New System.Drawing.Size(47, 16)
		Me.radioBtn45.TabIndex = 2
		Me.radioBtn45.Text = "45°"
		Me.radioBtn45.UseVisualStyleBackColor = True
		'
		'radioBtn60
		'
		Me.radioBtn60.AutoSize = True
		Me.radioBtn60.Location = New System.Drawing.Point(74, 25)
		Me.radioBtn60.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtn60.Name = "radioBtn60"
		Me.radioBtn60.Size = New System.Drawing.Size(47, 16)
		Me.radioBtn60.TabIndex = 1
		Me.radioBtn60.Text = "60°"
		Me.radioBtn60.UseVisualStyleBackColor = True
		'
		'radioBtn90
		'
		Me.radioBtn90.AutoSize = True
		Me.radioBtn90.Checked = True
		Me.radioBtn90.Location = New System.Drawing.Point(20, 25)
		Me.radioBtn90.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.radioBtn90.Name = "radioBtn90"
		Me.radioBtn90.Size = New System.Drawing.Size(47, 16)
		Me.radioBtn90.TabIndex = 0
		Me.radioBtn90.TabStop = True
		Me.radioBtn90.Text = "90°"
		Me.radioBtn90.UseVisualStyleBackColor = True
		'
		'pictureBox1
		'
		Me.pictureBox1.Image = My.Resources.Resources.brdc2
		Me.pictureBox1.Location = New System.Drawing.Point(258, 19)
		Me.pictureBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.pictureBox1.Name = "pictureBox1"
		Me.pictureBox1.Size = New System.Drawing.Size(110, 140)
		Me.pictureBox1.TabIndex = 21
		Me.pictureBox1.TabStop = False
		'
		'ManualFrm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(376, 369)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.groupBox5)
		Me.Controls.Add(Me.pictureBox1)
		Me.Controls.Add(Me.btnRepeal)
		Me.Controls.Add(Me.groupBox4)
		Me.Controls.Add(Me.groupBox3)
		Me.Controls.Add(Me.groupBox2)
		Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ManualFrm"
		Me.ShowIcon = False
		Me.Text = "手动避让"
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		Me.groupBox5.ResumeLayout(False)
		Me.groupBox4.ResumeLayout(False)
		Me.groupBox4.PerformLayout()
		Me.groupBox3.ResumeLayout(False)
		Me.groupBox3.PerformLayout()
		Me.groupBox2.ResumeLayout(False)
		Me.groupBox2.PerformLayout()
		CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
	Private WithEvents radioBtnRight As System.Windows.Forms.RadioButton
	Private WithEvents radioBtnLeft As System.Windows.Forms.RadioButton
	Private WithEvents radioBtnDowm As System.Windows.Forms.RadioButton
	Private WithEvents radioBtnUp As System.Windows.Forms.RadioButton
	Private WithEvents btnClose As System.Windows.Forms.Button
	Private WithEvents groupBox5 As System.Windows.Forms.GroupBox
	Private WithEvents richTextBox1 As System.Windows.Forms.RichTextBox
	Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox
	Private WithEvents btnRepeal As System.Windows.Forms.Button
	Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
	Private WithEvents txtExcursionDistance As System.Windows.Forms.TextBox
	Private WithEvents label2 As System.Windows.Forms.Label
	Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
	Private WithEvents radioBtnDouble As System.Windows.Forms.RadioButton
	Private WithEvents radioBtnSingle As System.Windows.Forms.RadioButton
	Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
	Private WithEvents radioBtn45 As System.Windows.Forms.RadioButton
	Private WithEvents radioBtn60 As System.Windows.Forms.RadioButton
	Private WithEvents radioBtn90 As System.Windows.Forms.RadioButton
	Private WithEvents Label3 As System.Windows.Forms.Label
	Private WithEvents radioBtn30 As System.Windows.Forms.RadioButton
	Private WithEvents RbOut As System.Windows.Forms.RadioButton
	Private WithEvents RbCenter As System.Windows.Forms.RadioButton
End Class
