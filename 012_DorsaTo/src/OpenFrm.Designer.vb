<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenFrm))
        Me.groupBox7 = New System.Windows.Forms.GroupBox()
        Me.pictureBox2 = New System.Windows.Forms.PictureBox()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gruBoxQJ = New System.Windows.Forms.GroupBox()
        Me.txtQJHigh = New System.Windows.Forms.TextBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.txtQJTGLenght = New System.Windows.Forms.TextBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.txtQJTGInterval = New System.Windows.Forms.TextBox()
        Me.label16 = New System.Windows.Forms.Label()
        Me.chkQJTG = New System.Windows.Forms.CheckBox()
        Me.txtQJWidth = New System.Windows.Forms.TextBox()
        Me.txtQJInterval = New System.Windows.Forms.TextBox()
        Me.radBtnQJDiameter = New System.Windows.Forms.RadioButton()
        Me.radBtnQJInterval = New System.Windows.Forms.RadioButton()
        Me.label17 = New System.Windows.Forms.Label()
        Me.button1 = New System.Windows.Forms.Button()
        Me.label13 = New System.Windows.Forms.Label()
        Me.gruBoxFG = New System.Windows.Forms.GroupBox()
        Me.txtFGHigh = New System.Windows.Forms.TextBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.txtFGTGLenght = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.txtFGTGInterval = New System.Windows.Forms.TextBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.chkFGTG = New System.Windows.Forms.CheckBox()
        Me.txtFGWidth = New System.Windows.Forms.TextBox()
        Me.txtFGInterval = New System.Windows.Forms.TextBox()
        Me.radBtnFGDiameter = New System.Windows.Forms.RadioButton()
        Me.radBtnFGInterval = New System.Windows.Forms.RadioButton()
        Me.label12 = New System.Windows.Forms.Label()
        Me.gruBoxXG = New System.Windows.Forms.GroupBox()
        Me.txtXGTGLenght = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtXGTGInterval = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.chkXGTG = New System.Windows.Forms.CheckBox()
        Me.txtXGDiameter = New System.Windows.Forms.TextBox()
        Me.txtXGInterval = New System.Windows.Forms.TextBox()
        Me.radBtnXGDiameter = New System.Windows.Forms.RadioButton()
        Me.radBtnXGInterval = New System.Windows.Forms.RadioButton()
        Me.label6 = New System.Windows.Forms.Label()
        Me.gruBoxGD = New System.Windows.Forms.GroupBox()
        Me.txtGDTGLenght = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.txtGDTGInterval = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.chkGDTG = New System.Windows.Forms.CheckBox()
        Me.txtGDDiameter = New System.Windows.Forms.TextBox()
        Me.txtGDInterval = New System.Windows.Forms.TextBox()
        Me.radBtnGDDiameter = New System.Windows.Forms.RadioButton()
        Me.radBtnGDInterval = New System.Windows.Forms.RadioButton()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkXG = New System.Windows.Forms.CheckBox()
        Me.chkQJ = New System.Windows.Forms.CheckBox()
        Me.chkFG = New System.Windows.Forms.CheckBox()
        Me.chkGD = New System.Windows.Forms.CheckBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkBoard = New System.Windows.Forms.CheckBox()
        Me.chkBridge = New System.Windows.Forms.CheckBox()
        Me.chkWall = New System.Windows.Forms.CheckBox()
        Me.groupBox7.SuspendLayout()
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gruBoxQJ.SuspendLayout()
        Me.gruBoxFG.SuspendLayout()
        Me.gruBoxXG.SuspendLayout()
        Me.gruBoxGD.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox7
        '
        Me.groupBox7.Controls.Add(Me.pictureBox2)
        Me.groupBox7.Controls.Add(Me.pictureBox1)
        Me.groupBox7.Location = New System.Drawing.Point(305, 17)
        Me.groupBox7.Name = "groupBox7"
        Me.groupBox7.Size = New System.Drawing.Size(266, 137)
        Me.groupBox7.TabIndex = 18
        Me.groupBox7.TabStop = False
        Me.groupBox7.Text = "图示"
        '
        'pictureBox2
        '
        Me.pictureBox2.Image = CType(resources.GetObject("pictureBox2.Image"), System.Drawing.Image)
        Me.pictureBox2.Location = New System.Drawing.Point(149, 23)
        Me.pictureBox2.Name = "pictureBox2"
        Me.pictureBox2.Size = New System.Drawing.Size(100, 100)
        Me.pictureBox2.TabIndex = 1
        Me.pictureBox2.TabStop = False
        '
        'pictureBox1
        '
        Me.pictureBox1.Image = CType(resources.GetObject("pictureBox1.Image"), System.Drawing.Image)
        Me.pictureBox1.Location = New System.Drawing.Point(19, 25)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.pictureBox1.TabIndex = 0
        Me.pictureBox1.TabStop = False
        '
        'gruBoxQJ
        '
        Me.gruBoxQJ.Controls.Add(Me.txtQJHigh)
        Me.gruBoxQJ.Controls.Add(Me.label7)
        Me.gruBoxQJ.Controls.Add(Me.label8)
        Me.gruBoxQJ.Controls.Add(Me.txtQJTGLenght)
        Me.gruBoxQJ.Controls.Add(Me.label9)
        Me.gruBoxQJ.Controls.Add(Me.txtQJTGInterval)
        Me.gruBoxQJ.Controls.Add(Me.label16)
        Me.gruBoxQJ.Controls.Add(Me.chkQJTG)
        Me.gruBoxQJ.Controls.Add(Me.txtQJWidth)
        Me.gruBoxQJ.Controls.Add(Me.txtQJInterval)
        Me.gruBoxQJ.Controls.Add(Me.radBtnQJDiameter)
        Me.gruBoxQJ.Controls.Add(Me.radBtnQJInterval)
        Me.gruBoxQJ.Controls.Add(Me.label17)
        Me.gruBoxQJ.Enabled = False
        Me.gruBoxQJ.Location = New System.Drawing.Point(305, 354)
        Me.gruBoxQJ.Name = "gruBoxQJ"
        Me.gruBoxQJ.Size = New System.Drawing.Size(266, 227)
        Me.gruBoxQJ.TabIndex = 17
        Me.gruBoxQJ.TabStop = False
        Me.gruBoxQJ.Text = "桥架"
        '
        'txtQJHigh
        '
        Me.txtQJHigh.Location = New System.Drawing.Point(138, 112)
        Me.txtQJHigh.Name = "txtQJHigh"
        Me.txtQJHigh.Size = New System.Drawing.Size(100, 21)
        Me.txtQJHigh.TabIndex = 11
        Me.txtQJHigh.Text = "200"
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(84, 115)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(47, 12)
        Me.label7.TabIndex = 10
        Me.label7.Text = "高(H)："
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(54, 86)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(77, 12)
        Me.label8.TabIndex = 9
        Me.label8.Text = "宽/直径(B)："
        '
        'txtQJTGLenght
        '
        Me.txtQJTGLenght.Location = New System.Drawing.Point(137, 192)
        Me.txtQJTGLenght.Name = "txtQJTGLenght"
        Me.txtQJTGLenght.Size = New System.Drawing.Size(100, 21)
        Me.txtQJTGLenght.TabIndex = 8
        Me.txtQJTGLenght.Text = "0"
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(42, 195)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(89, 12)
        Me.label9.TabIndex = 7
        Me.label9.Text = "套管伸出长度："
        '
        'txtQJTGInterval
        '
        Me.txtQJTGInterval.Location = New System.Drawing.Point(137, 165)
        Me.txtQJTGInterval.Name = "txtQJTGInterval"
        Me.txtQJTGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtQJTGInterval.TabIndex = 6
        Me.txtQJTGInterval.Text = "20"
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Location = New System.Drawing.Point(34, 168)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(101, 12)
        Me.label16.TabIndex = 5
        Me.label16.Text = "套管与洞口距离："
        '
        'chkQJTG
        '
        Me.chkQJTG.AutoSize = True
        Me.chkQJTG.Location = New System.Drawing.Point(19, 143)
        Me.chkQJTG.Name = "chkQJTG"
        Me.chkQJTG.Size = New System.Drawing.Size(72, 16)
        Me.chkQJTG.TabIndex = 4
        Me.chkQJTG.Text = "添加套管"
        Me.chkQJTG.UseVisualStyleBackColor = True
        '
        'txtQJWidth
        '
        Me.txtQJWidth.Location = New System.Drawing.Point(138, 83)
        Me.txtQJWidth.Name = "txtQJWidth"
        Me.txtQJWidth.Size = New System.Drawing.Size(100, 21)
        Me.txtQJWidth.TabIndex = 3
        Me.txtQJWidth.Text = "300"
        '
        'txtQJInterval
        '
        Me.txtQJInterval.Location = New System.Drawing.Point(137, 33)
        Me.txtQJInterval.Name = "txtQJInterval"
        Me.txtQJInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtQJInterval.TabIndex = 2
        Me.txtQJInterval.Text = "100"
        '
        'radBtnQJDiameter
        '
        Me.radBtnQJDiameter.AutoSize = True
        Me.radBtnQJDiameter.Location = New System.Drawing.Point(36, 60)
        Me.radBtnQJDiameter.Name = "radBtnQJDiameter"
        Me.radBtnQJDiameter.Size = New System.Drawing.Size(95, 16)
        Me.radBtnQJDiameter.TabIndex = 1
        Me.radBtnQJDiameter.Text = "自定义间距："
        Me.radBtnQJDiameter.UseVisualStyleBackColor = True
        '
        'radBtnQJInterval
        '
        Me.radBtnQJInterval.AutoSize = True
        Me.radBtnQJInterval.Checked = True
        Me.radBtnQJInterval.Location = New System.Drawing.Point(36, 38)
        Me.radBtnQJInterval.Name = "radBtnQJInterval"
        Me.radBtnQJInterval.Size = New System.Drawing.Size(101, 16)
        Me.radBtnQJInterval.TabIndex = 1
        Me.radBtnQJInterval.TabStop = True
        Me.radBtnQJInterval.Text = "指定间距(B)："
        Me.radBtnQJInterval.UseVisualStyleBackColor = True
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.Location = New System.Drawing.Point(17, 20)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(89, 12)
        Me.label17.TabIndex = 0
        Me.label17.Text = "开洞间距选项："
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(409, 603)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(75, 23)
        Me.button1.TabIndex = 16
        Me.button1.Text = "选择构件"
        Me.button1.UseVisualStyleBackColor = True
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Location = New System.Drawing.Point(23, 608)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(257, 12)
        Me.label13.TabIndex = 15
        Me.label13.Text = "说明：对链接进来的土建模型不能进行开洞处理"
        '
        'gruBoxFG
        '
        Me.gruBoxFG.Controls.Add(Me.txtFGHigh)
        Me.gruBoxFG.Controls.Add(Me.label15)
        Me.gruBoxFG.Controls.Add(Me.label14)
        Me.gruBoxFG.Controls.Add(Me.txtFGTGLenght)
        Me.gruBoxFG.Controls.Add(Me.label10)
        Me.gruBoxFG.Controls.Add(Me.txtFGTGInterval)
        Me.gruBoxFG.Controls.Add(Me.label11)
        Me.gruBoxFG.Controls.Add(Me.chkFGTG)
        Me.gruBoxFG.Controls.Add(Me.txtFGWidth)
        Me.gruBoxFG.Controls.Add(Me.txtFGInterval)
        Me.gruBoxFG.Controls.Add(Me.radBtnFGDiameter)
        Me.gruBoxFG.Controls.Add(Me.radBtnFGInterval)
        Me.gruBoxFG.Controls.Add(Me.label12)
        Me.gruBoxFG.Enabled = False
        Me.gruBoxFG.Location = New System.Drawing.Point(13, 354)
        Me.gruBoxFG.Name = "gruBoxFG"
        Me.gruBoxFG.Size = New System.Drawing.Size(266, 227)
        Me.gruBoxFG.TabIndex = 14
        Me.gruBoxFG.TabStop = False
        Me.gruBoxFG.Text = "风管"
        '
        'txtFGHigh
        '
        Me.txtFGHigh.Location = New System.Drawing.Point(138, 112)
        Me.txtFGHigh.Name = "txtFGHigh"
        Me.txtFGHigh.Size = New System.Drawing.Size(100, 21)
        Me.txtFGHigh.TabIndex = 11
        Me.txtFGHigh.Text = "200"
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(84, 115)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(47, 12)
        Me.label15.TabIndex = 10
        Me.label15.Text = "高(H)："
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Location = New System.Drawing.Point(55, 86)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(77, 12)
        Me.label14.TabIndex = 9
        Me.label14.Text = "宽/直径(B)："
        '
        'txtFGTGLenght
        '
        Me.txtFGTGLenght.Location = New System.Drawing.Point(137, 192)
        Me.txtFGTGLenght.Name = "txtFGTGLenght"
        Me.txtFGTGLenght.Size = New System.Drawing.Size(100, 21)
        Me.txtFGTGLenght.TabIndex = 8
        Me.txtFGTGLenght.Text = "0"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(42, 195)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(89, 12)
        Me.label10.TabIndex = 7
        Me.label10.Text = "套管伸出长度："
        '
        'txtFGTGInterval
        '
        Me.txtFGTGInterval.Location = New System.Drawing.Point(137, 165)
        Me.txtFGTGInterval.Name = "txtFGTGInterval"
        Me.txtFGTGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtFGTGInterval.TabIndex = 6
        Me.txtFGTGInterval.Text = "20"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(34, 168)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(101, 12)
        Me.label11.TabIndex = 5
        Me.label11.Text = "套管与洞口距离："
        '
        'chkFGTG
        '
        Me.chkFGTG.AutoSize = True
        Me.chkFGTG.Location = New System.Drawing.Point(19, 143)
        Me.chkFGTG.Name = "chkFGTG"
        Me.chkFGTG.Size = New System.Drawing.Size(72, 16)
        Me.chkFGTG.TabIndex = 4
        Me.chkFGTG.Text = "添加套管"
        Me.chkFGTG.UseVisualStyleBackColor = True
        '
        'txtFGWidth
        '
        Me.txtFGWidth.Location = New System.Drawing.Point(138, 83)
        Me.txtFGWidth.Name = "txtFGWidth"
        Me.txtFGWidth.Size = New System.Drawing.Size(100, 21)
        Me.txtFGWidth.TabIndex = 3
        Me.txtFGWidth.Text = "300"
        '
        'txtFGInterval
        '
        Me.txtFGInterval.Location = New System.Drawing.Point(137, 33)
        Me.txtFGInterval.Name = "txtFGInterval"
        Me.txtFGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtFGInterval.TabIndex = 2
        Me.txtFGInterval.Text = "100"
        '
        'radBtnFGDiameter
        '
        Me.radBtnFGDiameter.AutoSize = True
        Me.radBtnFGDiameter.Location = New System.Drawing.Point(36, 60)
        Me.radBtnFGDiameter.Name = "radBtnFGDiameter"
        Me.radBtnFGDiameter.Size = New System.Drawing.Size(95, 16)
        Me.radBtnFGDiameter.TabIndex = 1
        Me.radBtnFGDiameter.Text = "自定义间距："
        Me.radBtnFGDiameter.UseVisualStyleBackColor = True
        '
        'radBtnFGInterval
        '
        Me.radBtnFGInterval.AutoSize = True
        Me.radBtnFGInterval.Checked = True
        Me.radBtnFGInterval.Location = New System.Drawing.Point(36, 38)
        Me.radBtnFGInterval.Name = "radBtnFGInterval"
        Me.radBtnFGInterval.Size = New System.Drawing.Size(101, 16)
        Me.radBtnFGInterval.TabIndex = 1
        Me.radBtnFGInterval.TabStop = True
        Me.radBtnFGInterval.Text = "指定间距(B)："
        Me.radBtnFGInterval.UseVisualStyleBackColor = True
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(17, 20)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(89, 12)
        Me.label12.TabIndex = 0
        Me.label12.Text = "开洞间距选项："
        '
        'gruBoxXG
        '
        Me.gruBoxXG.Controls.Add(Me.txtXGTGLenght)
        Me.gruBoxXG.Controls.Add(Me.label4)
        Me.gruBoxXG.Controls.Add(Me.txtXGTGInterval)
        Me.gruBoxXG.Controls.Add(Me.label5)
        Me.gruBoxXG.Controls.Add(Me.chkXGTG)
        Me.gruBoxXG.Controls.Add(Me.txtXGDiameter)
        Me.gruBoxXG.Controls.Add(Me.txtXGInterval)
        Me.gruBoxXG.Controls.Add(Me.radBtnXGDiameter)
        Me.gruBoxXG.Controls.Add(Me.radBtnXGInterval)
        Me.gruBoxXG.Controls.Add(Me.label6)
        Me.gruBoxXG.Enabled = False
        Me.gruBoxXG.Location = New System.Drawing.Point(305, 171)
        Me.gruBoxXG.Name = "gruBoxXG"
        Me.gruBoxXG.Size = New System.Drawing.Size(266, 165)
        Me.gruBoxXG.TabIndex = 13
        Me.gruBoxXG.TabStop = False
        Me.gruBoxXG.Text = "线管"
        '
        'txtXGTGLenght
        '
        Me.txtXGTGLenght.Location = New System.Drawing.Point(137, 131)
        Me.txtXGTGLenght.Name = "txtXGTGLenght"
        Me.txtXGTGLenght.Size = New System.Drawing.Size(100, 21)
        Me.txtXGTGLenght.TabIndex = 8
        Me.txtXGTGLenght.Text = "0"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(42, 134)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(89, 12)
        Me.label4.TabIndex = 7
        Me.label4.Text = "套管伸出长度："
        '
        'txtXGTGInterval
        '
        Me.txtXGTGInterval.Location = New System.Drawing.Point(137, 104)
        Me.txtXGTGInterval.Name = "txtXGTGInterval"
        Me.txtXGTGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtXGTGInterval.TabIndex = 6
        Me.txtXGTGInterval.Text = "20"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(34, 109)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(101, 12)
        Me.label5.TabIndex = 5
        Me.label5.Text = "套管与洞口距离："
        '
        'chkXGTG
        '
        Me.chkXGTG.AutoSize = True
        Me.chkXGTG.Location = New System.Drawing.Point(19, 85)
        Me.chkXGTG.Name = "chkXGTG"
        Me.chkXGTG.Size = New System.Drawing.Size(72, 16)
        Me.chkXGTG.TabIndex = 4
        Me.chkXGTG.Text = "添加套管"
        Me.chkXGTG.UseVisualStyleBackColor = True
        '
        'txtXGDiameter
        '
        Me.txtXGDiameter.Location = New System.Drawing.Point(137, 60)
        Me.txtXGDiameter.Name = "txtXGDiameter"
        Me.txtXGDiameter.Size = New System.Drawing.Size(100, 21)
        Me.txtXGDiameter.TabIndex = 3
        Me.txtXGDiameter.Text = "300"
        Me.txtXGDiameter.Visible = False
        '
        'txtXGInterval
        '
        Me.txtXGInterval.Location = New System.Drawing.Point(137, 33)
        Me.txtXGInterval.Name = "txtXGInterval"
        Me.txtXGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtXGInterval.TabIndex = 2
        Me.txtXGInterval.Text = "100"
        '
        'radBtnXGDiameter
        '
        Me.radBtnXGDiameter.AutoSize = True
        Me.radBtnXGDiameter.Location = New System.Drawing.Point(36, 60)
        Me.radBtnXGDiameter.Name = "radBtnXGDiameter"
        Me.radBtnXGDiameter.Size = New System.Drawing.Size(95, 16)
        Me.radBtnXGDiameter.TabIndex = 1
        Me.radBtnXGDiameter.Text = "自定义直径："
        Me.radBtnXGDiameter.UseVisualStyleBackColor = True
        Me.radBtnXGDiameter.Visible = False
        '
        'radBtnXGInterval
        '
        Me.radBtnXGInterval.AutoSize = True
        Me.radBtnXGInterval.Checked = True
        Me.radBtnXGInterval.Location = New System.Drawing.Point(36, 38)
        Me.radBtnXGInterval.Name = "radBtnXGInterval"
        Me.radBtnXGInterval.Size = New System.Drawing.Size(113, 16)
        Me.radBtnXGInterval.TabIndex = 1
        Me.radBtnXGInterval.TabStop = True
        Me.radBtnXGInterval.Text = "  指定间距(B)："
        Me.radBtnXGInterval.UseVisualStyleBackColor = True
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(17, 20)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(89, 12)
        Me.label6.TabIndex = 0
        Me.label6.Text = "开洞间距选项："
        '
        'gruBoxGD
        '
        Me.gruBoxGD.Controls.Add(Me.txtGDTGLenght)
        Me.gruBoxGD.Controls.Add(Me.label3)
        Me.gruBoxGD.Controls.Add(Me.txtGDTGInterval)
        Me.gruBoxGD.Controls.Add(Me.label2)
        Me.gruBoxGD.Controls.Add(Me.chkGDTG)
        Me.gruBoxGD.Controls.Add(Me.txtGDDiameter)
        Me.gruBoxGD.Controls.Add(Me.txtGDInterval)
        Me.gruBoxGD.Controls.Add(Me.radBtnGDDiameter)
        Me.gruBoxGD.Controls.Add(Me.radBtnGDInterval)
        Me.gruBoxGD.Controls.Add(Me.label1)
        Me.gruBoxGD.Enabled = False
        Me.gruBoxGD.Location = New System.Drawing.Point(14, 171)
        Me.gruBoxGD.Name = "gruBoxGD"
        Me.gruBoxGD.Size = New System.Drawing.Size(266, 165)
        Me.gruBoxGD.TabIndex = 12
        Me.gruBoxGD.TabStop = False
        Me.gruBoxGD.Text = "管道"
        '
        'txtGDTGLenght
        '
        Me.txtGDTGLenght.Location = New System.Drawing.Point(137, 131)
        Me.txtGDTGLenght.Name = "txtGDTGLenght"
        Me.txtGDTGLenght.Size = New System.Drawing.Size(100, 21)
        Me.txtGDTGLenght.TabIndex = 8
        Me.txtGDTGLenght.Text = "0"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(42, 134)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(89, 12)
        Me.label3.TabIndex = 7
        Me.label3.Text = "套管伸出长度："
        '
        'txtGDTGInterval
        '
        Me.txtGDTGInterval.Location = New System.Drawing.Point(137, 104)
        Me.txtGDTGInterval.Name = "txtGDTGInterval"
        Me.txtGDTGInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtGDTGInterval.TabIndex = 6
        Me.txtGDTGInterval.Text = "20"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(34, 109)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(101, 12)
        Me.label2.TabIndex = 5
        Me.label2.Text = "套管与洞口距离："
        '
        'chkGDTG
        '
        Me.chkGDTG.AutoSize = True
        Me.chkGDTG.Location = New System.Drawing.Point(19, 84)
        Me.chkGDTG.Name = "chkGDTG"
        Me.chkGDTG.Size = New System.Drawing.Size(72, 16)
        Me.chkGDTG.TabIndex = 4
        Me.chkGDTG.Text = "添加套管"
        Me.chkGDTG.UseVisualStyleBackColor = True
        '
        'txtGDDiameter
        '
        Me.txtGDDiameter.Location = New System.Drawing.Point(137, 60)
        Me.txtGDDiameter.Name = "txtGDDiameter"
        Me.txtGDDiameter.Size = New System.Drawing.Size(100, 21)
        Me.txtGDDiameter.TabIndex = 3
        Me.txtGDDiameter.Text = "300"
        Me.txtGDDiameter.Visible = False
        '
        'txtGDInterval
        '
        Me.txtGDInterval.Location = New System.Drawing.Point(137, 33)
        Me.txtGDInterval.Name = "txtGDInterval"
        Me.txtGDInterval.Size = New System.Drawing.Size(100, 21)
        Me.txtGDInterval.TabIndex = 2
        Me.txtGDInterval.Text = "100"
        '
        'radBtnGDDiameter
        '
        Me.radBtnGDDiameter.AutoSize = True
        Me.radBtnGDDiameter.Location = New System.Drawing.Point(36, 60)
        Me.radBtnGDDiameter.Name = "radBtnGDDiameter"
        Me.radBtnGDDiameter.Size = New System.Drawing.Size(95, 16)
        Me.radBtnGDDiameter.TabIndex = 1
        Me.radBtnGDDiameter.Text = "自定义直径："
        Me.radBtnGDDiameter.UseVisualStyleBackColor = True
        Me.radBtnGDDiameter.Visible = False
        '
        'radBtnGDInterval
        '
        Me.radBtnGDInterval.AutoSize = True
        Me.radBtnGDInterval.Checked = True
        Me.radBtnGDInterval.Location = New System.Drawing.Point(36, 38)
        Me.radBtnGDInterval.Name = "radBtnGDInterval"
        Me.radBtnGDInterval.Size = New System.Drawing.Size(113, 16)
        Me.radBtnGDInterval.TabIndex = 1
        Me.radBtnGDInterval.TabStop = True
        Me.radBtnGDInterval.Text = "  指定间距(B)："
        Me.radBtnGDInterval.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(17, 20)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(89, 12)
        Me.label1.TabIndex = 0
        Me.label1.Text = "开洞间距选项："
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.chkXG)
        Me.groupBox2.Controls.Add(Me.chkQJ)
        Me.groupBox2.Controls.Add(Me.chkFG)
        Me.groupBox2.Controls.Add(Me.chkGD)
        Me.groupBox2.Location = New System.Drawing.Point(13, 91)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(267, 63)
        Me.groupBox2.TabIndex = 11
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "开洞构件"
        '
        'chkXG
        '
        Me.chkXG.AutoSize = True
        Me.chkXG.Location = New System.Drawing.Point(201, 29)
        Me.chkXG.Name = "chkXG"
        Me.chkXG.Size = New System.Drawing.Size(48, 16)
        Me.chkXG.TabIndex = 3
        Me.chkXG.Text = "线管"
        Me.chkXG.UseVisualStyleBackColor = True
        '
        'chkQJ
        '
        Me.chkQJ.AutoSize = True
        Me.chkQJ.Location = New System.Drawing.Point(147, 29)
        Me.chkQJ.Name = "chkQJ"
        Me.chkQJ.Size = New System.Drawing.Size(48, 16)
        Me.chkQJ.TabIndex = 2
        Me.chkQJ.Text = "桥架"
        Me.chkQJ.UseVisualStyleBackColor = True
        '
        'chkFG
        '
        Me.chkFG.AutoSize = True
        Me.chkFG.Location = New System.Drawing.Point(84, 29)
        Me.chkFG.Name = "chkFG"
        Me.chkFG.Size = New System.Drawing.Size(48, 16)
        Me.chkFG.TabIndex = 1
        Me.chkFG.Text = "风管"
        Me.chkFG.UseVisualStyleBackColor = True
        '
        'chkGD
        '
        Me.chkGD.AutoSize = True
        Me.chkGD.Location = New System.Drawing.Point(20, 29)
        Me.chkGD.Name = "chkGD"
        Me.chkGD.Size = New System.Drawing.Size(48, 16)
        Me.chkGD.TabIndex = 0
        Me.chkGD.Text = "管道"
        Me.chkGD.UseVisualStyleBackColor = True
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.chkBoard)
        Me.groupBox1.Controls.Add(Me.chkBridge)
        Me.groupBox1.Controls.Add(Me.chkWall)
        Me.groupBox1.Location = New System.Drawing.Point(13, 17)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(267, 56)
        Me.groupBox1.TabIndex = 10
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "开洞位置"
        '
        'chkBoard
        '
        Me.chkBoard.AutoSize = True
        Me.chkBoard.Location = New System.Drawing.Point(210, 25)
        Me.chkBoard.Name = "chkBoard"
        Me.chkBoard.Size = New System.Drawing.Size(36, 16)
        Me.chkBoard.TabIndex = 2
        Me.chkBoard.Text = "板"
        Me.chkBoard.UseVisualStyleBackColor = True
        '
        'chkBridge
        '
        Me.chkBridge.AutoSize = True
        Me.chkBridge.Location = New System.Drawing.Point(120, 25)
        Me.chkBridge.Name = "chkBridge"
        Me.chkBridge.Size = New System.Drawing.Size(36, 16)
        Me.chkBridge.TabIndex = 1
        Me.chkBridge.Text = "梁"
        Me.chkBridge.UseVisualStyleBackColor = True
        '
        'chkWall
        '
        Me.chkWall.AutoSize = True
        Me.chkWall.Location = New System.Drawing.Point(20, 25)
        Me.chkWall.Name = "chkWall"
        Me.chkWall.Size = New System.Drawing.Size(36, 16)
        Me.chkWall.TabIndex = 0
        Me.chkWall.Text = "墙"
        Me.chkWall.UseVisualStyleBackColor = True
        '
        'OpenFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 642)
        Me.Controls.Add(Me.groupBox7)
        Me.Controls.Add(Me.gruBoxQJ)
        Me.Controls.Add(Me.button1)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.gruBoxFG)
        Me.Controls.Add(Me.gruBoxXG)
        Me.Controls.Add(Me.gruBoxGD)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 680)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 680)
        Me.Name = "OpenFrm"
        Me.ShowIcon = False
        Me.Text = "开洞"
        Me.groupBox7.ResumeLayout(False)
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gruBoxQJ.ResumeLayout(False)
        Me.gruBoxQJ.PerformLayout()
        Me.gruBoxFG.ResumeLayout(False)
        Me.gruBoxFG.PerformLayout()
        Me.gruBoxXG.ResumeLayout(False)
        Me.gruBoxXG.PerformLayout()
        Me.gruBoxGD.ResumeLayout(False)
        Me.gruBoxGD.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox7 As GroupBox
    Private WithEvents pictureBox2 As PictureBox
    Private WithEvents pictureBox1 As PictureBox
    Private WithEvents gruBoxQJ As GroupBox
    Private WithEvents txtQJHigh As TextBox
    Private WithEvents label7 As Label
    Private WithEvents label8 As Label
    Private WithEvents txtQJTGLenght As TextBox
    Private WithEvents label9 As Label
    Private WithEvents txtQJTGInterval As TextBox
    Private WithEvents label16 As Label
    Private WithEvents chkQJTG As CheckBox
    Private WithEvents txtQJWidth As TextBox
    Private WithEvents txtQJInterval As TextBox
    Private WithEvents radBtnQJDiameter As RadioButton
    Private WithEvents radBtnQJInterval As RadioButton
    Private WithEvents label17 As Label
    Private WithEvents button1 As Button
    Private WithEvents label13 As Label
    Private WithEvents gruBoxFG As GroupBox
    Private WithEvents txtFGHigh As TextBox
    Private WithEvents label15 As Label
    Private WithEvents label14 As Label
    Private WithEvents txtFGTGLenght As TextBox
    Private WithEvents label10 As Label
    Private WithEvents txtFGTGInterval As TextBox
    Private WithEvents label11 As Label
    Private WithEvents chkFGTG As CheckBox
    Private WithEvents txtFGWidth As TextBox
    Private WithEvents txtFGInterval As TextBox
    Private WithEvents radBtnFGDiameter As RadioButton
    Private WithEvents radBtnFGInterval As RadioButton
    Private WithEvents label12 As Label
    Private WithEvents gruBoxXG As GroupBox
    Private WithEvents txtXGTGLenght As TextBox
    Private WithEvents label4 As Label
    Private WithEvents txtXGTGInterval As TextBox
    Private WithEvents label5 As Label
    Private WithEvents chkXGTG As CheckBox
    Private WithEvents txtXGDiameter As TextBox
    Private WithEvents txtXGInterval As TextBox
    Private WithEvents radBtnXGDiameter As RadioButton
    Private WithEvents radBtnXGInterval As RadioButton
    Private WithEvents label6 As Label
    Private WithEvents gruBoxGD As GroupBox
    Private WithEvents txtGDTGLenght As TextBox
    Private WithEvents label3 As Label
    Private WithEvents txtGDTGInterval As TextBox
    Private WithEvents label2 As Label
    Private WithEvents chkGDTG As CheckBox
    Private WithEvents txtGDDiameter As TextBox
    Private WithEvents txtGDInterval As TextBox
    Private WithEvents radBtnGDDiameter As RadioButton
    Private WithEvents radBtnGDInterval As RadioButton
    Private WithEvents label1 As Label
    Private WithEvents groupBox2 As GroupBox
    Private WithEvents chkXG As CheckBox
    Private WithEvents chkQJ As CheckBox
    Private WithEvents chkFG As CheckBox
    Private WithEvents chkGD As CheckBox
    Private WithEvents groupBox1 As GroupBox
    Private WithEvents chkBoard As CheckBox
    Private WithEvents chkBridge As CheckBox
    Private WithEvents chkWall As CheckBox
End Class
