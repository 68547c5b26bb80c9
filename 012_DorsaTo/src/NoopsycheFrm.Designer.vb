<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoopsycheFrm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.radioBtnUp = New System.Windows.Forms.RadioButton()
        Me.radioBtnDown = New System.Windows.Forms.RadioButton()
        Me.radioBtnLeft = New System.Windows.Forms.RadioButton()
        Me.radioBtnRight = New System.Windows.Forms.RadioButton()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtExcursionDistance = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.txtSafeDistance = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cmbAngle = New System.Windows.Forms.ComboBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.radioBtnUp)
        Me.groupBox1.Controls.Add(Me.radioBtnDown)
        Me.groupBox1.Controls.Add(Me.radioBtnLeft)
        Me.groupBox1.Controls.Add(Me.radioBtnRight)
        Me.groupBox1.Location = New System.Drawing.Point(12, 12)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(260, 50)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "避让方向"
        '
        'radioBtnUp
        '
        Me.radioBtnUp.AutoSize = True
        Me.radioBtnUp.Checked = True
        Me.radioBtnUp.Location = New System.Drawing.Point(10, 20)
        Me.radioBtnUp.Name = "radioBtnUp"
        Me.radioBtnUp.TabIndex = 0
        Me.radioBtnUp.TabStop = True
        Me.radioBtnUp.Text = "上"
        '
        'radioBtnDown
        '
        Me.radioBtnDown.AutoSize = True
        Me.radioBtnDown.Location = New System.Drawing.Point(70, 20)
        Me.radioBtnDown.Name = "radioBtnDown"
        Me.radioBtnDown.TabIndex = 1
        Me.radioBtnDown.Text = "下"
        '
        'radioBtnLeft
        '
        Me.radioBtnLeft.AutoSize = True
        Me.radioBtnLeft.Location = New System.Drawing.Point(130, 20)
        Me.radioBtnLeft.Name = "radioBtnLeft"
        Me.radioBtnLeft.TabIndex = 2
        Me.radioBtnLeft.Text = "左"
        '
        'radioBtnRight
        '
        Me.radioBtnRight.AutoSize = True
        Me.radioBtnRight.Location = New System.Drawing.Point(190, 20)
        Me.radioBtnRight.Name = "radioBtnRight"
        Me.radioBtnRight.TabIndex = 3
        Me.radioBtnRight.Text = "右"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 75)
        Me.label1.Name = "label1"
        Me.label1.Text = "偏移距离(mm)"
        '
        'txtExcursionDistance
        '
        Me.txtExcursionDistance.Location = New System.Drawing.Point(120, 72)
        Me.txtExcursionDistance.Name = "txtExcursionDistance"
        Me.txtExcursionDistance.Size = New System.Drawing.Size(100, 21)
        Me.txtExcursionDistance.TabIndex = 1
        Me.txtExcursionDistance.Text = "1000"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 105)
        Me.label2.Name = "label2"
        Me.label2.Text = "安全距离(mm)"
        '
        'txtSafeDistance
        '
        Me.txtSafeDistance.Location = New System.Drawing.Point(120, 102)
        Me.txtSafeDistance.Name = "txtSafeDistance"
        Me.txtSafeDistance.Size = New System.Drawing.Size(100, 21)
        Me.txtSafeDistance.TabIndex = 2
        Me.txtSafeDistance.Text = "300"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(12, 135)
        Me.label3.Name = "label3"
        Me.label3.Text = "角度(°)"
        '
        'cmbAngle
        '
        Me.cmbAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAngle.Items.AddRange(New Object() {"30", "45", "60", "90"})
        Me.cmbAngle.Location = New System.Drawing.Point(120, 132)
        Me.cmbAngle.Name = "cmbAngle"
        Me.cmbAngle.Size = New System.Drawing.Size(100, 20)
        Me.cmbAngle.TabIndex = 3
        Me.cmbAngle.SelectedIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(198, 168)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "关闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'NoopsycheFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 203)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.txtExcursionDistance)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.txtSafeDistance)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.cmbAngle)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NoopsycheFrm"
        Me.Text = "智能避让"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents radioBtnUp As System.Windows.Forms.RadioButton
    Private WithEvents radioBtnDown As System.Windows.Forms.RadioButton
    Private WithEvents radioBtnLeft As System.Windows.Forms.RadioButton
    Private WithEvents radioBtnRight As System.Windows.Forms.RadioButton
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents txtExcursionDistance As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents txtSafeDistance As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents cmbAngle As System.Windows.Forms.ComboBox
    Private WithEvents btnClose As System.Windows.Forms.Button
End Class
