<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DLJForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DLJForm))
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtMinArea = New System.Windows.Forms.TextBox()
        Me.txtMaxArea = New System.Windows.Forms.TextBox()
        Me.txtMinPeri = New System.Windows.Forms.TextBox()
        Me.txtMaxPeri = New System.Windows.Forms.TextBox()
        Me.rbPeri = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbArea = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbLevel = New System.Windows.Forms.ComboBox()
        Me.tLevelOffset = New System.Windows.Forms.TextBox()
        Me.rbSetHeight = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rbSetByDB = New System.Windows.Forms.RadioButton()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.tNameBefore = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tDJHeight = New System.Windows.Forms.TextBox()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBzKey = New System.Windows.Forms.TextBox()
        Me.labBis = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BtnPoint = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.btnDJTable = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(411, 127)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.tbName)
        Me.GroupBox3.Controls.Add(Me.tNameBefore)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.tDJHeight)
        Me.GroupBox3.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TextBzKey)
        Me.GroupBox3.Controls.Add(Me.labBis)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(405, 121)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtMinArea)
        Me.Panel2.Controls.Add(Me.txtMaxArea)
        Me.Panel2.Controls.Add(Me.txtMinPeri)
        Me.Panel2.Controls.Add(Me.txtMaxPeri)
        Me.Panel2.Controls.Add(Me.rbPeri)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.rbArea)
        Me.Panel2.Location = New System.Drawing.Point(7, 37)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(397, 26)
        Me.Panel2.TabIndex = 22
        '
        'txtMinArea
        '
        Me.txtMinArea.Location = New System.Drawing.Point(286, 3)
        Me.txtMinArea.Name = "txtMinArea"
        Me.txtMinArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMinArea.TabIndex = 21
        Me.txtMinArea.Text = "0.64"
        '
        'txtMaxArea
        '
        Me.txtMaxArea.Location = New System.Drawing.Point(351, 3)
        Me.txtMaxArea.Name = "txtMaxArea"
        Me.txtMaxArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMaxArea.TabIndex = 21
        Me.txtMaxArea.Text = "9"
        '
        'txtMinPeri
        '
        Me.txtMinPeri.Location = New System.Drawing.Point(88, 2)
        Me.txtMinPeri.Name = "txtMinPeri"
        Me.txtMinPeri.Size = New System.Drawing.Size(39, 21)
        Me.txtMinPeri.TabIndex = 21
        Me.txtMinPeri.Text = "3200"
        '
        'txtMaxPeri
        '
        Me.txtMaxPeri.Location = New System.Drawing.Point(151, 2)
        Me.txtMaxPeri.Name = "txtMaxPeri"
        Me.txtMaxPeri.Size = New System.Drawing.Size(39, 21)
        Me.txtMaxPeri.TabIndex = 21
        Me.txtMaxPeri.Text = "12000"
        '
        'rbPeri
        '
        Me.rbPeri.AutoSize = True
        Me.rbPeri.Checked = True
        Me.rbPeri.Location = New System.Drawing.Point(3, 4)
        Me.rbPeri.Name = "rbPeri"
        Me.rbPeri.Size = New System.Drawing.Size(83, 16)
        Me.rbPeri.TabIndex = 28
        Me.rbPeri.TabStop = True
        Me.rbPeri.Text = "周长(mm)："
        Me.rbPeri.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(134, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 12)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "~"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(331, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 12)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "~"
        '
        'rbArea
        '
        Me.rbArea.AutoSize = True
        Me.rbArea.Location = New System.Drawing.Point(201, 5)
        Me.rbArea.Name = "rbArea"
        Me.rbArea.Size = New System.Drawing.Size(83, 16)
        Me.rbArea.TabIndex = 28
        Me.rbArea.Text = "面积(m²)："
        Me.rbArea.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbLevel)
        Me.Panel1.Controls.Add(Me.tLevelOffset)
        Me.Panel1.Controls.Add(Me.rbSetHeight)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.rbSetByDB)
        Me.Panel1.Location = New System.Drawing.Point(2, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(404, 26)
        Me.Panel1.TabIndex = 44
        '
        'cbLevel
        '
        Me.cbLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLevel.FormattingEnabled = True
        Me.cbLevel.Items.AddRange(New Object() {"顶", "底"})
        Me.cbLevel.Location = New System.Drawing.Point(76, 3)
        Me.cbLevel.Name = "cbLevel"
        Me.cbLevel.Size = New System.Drawing.Size(39, 20)
        Me.cbLevel.TabIndex = 63
        '
        'tLevelOffset
        '
        Me.tLevelOffset.Location = New System.Drawing.Point(161, 3)
        Me.tLevelOffset.Name = "tLevelOffset"
        Me.tLevelOffset.Size = New System.Drawing.Size(33, 21)
        Me.tLevelOffset.TabIndex = 25
        Me.tLevelOffset.Text = "0"
        '
        'rbSetHeight
        '
        Me.rbSetHeight.AutoSize = True
        Me.rbSetHeight.Checked = True
        Me.rbSetHeight.Location = New System.Drawing.Point(8, 5)
        Me.rbSetHeight.Name = "rbSetHeight"
        Me.rbSetHeight.Size = New System.Drawing.Size(71, 16)
        Me.rbSetHeight.TabIndex = 32
        Me.rbSetHeight.TabStop = True
        Me.rbSetHeight.Text = "指定独基"
        Me.rbSetHeight.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(115, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 12)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "标高(m)"
        '
        'rbSetByDB
        '
        Me.rbSetByDB.AutoSize = True
        Me.rbSetByDB.Location = New System.Drawing.Point(206, 5)
        Me.rbSetByDB.Name = "rbSetByDB"
        Me.rbSetByDB.Size = New System.Drawing.Size(155, 16)
        Me.rbSetByDB.TabIndex = 30
        Me.rbSetByDB.Text = "独基顶标高同底板顶标高"
        Me.rbSetByDB.UseVisualStyleBackColor = True
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(182, 93)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(69, 21)
        Me.tbName.TabIndex = 31
        Me.tbName.Text = "CT1"
        '
        'tNameBefore
        '
        Me.tNameBefore.Location = New System.Drawing.Point(328, 93)
        Me.tNameBefore.Name = "tNameBefore"
        Me.tNameBefore.Size = New System.Drawing.Size(69, 21)
        Me.tNameBefore.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "独基厚度(mm)："
        '
        'tDJHeight
        '
        Me.tDJHeight.Location = New System.Drawing.Point(112, 66)
        Me.tDJHeight.Name = "tDJHeight"
        Me.tDJHeight.Size = New System.Drawing.Size(84, 21)
        Me.tDJHeight.TabIndex = 0
        Me.tDJHeight.Text = "1000"
        '
        'BtnIsNeedChangle
        '
        Me.BtnIsNeedChangle.AutoSize = True
        Me.BtnIsNeedChangle.Checked = True
        Me.BtnIsNeedChangle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(10, 95)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(180, 16)
        Me.BtnIsNeedChangle.TabIndex = 11
        Me.BtnIsNeedChangle.Text = "生成无名称的独基且命名为："
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(266, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "名称前缀："
        '
        'TextBzKey
        '
        Me.TextBzKey.Location = New System.Drawing.Point(265, 66)
        Me.TextBzKey.Name = "TextBzKey"
        Me.TextBzKey.Size = New System.Drawing.Size(132, 21)
        Me.TextBzKey.TabIndex = 6
        Me.TextBzKey.Text = "CT、J、ZT"
        '
        'labBis
        '
        Me.labBis.AutoSize = True
        Me.labBis.Location = New System.Drawing.Point(206, 70)
        Me.labBis.Name = "labBis"
        Me.labBis.Size = New System.Drawing.Size(53, 12)
        Me.labBis.TabIndex = 23
        Me.labBis.Text = "标识符："
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(411, 124)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(405, 118)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(399, 98)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.独立基础标注提取:任意选择一个基础标注,同图层的标注将隐藏,提取直至标注图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.独立基础边线提取:任意选择一个基础边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""ESC""" & _
    "键退出提取操作" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'BtnPoint
        '
        Me.BtnPoint.Location = New System.Drawing.Point(179, 155)
        Me.BtnPoint.Name = "BtnPoint"
        Me.BtnPoint.Size = New System.Drawing.Size(75, 25)
        Me.BtnPoint.TabIndex = 10
        Me.BtnPoint.Text = "点选转化"
        Me.BtnPoint.UseVisualStyleBackColor = True
        '
        'SplitZong
        '
        Me.SplitZong.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitZong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitZong.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitZong.IsSplitterFixed = True
        Me.SplitZong.Location = New System.Drawing.Point(0, 0)
        Me.SplitZong.Name = "SplitZong"
        Me.SplitZong.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitZong.Panel1
        '
        Me.SplitZong.Panel1.Controls.Add(Me.Label6)
        Me.SplitZong.Panel1.Controls.Add(Me.btnDJTable)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnPoint)
        Me.SplitZong.Panel1.Controls.Add(Me.Button1)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox4)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(423, 351)
        Me.SplitZong.SplitterDistance = 190
        Me.SplitZong.TabIndex = 24
        '
        'btnDJTable
        '
        Me.btnDJTable.Location = New System.Drawing.Point(98, 155)
        Me.btnDJTable.Name = "btnDJTable"
        Me.btnDJTable.Size = New System.Drawing.Size(75, 25)
        Me.btnDJTable.TabIndex = 1
        Me.btnDJTable.Text = "识别基础表"
        Me.btnDJTable.UseVisualStyleBackColor = True
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(341, 155)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 2
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(66, 163)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(9, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(260, 155)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 6
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.cbShow)
        Me.GroupBox4.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox4.Controls.Add(Me.ListZL)
        Me.GroupBox4.Controls.Add(Me.BtnDelLine)
        Me.GroupBox4.Controls.Add(Me.BtnGetZL)
        Me.GroupBox4.Location = New System.Drawing.Point(219, 5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(197, 121)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取独立基础的边线图层"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(-84, 5)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 43
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Location = New System.Drawing.Point(132, 81)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(6, 20)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 1
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Location = New System.Drawing.Point(132, 50)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Location = New System.Drawing.Point(132, 19)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox2.Controls.Add(Me.ListZF)
        Me.GroupBox2.Controls.Add(Me.BtnGetZF)
        Me.GroupBox2.Controls.Add(Me.BtnDelZF)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 122)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "提取独立基础的标注图层"
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Location = New System.Drawing.Point(134, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(6, 20)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(120, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Location = New System.Drawing.Point(134, 20)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Location = New System.Drawing.Point(134, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(419, 153)
        Me.TabControl1.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(10, 134)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(317, 12)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "友情提示：先识别基础表获取基础高度可一步到位转化基础"
        '
        'DLJForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(423, 351)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DLJForm"
        Me.ShowIcon = False
        Me.Text = "独立基础转化"
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbArea As System.Windows.Forms.RadioButton
    Friend WithEvents rbPeri As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tDJHeight As System.Windows.Forms.TextBox
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents tLevelOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBzKey As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMinPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxArea As System.Windows.Forms.TextBox
    Friend WithEvents labBis As System.Windows.Forms.Label
    Friend WithEvents txtMinArea As System.Windows.Forms.TextBox
    Friend WithEvents tNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BtnPoint As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents cbLevel As System.Windows.Forms.ComboBox
    Friend WithEvents rbSetHeight As System.Windows.Forms.RadioButton
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents rbSetByDB As System.Windows.Forms.RadioButton
    Friend WithEvents btnDJTable As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
