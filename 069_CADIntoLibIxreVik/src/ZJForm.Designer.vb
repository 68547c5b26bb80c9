<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZJForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnPoint = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.SplitZong = New System.Windows.Forms.SplitContainer()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tbSRLeaght = New System.Windows.Forms.TextBox()
        Me.rbSRCT = New System.Windows.Forms.RadioButton()
        Me.tLevelOffset = New System.Windows.Forms.TextBox()
        Me.rbSetHeight = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rbPeri = New System.Windows.Forms.RadioButton()
        Me.txtMaxArea = New System.Windows.Forms.TextBox()
        Me.txtMinPeri = New System.Windows.Forms.TextBox()
        Me.txtMaxPeri = New System.Windows.Forms.TextBox()
        Me.txtMinArea = New System.Windows.Forms.TextBox()
        Me.rbArea = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tNameBefore = New System.Windows.Forms.TextBox()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tDJHeight = New System.Windows.Forms.TextBox()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBzKey = New System.Windows.Forms.TextBox()
        Me.labBis = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitZong.Panel1.SuspendLayout()
        Me.SplitZong.Panel2.SuspendLayout()
        Me.SplitZong.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(64, 142)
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
        Me.Button1.Location = New System.Drawing.Point(9, 132)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(336, 132)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnPoint
        '
        Me.BtnPoint.Location = New System.Drawing.Point(174, 132)
        Me.BtnPoint.Name = "BtnPoint"
        Me.BtnPoint.Size = New System.Drawing.Size(75, 25)
        Me.BtnPoint.TabIndex = 10
        Me.BtnPoint.Text = "点选转化"
        Me.BtnPoint.UseVisualStyleBackColor = True
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(255, 132)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 6
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox2.Controls.Add(Me.ListZF)
        Me.GroupBox2.Controls.Add(Me.BtnGetZF)
        Me.GroupBox2.Controls.Add(Me.BtnDelZF)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "提取桩基的标注图层"
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZfAll.Location = New System.Drawing.Point(134, 82)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.BtnGetZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZF.Location = New System.Drawing.Point(134, 20)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZF.Location = New System.Drawing.Point(134, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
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
        Me.SplitZong.Panel1.Controls.Add(Me.BtnChange)
        Me.SplitZong.Panel1.Controls.Add(Me.cbShow)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnPoint)
        Me.SplitZong.Panel1.Controls.Add(Me.Label1)
        Me.SplitZong.Panel1.Controls.Add(Me.BtnSelect)
        Me.SplitZong.Panel1.Controls.Add(Me.Button1)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox4)
        Me.SplitZong.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitZong.Panel2
        '
        Me.SplitZong.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitZong.Size = New System.Drawing.Size(423, 341)
        Me.SplitZong.SplitterDistance = 170
        Me.SplitZong.TabIndex = 24
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(137, 10)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 39
        Me.cbShow.Text = "只显示已提取图层"
        Me.cbShow.UseVisualStyleBackColor = True
        Me.cbShow.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.BtnDelZlAll)
        Me.GroupBox4.Controls.Add(Me.ListZL)
        Me.GroupBox4.Controls.Add(Me.BtnDelLine)
        Me.GroupBox4.Controls.Add(Me.BtnGetZL)
        Me.GroupBox4.Location = New System.Drawing.Point(219, 5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 117)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取桩基的边线图层"
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelZlAll.Location = New System.Drawing.Point(132, 82)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.BtnDelLine.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelLine.Location = New System.Drawing.Point(132, 51)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(60, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnGetZL.Location = New System.Drawing.Point(132, 20)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(60, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(419, 163)
        Me.TabControl1.TabIndex = 25
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(411, 137)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel1)
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.Controls.Add(Me.tNameBefore)
        Me.GroupBox3.Controls.Add(Me.tbName)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.tDJHeight)
        Me.GroupBox3.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TextBzKey)
        Me.GroupBox3.Controls.Add(Me.labBis)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(405, 131)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tbSRLeaght)
        Me.Panel1.Controls.Add(Me.rbSRCT)
        Me.Panel1.Controls.Add(Me.tLevelOffset)
        Me.Panel1.Controls.Add(Me.rbSetHeight)
        Me.Panel1.Location = New System.Drawing.Point(1, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(403, 26)
        Me.Panel1.TabIndex = 54
        '
        'tbSRLeaght
        '
        Me.tbSRLeaght.Location = New System.Drawing.Point(359, 3)
        Me.tbSRLeaght.Name = "tbSRLeaght"
        Me.tbSRLeaght.Size = New System.Drawing.Size(39, 21)
        Me.tbSRLeaght.TabIndex = 52
        Me.tbSRLeaght.Text = "100"
        '
        'rbSRCT
        '
        Me.rbSRCT.AutoSize = True
        Me.rbSRCT.Location = New System.Drawing.Point(212, 4)
        Me.rbSRCT.Name = "rbSRCT"
        Me.rbSRCT.Size = New System.Drawing.Size(155, 16)
        Me.rbSRCT.TabIndex = 50
        Me.rbSRCT.TabStop = True
        Me.rbSRCT.Text = "桩基伸入承台高度(mm)："
        Me.rbSRCT.UseVisualStyleBackColor = True
        '
        'tLevelOffset
        '
        Me.tLevelOffset.Location = New System.Drawing.Point(142, 3)
        Me.tLevelOffset.Name = "tLevelOffset"
        Me.tLevelOffset.Size = New System.Drawing.Size(54, 21)
        Me.tLevelOffset.TabIndex = 25
        '
        'rbSetHeight
        '
        Me.rbSetHeight.AutoSize = True
        Me.rbSetHeight.Location = New System.Drawing.Point(11, 4)
        Me.rbSetHeight.Name = "rbSetHeight"
        Me.rbSetHeight.Size = New System.Drawing.Size(125, 16)
        Me.rbSetHeight.TabIndex = 51
        Me.rbSetHeight.TabStop = True
        Me.rbSetHeight.Text = "指定桩基标高(m)："
        Me.rbSetHeight.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbPeri)
        Me.Panel2.Controls.Add(Me.txtMaxArea)
        Me.Panel2.Controls.Add(Me.txtMinPeri)
        Me.Panel2.Controls.Add(Me.txtMaxPeri)
        Me.Panel2.Controls.Add(Me.txtMinArea)
        Me.Panel2.Controls.Add(Me.rbArea)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Location = New System.Drawing.Point(0, 35)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(405, 27)
        Me.Panel2.TabIndex = 55
        '
        'rbPeri
        '
        Me.rbPeri.AutoSize = True
        Me.rbPeri.Location = New System.Drawing.Point(12, 6)
        Me.rbPeri.Name = "rbPeri"
        Me.rbPeri.Size = New System.Drawing.Size(83, 16)
        Me.rbPeri.TabIndex = 47
        Me.rbPeri.TabStop = True
        Me.rbPeri.Text = "周长(mm)："
        Me.rbPeri.UseVisualStyleBackColor = True
        '
        'txtMaxArea
        '
        Me.txtMaxArea.Location = New System.Drawing.Point(360, 5)
        Me.txtMaxArea.Name = "txtMaxArea"
        Me.txtMaxArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMaxArea.TabIndex = 44
        Me.txtMaxArea.Text = "20"
        '
        'txtMinPeri
        '
        Me.txtMinPeri.Location = New System.Drawing.Point(97, 4)
        Me.txtMinPeri.Name = "txtMinPeri"
        Me.txtMinPeri.Size = New System.Drawing.Size(39, 21)
        Me.txtMinPeri.TabIndex = 43
        Me.txtMinPeri.Text = "1200"
        '
        'txtMaxPeri
        '
        Me.txtMaxPeri.Location = New System.Drawing.Point(158, 4)
        Me.txtMaxPeri.Name = "txtMaxPeri"
        Me.txtMaxPeri.Size = New System.Drawing.Size(39, 21)
        Me.txtMaxPeri.TabIndex = 42
        Me.txtMaxPeri.Text = "12000"
        '
        'txtMinArea
        '
        Me.txtMinArea.Location = New System.Drawing.Point(299, 5)
        Me.txtMinArea.Name = "txtMinArea"
        Me.txtMinArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMinArea.TabIndex = 45
        Me.txtMinArea.Text = "0.08"
        '
        'rbArea
        '
        Me.rbArea.AutoSize = True
        Me.rbArea.Location = New System.Drawing.Point(213, 6)
        Me.rbArea.Name = "rbArea"
        Me.rbArea.Size = New System.Drawing.Size(83, 16)
        Me.rbArea.TabIndex = 46
        Me.rbArea.TabStop = True
        Me.rbArea.Text = "面积(m²)："
        Me.rbArea.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(143, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 12)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "~"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(343, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 12)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "~"
        '
        'tNameBefore
        '
        Me.tNameBefore.Location = New System.Drawing.Point(299, 95)
        Me.tNameBefore.Name = "tNameBefore"
        Me.tNameBefore.Size = New System.Drawing.Size(100, 21)
        Me.tNameBefore.TabIndex = 21
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(183, 95)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(43, 21)
        Me.tbName.TabIndex = 53
        Me.tbName.Text = "ZJ1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "桩基长度(mm)："
        '
        'tDJHeight
        '
        Me.tDJHeight.Location = New System.Drawing.Point(113, 66)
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
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(12, 97)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(180, 16)
        Me.BtnIsNeedChangle.TabIndex = 11
        Me.BtnIsNeedChangle.Text = "生成无名称的桩基且命名为："
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(238, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "名称前缀："
        '
        'TextBzKey
        '
        Me.TextBzKey.Location = New System.Drawing.Point(299, 66)
        Me.TextBzKey.Name = "TextBzKey"
        Me.TextBzKey.Size = New System.Drawing.Size(100, 21)
        Me.TextBzKey.TabIndex = 6
        Me.TextBzKey.Text = "ZJ,ZH,WKZ"
        '
        'labBis
        '
        Me.labBis.AutoSize = True
        Me.labBis.Location = New System.Drawing.Point(211, 70)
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
        Me.TabPage2.Size = New System.Drawing.Size(411, 137)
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
        Me.GroupBox1.Size = New System.Drawing.Size(405, 131)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(399, 111)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.桩基标注提取:任意选择一个基础标注,同图层的标注将隐藏,提取直至标注图层全部隐藏,单击右键,点击取消或按""ESC""键退出提取操作" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.桩基边线提取:任意选择一个基础边线,同图层的边线将隐藏,提取直至边线图层全部隐藏,单击右键,点击取消或按""" &
    "ESC""键退出提取操作" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ZJForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(423, 341)
        Me.Controls.Add(Me.SplitZong)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZJForm"
        Me.ShowIcon = False
        Me.Text = "桩基转化"
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitZong.Panel1.ResumeLayout(False)
        Me.SplitZong.Panel1.PerformLayout()
        Me.SplitZong.Panel2.ResumeLayout(False)
        CType(Me.SplitZong, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitZong.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnPoint As System.Windows.Forms.Button
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents SplitZong As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tDJHeight As System.Windows.Forms.TextBox
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents tLevelOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBzKey As System.Windows.Forms.TextBox
    Friend WithEvents labBis As System.Windows.Forms.Label
    Friend WithEvents tNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rbArea As System.Windows.Forms.RadioButton
    Friend WithEvents rbPeri As System.Windows.Forms.RadioButton
    Friend WithEvents txtMaxPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMinPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxArea As System.Windows.Forms.TextBox
    Friend WithEvents txtMinArea As System.Windows.Forms.TextBox
    Friend WithEvents rbSetHeight As System.Windows.Forms.RadioButton
    Friend WithEvents rbSRCT As System.Windows.Forms.RadioButton
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents tbSRLeaght As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
