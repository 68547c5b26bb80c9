<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WallSetForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WallSetForm))
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.btnDelZFAll = New System.Windows.Forms.Button()
        Me.BtnGet = New System.Windows.Forms.Button()
        Me.ListWallLine = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnDelMCDAll = New System.Windows.Forms.Button()
        Me.BtnDelQ = New System.Windows.Forms.Button()
        Me.BtnGetQ = New System.Windows.Forms.Button()
        Me.ListMCD = New System.Windows.Forms.ListBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.WallType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtQHWC = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtQMCLT = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtQLT = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txbSBF = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQH = New System.Windows.Forms.TextBox()
        Me.txtqz = New System.Windows.Forms.TextBox()
        Me.spt1 = New System.Windows.Forms.SplitContainer()
        Me.btnCX = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnWallNameClear = New System.Windows.Forms.Button()
        Me.BtnWallNameGet = New System.Windows.Forms.Button()
        Me.ListWallName = New System.Windows.Forms.ListBox()
        Me.BtnWallNameDel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spt1.Panel1.SuspendLayout()
        Me.spt1.Panel2.SuspendLayout()
        Me.spt1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(115, 50)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbShow)
        Me.GroupBox1.Controls.Add(Me.btnDelZFAll)
        Me.GroupBox1.Controls.Add(Me.BtnGet)
        Me.GroupBox1.Controls.Add(Me.ListWallLine)
        Me.GroupBox1.Controls.Add(Me.BtnDelZF)
        Me.GroupBox1.Location = New System.Drawing.Point(196, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 116)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "提取墙边线图层"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(-72, -3)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 40
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'btnDelZFAll
        '
        Me.btnDelZFAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelZFAll.Location = New System.Drawing.Point(115, 82)
        Me.btnDelZFAll.Name = "btnDelZFAll"
        Me.btnDelZFAll.Size = New System.Drawing.Size(60, 25)
        Me.btnDelZFAll.TabIndex = 8
        Me.btnDelZFAll.Text = "清空"
        Me.btnDelZFAll.UseVisualStyleBackColor = True
        '
        'BtnGet
        '
        Me.BtnGet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnGet.Location = New System.Drawing.Point(115, 18)
        Me.BtnGet.Name = "BtnGet"
        Me.BtnGet.Size = New System.Drawing.Size(60, 25)
        Me.BtnGet.TabIndex = 7
        Me.BtnGet.Text = "提取"
        Me.BtnGet.UseVisualStyleBackColor = True
        '
        'ListWallLine
        '
        Me.ListWallLine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListWallLine.FormattingEnabled = True
        Me.ListWallLine.HorizontalScrollbar = True
        Me.ListWallLine.ItemHeight = 12
        Me.ListWallLine.Location = New System.Drawing.Point(8, 21)
        Me.ListWallLine.Name = "ListWallLine"
        Me.ListWallLine.Size = New System.Drawing.Size(104, 88)
        Me.ListWallLine.TabIndex = 6
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnDelMCDAll)
        Me.GroupBox2.Controls.Add(Me.BtnDelQ)
        Me.GroupBox2.Controls.Add(Me.BtnGetQ)
        Me.GroupBox2.Controls.Add(Me.ListMCD)
        Me.GroupBox2.Location = New System.Drawing.Point(388, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(182, 116)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "门窗洞边线图层"
        '
        'btnDelMCDAll
        '
        Me.btnDelMCDAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelMCDAll.Location = New System.Drawing.Point(116, 82)
        Me.btnDelMCDAll.Name = "btnDelMCDAll"
        Me.btnDelMCDAll.Size = New System.Drawing.Size(60, 25)
        Me.btnDelMCDAll.TabIndex = 9
        Me.btnDelMCDAll.Text = "清空"
        Me.btnDelMCDAll.UseVisualStyleBackColor = True
        '
        'BtnDelQ
        '
        Me.BtnDelQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelQ.Location = New System.Drawing.Point(116, 50)
        Me.BtnDelQ.Name = "BtnDelQ"
        Me.BtnDelQ.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelQ.TabIndex = 9
        Me.BtnDelQ.Text = "删除"
        Me.BtnDelQ.UseVisualStyleBackColor = True
        '
        'BtnGetQ
        '
        Me.BtnGetQ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnGetQ.Location = New System.Drawing.Point(116, 18)
        Me.BtnGetQ.Name = "BtnGetQ"
        Me.BtnGetQ.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetQ.TabIndex = 8
        Me.BtnGetQ.Text = "提取"
        Me.BtnGetQ.UseVisualStyleBackColor = True
        '
        'ListMCD
        '
        Me.ListMCD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListMCD.FormattingEnabled = True
        Me.ListMCD.HorizontalScrollbar = True
        Me.ListMCD.ItemHeight = 12
        Me.ListMCD.Location = New System.Drawing.Point(9, 21)
        Me.ListMCD.Name = "ListMCD"
        Me.ListMCD.Size = New System.Drawing.Size(104, 88)
        Me.ListMCD.TabIndex = 7
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(495, 136)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(567, 150)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.墙边线提取:任意选择一个墙边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取" &
    "操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.门窗边线提取:任意选择一" &
    "个门窗边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) &
    Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3.墙厚设置：可按默认的墙厚值，也可自行输入添加墙厚值，设置的墙厚应与图形尺寸一致。" &
    Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
    Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'WallType
        '
        Me.WallType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WallType.FormattingEnabled = True
        Me.WallType.Items.AddRange(New Object() {"建筑墙", "结构墙"})
        Me.WallType.Location = New System.Drawing.Point(370, 15)
        Me.WallType.Name = "WallType"
        Me.WallType.Size = New System.Drawing.Size(184, 20)
        Me.WallType.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(303, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "墙体类型："
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.Controls.Add(Me.txtQHWC)
        Me.GroupBox6.Controls.Add(Me.Label10)
        Me.GroupBox6.Controls.Add(Me.txtQMCLT)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.txtQLT)
        Me.GroupBox6.Controls.Add(Me.Label8)
        Me.GroupBox6.Controls.Add(Me.Label7)
        Me.GroupBox6.Controls.Add(Me.txbSBF)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.txtQH)
        Me.GroupBox6.Controls.Add(Me.txtqz)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.WallType)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 5)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(565, 138)
        Me.GroupBox6.TabIndex = 33
        Me.GroupBox6.TabStop = False
        '
        'txtQHWC
        '
        Me.txtQHWC.Location = New System.Drawing.Point(434, 76)
        Me.txtQHWC.Name = "txtQHWC"
        Me.txtQHWC.Size = New System.Drawing.Size(120, 21)
        Me.txtQHWC.TabIndex = 43
        Me.txtQHWC.Text = "5"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(303, 79)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 12)
        Me.Label10.TabIndex = 42
        Me.Label10.Text = "墙厚误差范围(mm)："
        '
        'txtQMCLT
        '
        Me.txtQMCLT.Location = New System.Drawing.Point(183, 107)
        Me.txtQMCLT.Name = "txtQMCLT"
        Me.txtQMCLT.Size = New System.Drawing.Size(77, 21)
        Me.txtQMCLT.TabIndex = 41
        Me.txtQMCLT.Text = "50"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 110)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(173, 12)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = "墙与门窗连通的最大距离(mm)："
        '
        'txtQLT
        '
        Me.txtQLT.Location = New System.Drawing.Point(183, 76)
        Me.txtQLT.Name = "txtQLT"
        Me.txtQLT.Size = New System.Drawing.Size(77, 21)
        Me.txtQLT.TabIndex = 39
        Me.txtQLT.Text = "500"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 79)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(137, 12)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "墙连通的最大间距(mm)："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "标识符："
        '
        'txbSBF
        '
        Me.txbSBF.Location = New System.Drawing.Point(76, 14)
        Me.txbSBF.Name = "txbSBF"
        Me.txbSBF.Size = New System.Drawing.Size(184, 21)
        Me.txbSBF.TabIndex = 36
        Me.txbSBF.Text = "Q"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 12)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "墙厚设置(mm)："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(303, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "名称前缀："
        '
        'txtQH
        '
        Me.txtQH.Location = New System.Drawing.Point(99, 45)
        Me.txtQH.Name = "txtQH"
        Me.txtQH.Size = New System.Drawing.Size(455, 21)
        Me.txtQH.TabIndex = 4
        Me.txtQH.Text = "100,120,180,200,240,300,370"
        '
        'txtqz
        '
        Me.txtqz.Location = New System.Drawing.Point(375, 107)
        Me.txtqz.Name = "txtqz"
        Me.txtqz.Size = New System.Drawing.Size(179, 21)
        Me.txtqz.TabIndex = 1
        '
        'spt1
        '
        Me.spt1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.spt1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spt1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spt1.Location = New System.Drawing.Point(0, 0)
        Me.spt1.Name = "spt1"
        Me.spt1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spt1.Panel1
        '
        Me.spt1.Panel1.Controls.Add(Me.btnCX)
        Me.spt1.Panel1.Controls.Add(Me.Label3)
        Me.spt1.Panel1.Controls.Add(Me.BtnChange)
        Me.spt1.Panel1.Controls.Add(Me.GroupBox1)
        Me.spt1.Panel1.Controls.Add(Me.GroupBox2)
        Me.spt1.Panel1.Controls.Add(Me.Button1)
        Me.spt1.Panel1.Controls.Add(Me.GroupBox5)
        '
        'spt1.Panel2
        '
        Me.spt1.Panel2.Controls.Add(Me.TabControl1)
        Me.spt1.Size = New System.Drawing.Size(591, 356)
        Me.spt1.SplitterDistance = 173
        Me.spt1.TabIndex = 34
        '
        'btnCX
        '
        Me.btnCX.Location = New System.Drawing.Point(414, 136)
        Me.btnCX.Name = "btnCX"
        Me.btnCX.Size = New System.Drawing.Size(75, 25)
        Me.btnCX.TabIndex = 6
        Me.btnCX.Text = "框选转化"
        Me.btnCX.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label3.Font = New System.Drawing.Font("宋体", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(71, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 8)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(16, 136)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.BtnWallNameClear)
        Me.GroupBox5.Controls.Add(Me.BtnWallNameGet)
        Me.GroupBox5.Controls.Add(Me.ListWallName)
        Me.GroupBox5.Controls.Add(Me.BtnWallNameDel)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(182, 116)
        Me.GroupBox5.TabIndex = 24
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "提取墙名称图层"
        '
        'BtnWallNameClear
        '
        Me.BtnWallNameClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnWallNameClear.Location = New System.Drawing.Point(115, 82)
        Me.BtnWallNameClear.Name = "BtnWallNameClear"
        Me.BtnWallNameClear.Size = New System.Drawing.Size(60, 25)
        Me.BtnWallNameClear.TabIndex = 8
        Me.BtnWallNameClear.Text = "清空"
        Me.BtnWallNameClear.UseVisualStyleBackColor = True
        '
        'BtnWallNameGet
        '
        Me.BtnWallNameGet.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnWallNameGet.Location = New System.Drawing.Point(116, 22)
        Me.BtnWallNameGet.Name = "BtnWallNameGet"
        Me.BtnWallNameGet.Size = New System.Drawing.Size(60, 25)
        Me.BtnWallNameGet.TabIndex = 7
        Me.BtnWallNameGet.Text = "提取"
        Me.BtnWallNameGet.UseVisualStyleBackColor = True
        '
        'ListWallName
        '
        Me.ListWallName.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListWallName.FormattingEnabled = True
        Me.ListWallName.HorizontalScrollbar = True
        Me.ListWallName.ItemHeight = 12
        Me.ListWallName.Location = New System.Drawing.Point(8, 20)
        Me.ListWallName.Name = "ListWallName"
        Me.ListWallName.Size = New System.Drawing.Size(104, 88)
        Me.ListWallName.TabIndex = 6
        '
        'BtnWallNameDel
        '
        Me.BtnWallNameDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnWallNameDel.Location = New System.Drawing.Point(116, 52)
        Me.BtnWallNameDel.Name = "BtnWallNameDel"
        Me.BtnWallNameDel.Size = New System.Drawing.Size(60, 25)
        Me.BtnWallNameDel.TabIndex = 3
        Me.BtnWallNameDel.Text = "删除"
        Me.BtnWallNameDel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(587, 175)
        Me.TabControl1.TabIndex = 35
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(579, 149)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(579, 149)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(3, -3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(573, 170)
        Me.GroupBox3.TabIndex = 35
        Me.GroupBox3.TabStop = False
        '
        'WallSetForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(591, 356)
        Me.Controls.Add(Me.spt1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "WallSetForm"
        Me.ShowIcon = False
        Me.Text = "转化墙"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.spt1.Panel1.ResumeLayout(False)
        Me.spt1.Panel2.ResumeLayout(False)
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spt1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnGet As System.Windows.Forms.Button
    Friend WithEvents ListWallLine As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListMCD As System.Windows.Forms.ListBox
    Friend WithEvents BtnDelQ As System.Windows.Forms.Button
    Friend WithEvents BtnGetQ As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents WallType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnDelZFAll As System.Windows.Forms.Button
    Friend WithEvents btnDelMCDAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents spt1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnWallNameClear As System.Windows.Forms.Button
    Friend WithEvents BtnWallNameGet As System.Windows.Forms.Button
    Friend WithEvents ListWallName As System.Windows.Forms.ListBox
    Friend WithEvents BtnWallNameDel As System.Windows.Forms.Button
    Friend WithEvents txtqz As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtQH As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txbSBF As System.Windows.Forms.TextBox
    Friend WithEvents txtQMCLT As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtQLT As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtQHWC As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnCX As System.Windows.Forms.Button
End Class
