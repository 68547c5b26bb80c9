<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SprayChangeFrm
    Inherits System.Windows.Forms.Form

    'Form 替代 Dispose 以清理组件列表。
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZLAll = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.BtnDelZL = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.BtnDelGJAll = New System.Windows.Forms.Button()
        Me.BtnDelGJ = New System.Windows.Forms.Button()
        Me.ListGJ = New System.Windows.Forms.ListBox()
        Me.BtnGetGJ = New System.Windows.Forms.Button()
        Me.gb_starPoint = New System.Windows.Forms.GroupBox()
        Me.BtnDelPointAll = New System.Windows.Forms.Button()
        Me.BtnDelPoint = New System.Windows.Forms.Button()
        Me.ListPoint = New System.Windows.Forms.ListBox()
        Me.BtnGetPoint = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cmbConfiguration = New System.Windows.Forms.ComboBox()
        Me.cbDerivation = New System.Windows.Forms.CheckBox()
        Me.btnConfiguration = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbSprayerType = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lab_diameter = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNozzleDiameter = New System.Windows.Forms.TextBox()
        Me.txtMaxLen = New System.Windows.Forms.TextBox()
        Me.cbRed = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtpipeDiam = New System.Windows.Forms.TextBox()
        Me.txtSubsection = New System.Windows.Forms.TextBox()
        Me.txtDiameter = New System.Windows.Forms.TextBox()
        Me.txtInterval = New System.Windows.Forms.TextBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.gb_starPoint.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(699, 142)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(3, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(693, 122)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "1.喷淋管线图层提取：任意选择一个喷淋管线，同图层的喷淋管线将会隐藏，提取至喷淋管线图层全部隐藏，单击右键，点击取消或按" & Global.Microsoft.VisualBasic.ChrW(34) & "ESC" & Global.Microsoft.VisualBasic.ChrW(34) & "键退出操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    "2.喷淋标注、喷淋喷头、系统起点提取操作同喷淋管线提取。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    "3.采用推导识别时，需要标记系统起点，并且系统起点应标记在喷淋管线上，未标记在喷淋管线上时系统起点无效。"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnDelZLAll)
        Me.GroupBox5.Controls.Add(Me.BtnGetZL)
        Me.GroupBox5.Controls.Add(Me.BtnDelZL)
        Me.GroupBox5.Controls.Add(Me.ListZL)
        Me.GroupBox5.Location = New System.Drawing.Point(180, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(171, 117)
        Me.GroupBox5.TabIndex = 29
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "喷淋管线图层"
        '
        'BtnDelZLAll
        '
        Me.BtnDelZLAll.Location = New System.Drawing.Point(113, 82)
        Me.BtnDelZLAll.Name = "BtnDelZLAll"
        Me.BtnDelZLAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZLAll.TabIndex = 32
        Me.BtnDelZLAll.Text = "清空"
        Me.BtnDelZLAll.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Location = New System.Drawing.Point(113, 20)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZL.TabIndex = 30
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'BtnDelZL
        '
        Me.BtnDelZL.Location = New System.Drawing.Point(112, 51)
        Me.BtnDelZL.Name = "BtnDelZL"
        Me.BtnDelZL.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZL.TabIndex = 31
        Me.BtnDelZL.Text = "删除"
        Me.BtnDelZL.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(6, 20)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(100, 88)
        Me.ListZL.TabIndex = 29
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.CheckBox1)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitZong.Panel1.Controls.Add(Me.cbShow)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox6)
        Me.SplitZong.Panel1.Controls.Add(Me.gb_starPoint)
        Me.SplitZong.Panel1.Controls.Add(Me.Button2)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(723, 367)
        Me.SplitZong.SplitterDistance = 182
        Me.SplitZong.TabIndex = 10
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(560, 148)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(65, 25)
        Me.BtnSelect.TabIndex = 6
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(10, 126)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox1.TabIndex = 38
        Me.CheckBox1.Text = "不生成管件"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(647, 148)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(65, 25)
        Me.BtnChange.TabIndex = 4
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(163, 155)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 37
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(60, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "▼"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.BtnDelGJAll)
        Me.GroupBox6.Controls.Add(Me.BtnDelGJ)
        Me.GroupBox6.Controls.Add(Me.ListGJ)
        Me.GroupBox6.Controls.Add(Me.BtnGetGJ)
        Me.GroupBox6.Location = New System.Drawing.Point(356, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(175, 117)
        Me.GroupBox6.TabIndex = 28
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "喷淋喷头图层"
        '
        'BtnDelGJAll
        '
        Me.BtnDelGJAll.Location = New System.Drawing.Point(111, 82)
        Me.BtnDelGJAll.Name = "BtnDelGJAll"
        Me.BtnDelGJAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelGJAll.TabIndex = 6
        Me.BtnDelGJAll.Text = "清空"
        Me.BtnDelGJAll.UseVisualStyleBackColor = True
        '
        'BtnDelGJ
        '
        Me.BtnDelGJ.Location = New System.Drawing.Point(111, 51)
        Me.BtnDelGJ.Name = "BtnDelGJ"
        Me.BtnDelGJ.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelGJ.TabIndex = 4
        Me.BtnDelGJ.Text = "删除"
        Me.BtnDelGJ.UseVisualStyleBackColor = True
        '
        'ListGJ
        '
        Me.ListGJ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListGJ.FormattingEnabled = True
        Me.ListGJ.HorizontalScrollbar = True
        Me.ListGJ.ItemHeight = 12
        Me.ListGJ.Location = New System.Drawing.Point(6, 19)
        Me.ListGJ.Name = "ListGJ"
        Me.ListGJ.Size = New System.Drawing.Size(100, 88)
        Me.ListGJ.TabIndex = 1
        '
        'BtnGetGJ
        '
        Me.BtnGetGJ.Location = New System.Drawing.Point(111, 20)
        Me.BtnGetGJ.Name = "BtnGetGJ"
        Me.BtnGetGJ.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetGJ.TabIndex = 3
        Me.BtnGetGJ.Text = "提取"
        Me.BtnGetGJ.UseVisualStyleBackColor = True
        '
        'gb_starPoint
        '
        Me.gb_starPoint.Controls.Add(Me.BtnDelPointAll)
        Me.gb_starPoint.Controls.Add(Me.BtnDelPoint)
        Me.gb_starPoint.Controls.Add(Me.ListPoint)
        Me.gb_starPoint.Controls.Add(Me.BtnGetPoint)
        Me.gb_starPoint.Location = New System.Drawing.Point(537, 3)
        Me.gb_starPoint.Name = "gb_starPoint"
        Me.gb_starPoint.Size = New System.Drawing.Size(175, 117)
        Me.gb_starPoint.TabIndex = 28
        Me.gb_starPoint.TabStop = False
        Me.gb_starPoint.Text = "系统起始点标记"
        '
        'BtnDelPointAll
        '
        Me.BtnDelPointAll.Location = New System.Drawing.Point(111, 82)
        Me.BtnDelPointAll.Name = "BtnDelPointAll"
        Me.BtnDelPointAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelPointAll.TabIndex = 6
        Me.BtnDelPointAll.Text = "清空"
        Me.BtnDelPointAll.UseVisualStyleBackColor = True
        '
        'BtnDelPoint
        '
        Me.BtnDelPoint.Location = New System.Drawing.Point(111, 51)
        Me.BtnDelPoint.Name = "BtnDelPoint"
        Me.BtnDelPoint.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelPoint.TabIndex = 4
        Me.BtnDelPoint.Text = "删除"
        Me.BtnDelPoint.UseVisualStyleBackColor = True
        '
        'ListPoint
        '
        Me.ListPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListPoint.FormattingEnabled = True
        Me.ListPoint.HorizontalScrollbar = True
        Me.ListPoint.ItemHeight = 12
        Me.ListPoint.Location = New System.Drawing.Point(6, 19)
        Me.ListPoint.Name = "ListPoint"
        Me.ListPoint.Size = New System.Drawing.Size(100, 88)
        Me.ListPoint.TabIndex = 1
        '
        'BtnGetPoint
        '
        Me.BtnGetPoint.Location = New System.Drawing.Point(111, 20)
        Me.BtnGetPoint.Name = "BtnGetPoint"
        Me.BtnGetPoint.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetPoint.TabIndex = 3
        Me.BtnGetPoint.Text = "标记"
        Me.BtnGetPoint.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button2.Location = New System.Drawing.Point(7, 148)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 25)
        Me.Button2.TabIndex = 35
        Me.Button2.Text = "规则设置"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox3.Controls.Add(Me.BtnDelZF)
        Me.GroupBox3.Controls.Add(Me.ListZF)
        Me.GroupBox3.Controls.Add(Me.BtnGetZF)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(171, 117)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "喷淋标注图层"
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Location = New System.Drawing.Point(112, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Location = New System.Drawing.Point(112, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 19)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(100, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Location = New System.Drawing.Point(112, 19)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(50, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(719, 177)
        Me.TabControl1.TabIndex = 28
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(711, 151)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "规则"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox7)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.cmbSprayerType)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.lab_diameter)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.txtNozzleDiameter)
        Me.Panel2.Controls.Add(Me.txtMaxLen)
        Me.Panel2.Controls.Add(Me.cbRed)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.txtpipeDiam)
        Me.Panel2.Controls.Add(Me.txtSubsection)
        Me.Panel2.Controls.Add(Me.txtDiameter)
        Me.Panel2.Controls.Add(Me.txtInterval)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(705, 145)
        Me.Panel2.TabIndex = 33
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cmbConfiguration)
        Me.GroupBox7.Controls.Add(Me.cbDerivation)
        Me.GroupBox7.Controls.Add(Me.btnConfiguration)
        Me.GroupBox7.Location = New System.Drawing.Point(347, 102)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(350, 39)
        Me.GroupBox7.TabIndex = 40
        Me.GroupBox7.TabStop = False
        '
        'cmbConfiguration
        '
        Me.cmbConfiguration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConfiguration.FormattingEnabled = True
        Me.cmbConfiguration.Location = New System.Drawing.Point(111, 14)
        Me.cmbConfiguration.Name = "cmbConfiguration"
        Me.cmbConfiguration.Size = New System.Drawing.Size(121, 20)
        Me.cmbConfiguration.TabIndex = 39
        '
        'cbDerivation
        '
        Me.cbDerivation.AutoSize = True
        Me.cbDerivation.Location = New System.Drawing.Point(7, 15)
        Me.cbDerivation.Name = "cbDerivation"
        Me.cbDerivation.Size = New System.Drawing.Size(72, 16)
        Me.cbDerivation.TabIndex = 38
        Me.cbDerivation.Text = "推导识别"
        Me.cbDerivation.UseVisualStyleBackColor = True
        '
        'btnConfiguration
        '
        Me.btnConfiguration.Location = New System.Drawing.Point(263, 12)
        Me.btnConfiguration.Name = "btnConfiguration"
        Me.btnConfiguration.Size = New System.Drawing.Size(80, 23)
        Me.btnConfiguration.TabIndex = 37
        Me.btnConfiguration.Text = "危险级设置"
        Me.btnConfiguration.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 12)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "连通最大距离(mm)："
        '
        'cmbSprayerType
        '
        Me.cmbSprayerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSprayerType.FormattingEnabled = True
        Me.cmbSprayerType.Location = New System.Drawing.Point(171, 117)
        Me.cmbSprayerType.Name = "cmbSprayerType"
        Me.cmbSprayerType.Size = New System.Drawing.Size(106, 20)
        Me.cmbSprayerType.TabIndex = 39
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 12)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "立管管径(mm)："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(352, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 12)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "CAD喷头直径≤（mm）："
        '
        'lab_diameter
        '
        Me.lab_diameter.AutoSize = True
        Me.lab_diameter.Location = New System.Drawing.Point(352, 51)
        Me.lab_diameter.Name = "lab_diameter"
        Me.lab_diameter.Size = New System.Drawing.Size(137, 12)
        Me.lab_diameter.TabIndex = 28
        Me.lab_diameter.Text = "未标注喷淋管管径(mm)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 119)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "喷头类型："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(149, 12)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "弧形管最大分段长度(mm)："
        '
        'txtNozzleDiameter
        '
        Me.txtNozzleDiameter.Location = New System.Drawing.Point(518, 19)
        Me.txtNozzleDiameter.Name = "txtNozzleDiameter"
        Me.txtNozzleDiameter.Size = New System.Drawing.Size(100, 21)
        Me.txtNozzleDiameter.TabIndex = 5
        Me.txtNozzleDiameter.Text = "800"
        '
        'txtMaxLen
        '
        Me.txtMaxLen.Location = New System.Drawing.Point(171, 19)
        Me.txtMaxLen.Name = "txtMaxLen"
        Me.txtMaxLen.Size = New System.Drawing.Size(105, 21)
        Me.txtMaxLen.TabIndex = 1
        Me.txtMaxLen.Text = "1000"
        '
        'cbRed
        '
        Me.cbRed.AutoSize = True
        Me.cbRed.Location = New System.Drawing.Point(354, 82)
        Me.cbRed.Name = "cbRed"
        Me.cbRed.Size = New System.Drawing.Size(144, 16)
        Me.cbRed.TabIndex = 7
        Me.cbRed.Text = "管线断开处用云线圈出"
        Me.cbRed.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "管件间距(mm)："
        Me.Label3.Visible = False
        '
        'txtpipeDiam
        '
        Me.txtpipeDiam.Location = New System.Drawing.Point(518, 48)
        Me.txtpipeDiam.Name = "txtpipeDiam"
        Me.txtpipeDiam.Size = New System.Drawing.Size(105, 21)
        Me.txtpipeDiam.TabIndex = 6
        Me.txtpipeDiam.Text = "100"
        '
        'txtSubsection
        '
        Me.txtSubsection.Location = New System.Drawing.Point(171, 85)
        Me.txtSubsection.Name = "txtSubsection"
        Me.txtSubsection.Size = New System.Drawing.Size(105, 21)
        Me.txtSubsection.TabIndex = 4
        Me.txtSubsection.Text = "4000"
        '
        'txtDiameter
        '
        Me.txtDiameter.Location = New System.Drawing.Point(171, 52)
        Me.txtDiameter.Name = "txtDiameter"
        Me.txtDiameter.Size = New System.Drawing.Size(105, 21)
        Me.txtDiameter.TabIndex = 2
        Me.txtDiameter.Text = "25"
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(171, 151)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(105, 21)
        Me.txtInterval.TabIndex = 3
        Me.txtInterval.Text = "100"
        Me.txtInterval.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(711, 151)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "说明"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SprayChangeFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(723, 367)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SprayChangeFrm"
        Me.Text = "喷淋转化"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.gb_starPoint.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents BtnDelZLAll As Button
    Friend WithEvents BtnGetZL As Button
    Friend WithEvents BtnDelZL As Button
    Friend WithEvents ListZL As ListBox
    Friend WithEvents SplitZong As SplitContainer
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents cbShow As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents BtnDelGJAll As Button
    Friend WithEvents BtnDelGJ As Button
    Friend WithEvents ListGJ As ListBox
    Friend WithEvents BtnGetGJ As Button
    Friend WithEvents gb_starPoint As GroupBox
    Friend WithEvents BtnDelPointAll As Button
    Friend WithEvents BtnDelPoint As Button
    Friend WithEvents ListPoint As ListBox
    Friend WithEvents BtnGetPoint As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents BtnSelect As Button
    Friend WithEvents BtnChange As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents BtnDelZfAll As Button
    Friend WithEvents BtnDelZF As Button
    Friend WithEvents ListZF As ListBox
    Friend WithEvents BtnGetZF As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents cmbConfiguration As ComboBox
    Friend WithEvents cbDerivation As CheckBox
    Friend WithEvents btnConfiguration As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbSprayerType As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lab_diameter As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtNozzleDiameter As TextBox
    Friend WithEvents txtMaxLen As TextBox
    Friend WithEvents cbRed As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtpipeDiam As TextBox
    Friend WithEvents txtSubsection As TextBox
    Friend WithEvents txtDiameter As TextBox
    Friend WithEvents txtInterval As TextBox
    Friend WithEvents TabPage1 As TabPage
End Class
