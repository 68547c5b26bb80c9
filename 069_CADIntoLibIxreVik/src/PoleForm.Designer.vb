<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PoleForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PoleForm))
        Me.BtnDelZfAll = New System.Windows.Forms.Button()
        Me.BtnDelZF = New System.Windows.Forms.Button()
        Me.ListZF = New System.Windows.Forms.ListBox()
        Me.BtnGetZF = New System.Windows.Forms.Button()
        Me.BtnDelZlAll = New System.Windows.Forms.Button()
        Me.BtnDelLine = New System.Windows.Forms.Button()
        Me.ListZL = New System.Windows.Forms.ListBox()
        Me.BtnGetZL = New System.Windows.Forms.Button()
        Me.BtnSelect = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextNameBefore = New System.Windows.Forms.TextBox()
        Me.BtnChange = New System.Windows.Forms.Button()
        Me.BtnIsNeedChangle = New System.Windows.Forms.CheckBox()
        Me.BtnPointChangle = New System.Windows.Forms.Button()
        Me.txtBSF = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbShow = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbLevelButton = New System.Windows.Forms.ComboBox()
        Me.cbLevelTop = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbPeri = New System.Windows.Forms.RadioButton()
        Me.txtMinArea = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMaxArea = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMinPeri = New System.Windows.Forms.TextBox()
        Me.rbArea = New System.Windows.Forms.RadioButton()
        Me.txtMaxPeri = New System.Windows.Forms.TextBox()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnTable = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.spt1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spt1.Panel1.SuspendLayout()
        Me.spt1.Panel2.SuspendLayout()
        Me.spt1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDelZfAll
        '
        Me.BtnDelZfAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZfAll.Location = New System.Drawing.Point(137, 81)
        Me.BtnDelZfAll.Name = "BtnDelZfAll"
        Me.BtnDelZfAll.Size = New System.Drawing.Size(71, 25)
        Me.BtnDelZfAll.TabIndex = 5
        Me.BtnDelZfAll.Text = "清空"
        Me.BtnDelZfAll.UseVisualStyleBackColor = True
        '
        'BtnDelZF
        '
        Me.BtnDelZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZF.Location = New System.Drawing.Point(137, 51)
        Me.BtnDelZF.Name = "BtnDelZF"
        Me.BtnDelZF.Size = New System.Drawing.Size(71, 25)
        Me.BtnDelZF.TabIndex = 3
        Me.BtnDelZF.Text = "删除"
        Me.BtnDelZF.UseVisualStyleBackColor = True
        '
        'ListZF
        '
        Me.ListZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZF.FormattingEnabled = True
        Me.ListZF.HorizontalScrollbar = True
        Me.ListZF.ItemHeight = 12
        Me.ListZF.Location = New System.Drawing.Point(7, 20)
        Me.ListZF.Name = "ListZF"
        Me.ListZF.Size = New System.Drawing.Size(126, 88)
        Me.ListZF.TabIndex = 1
        '
        'BtnGetZF
        '
        Me.BtnGetZF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnGetZF.Location = New System.Drawing.Point(137, 19)
        Me.BtnGetZF.Name = "BtnGetZF"
        Me.BtnGetZF.Size = New System.Drawing.Size(71, 25)
        Me.BtnGetZF.TabIndex = 2
        Me.BtnGetZF.Text = "提取"
        Me.BtnGetZF.UseVisualStyleBackColor = True
        '
        'BtnDelZlAll
        '
        Me.BtnDelZlAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelZlAll.Location = New System.Drawing.Point(136, 81)
        Me.BtnDelZlAll.Name = "BtnDelZlAll"
        Me.BtnDelZlAll.Size = New System.Drawing.Size(70, 25)
        Me.BtnDelZlAll.TabIndex = 6
        Me.BtnDelZlAll.Text = "清空"
        Me.BtnDelZlAll.UseVisualStyleBackColor = True
        '
        'BtnDelLine
        '
        Me.BtnDelLine.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnDelLine.Location = New System.Drawing.Point(136, 50)
        Me.BtnDelLine.Name = "BtnDelLine"
        Me.BtnDelLine.Size = New System.Drawing.Size(69, 25)
        Me.BtnDelLine.TabIndex = 4
        Me.BtnDelLine.Text = "删除"
        Me.BtnDelLine.UseVisualStyleBackColor = True
        '
        'ListZL
        '
        Me.ListZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ListZL.FormattingEnabled = True
        Me.ListZL.HorizontalScrollbar = True
        Me.ListZL.ItemHeight = 12
        Me.ListZL.Location = New System.Drawing.Point(12, 19)
        Me.ListZL.Name = "ListZL"
        Me.ListZL.Size = New System.Drawing.Size(120, 88)
        Me.ListZL.TabIndex = 1
        '
        'BtnGetZL
        '
        Me.BtnGetZL.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnGetZL.Location = New System.Drawing.Point(136, 19)
        Me.BtnGetZL.Name = "BtnGetZL"
        Me.BtnGetZL.Size = New System.Drawing.Size(69, 25)
        Me.BtnGetZL.TabIndex = 3
        Me.BtnGetZL.Text = "提取"
        Me.BtnGetZL.UseVisualStyleBackColor = True
        '
        'BtnSelect
        '
        Me.BtnSelect.Location = New System.Drawing.Point(282, 129)
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.Size = New System.Drawing.Size(75, 25)
        Me.BtnSelect.TabIndex = 3
        Me.BtnSelect.Text = "框选转化"
        Me.BtnSelect.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(231, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "名称前缀："
        '
        'TextNameBefore
        '
        Me.TextNameBefore.Location = New System.Drawing.Point(316, 102)
        Me.TextNameBefore.Name = "TextNameBefore"
        Me.TextNameBefore.Size = New System.Drawing.Size(109, 21)
        Me.TextNameBefore.TabIndex = 14
        '
        'BtnChange
        '
        Me.BtnChange.Location = New System.Drawing.Point(363, 129)
        Me.BtnChange.Name = "BtnChange"
        Me.BtnChange.Size = New System.Drawing.Size(75, 25)
        Me.BtnChange.TabIndex = 1
        Me.BtnChange.Text = "一键转化"
        Me.BtnChange.UseVisualStyleBackColor = True
        '
        'BtnIsNeedChangle
        '
        Me.BtnIsNeedChangle.AutoSize = True
        Me.BtnIsNeedChangle.Checked = True
        Me.BtnIsNeedChangle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BtnIsNeedChangle.Location = New System.Drawing.Point(6, 104)
        Me.BtnIsNeedChangle.Name = "BtnIsNeedChangle"
        Me.BtnIsNeedChangle.Size = New System.Drawing.Size(156, 16)
        Me.BtnIsNeedChangle.TabIndex = 12
        Me.BtnIsNeedChangle.Text = "无名称标注的柱命名为："
        Me.BtnIsNeedChangle.UseVisualStyleBackColor = True
        '
        'BtnPointChangle
        '
        Me.BtnPointChangle.Location = New System.Drawing.Point(201, 129)
        Me.BtnPointChangle.Name = "BtnPointChangle"
        Me.BtnPointChangle.Size = New System.Drawing.Size(75, 25)
        Me.BtnPointChangle.TabIndex = 5
        Me.BtnPointChangle.Text = "点选转化"
        Me.BtnPointChangle.UseVisualStyleBackColor = True
        '
        'txtBSF
        '
        Me.txtBSF.Location = New System.Drawing.Point(52, 40)
        Me.txtBSF.Name = "txtBSF"
        Me.txtBSF.Size = New System.Drawing.Size(373, 21)
        Me.txtBSF.TabIndex = 23
        Me.txtBSF.Text = "KZ,LZ,AZ,YAZ,YBZ,YDZ,YYZ,YJZ,GBZ,GDZ,GAZ,GJZ,GYZ,JZ,DZ,QZ,GZ"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "标识符："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(430, 129)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(3, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(424, 109)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "1.柱标注提取：任意选择一个柱标注，同图层的标注将隐藏，提取直至标注图层全部隐藏，单击右键，点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.柱边线提取：任意选择一个柱边线，同图层的边线将隐藏，提取直至边线图层全部隐藏，单击右键，点击取消或按""ESC""键退出提取操作。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbShow)
        Me.GroupBox3.Controls.Add(Me.BtnDelZfAll)
        Me.GroupBox3.Controls.Add(Me.ListZF)
        Me.GroupBox3.Controls.Add(Me.BtnGetZF)
        Me.GroupBox3.Controls.Add(Me.BtnDelZF)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(6, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(214, 117)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "提取柱的标注图层"
        '
        'cbShow
        '
        Me.cbShow.AutoSize = True
        Me.cbShow.Checked = True
        Me.cbShow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShow.Location = New System.Drawing.Point(127, 1)
        Me.cbShow.Name = "cbShow"
        Me.cbShow.Size = New System.Drawing.Size(120, 16)
        Me.cbShow.TabIndex = 40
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
        Me.GroupBox4.Location = New System.Drawing.Point(226, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(212, 117)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "提取柱的边线图层"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(444, 161)
        Me.TabControl1.TabIndex = 28
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(436, 135)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "规则"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbLevelButton)
        Me.GroupBox1.Controls.Add(Me.cbLevelTop)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.tbName)
        Me.GroupBox1.Controls.Add(Me.txtBSF)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.BtnIsNeedChangle)
        Me.GroupBox1.Controls.Add(Me.TextNameBefore)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(430, 129)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'cbLevelButton
        '
        Me.cbLevelButton.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLevelButton.FormattingEnabled = True
        Me.cbLevelButton.Location = New System.Drawing.Point(316, 12)
        Me.cbLevelButton.Name = "cbLevelButton"
        Me.cbLevelButton.Size = New System.Drawing.Size(109, 20)
        Me.cbLevelButton.TabIndex = 64
        '
        'cbLevelTop
        '
        Me.cbLevelTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLevelTop.FormattingEnabled = True
        Me.cbLevelTop.Location = New System.Drawing.Point(94, 12)
        Me.cbLevelTop.Name = "cbLevelTop"
        Me.cbLevelTop.Size = New System.Drawing.Size(107, 20)
        Me.cbLevelTop.TabIndex = 63
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(231, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 12)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "柱底标高指定："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "柱顶标高指定："
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbPeri)
        Me.Panel1.Controls.Add(Me.txtMinArea)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtMaxArea)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtMinPeri)
        Me.Panel1.Controls.Add(Me.rbArea)
        Me.Panel1.Controls.Add(Me.txtMaxPeri)
        Me.Panel1.Location = New System.Drawing.Point(0, 67)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(432, 31)
        Me.Panel1.TabIndex = 47
        '
        'rbPeri
        '
        Me.rbPeri.AutoSize = True
        Me.rbPeri.Location = New System.Drawing.Point(7, 7)
        Me.rbPeri.Name = "rbPeri"
        Me.rbPeri.Size = New System.Drawing.Size(83, 16)
        Me.rbPeri.TabIndex = 43
        Me.rbPeri.TabStop = True
        Me.rbPeri.Text = "周长(mm)："
        Me.rbPeri.UseVisualStyleBackColor = True
        '
        'txtMinArea
        '
        Me.txtMinArea.Location = New System.Drawing.Point(316, 5)
        Me.txtMinArea.Name = "txtMinArea"
        Me.txtMinArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMinArea.TabIndex = 41
        Me.txtMinArea.Text = "0.08"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(140, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 12)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "~"
        '
        'txtMaxArea
        '
        Me.txtMaxArea.Location = New System.Drawing.Point(386, 5)
        Me.txtMaxArea.Name = "txtMaxArea"
        Me.txtMaxArea.Size = New System.Drawing.Size(39, 21)
        Me.txtMaxArea.TabIndex = 40
        Me.txtMaxArea.Text = "20"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(364, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 12)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "~"
        '
        'txtMinPeri
        '
        Me.txtMinPeri.Location = New System.Drawing.Point(94, 5)
        Me.txtMinPeri.Name = "txtMinPeri"
        Me.txtMinPeri.Size = New System.Drawing.Size(39, 21)
        Me.txtMinPeri.TabIndex = 39
        Me.txtMinPeri.Text = "1200"
        '
        'rbArea
        '
        Me.rbArea.AutoSize = True
        Me.rbArea.Location = New System.Drawing.Point(231, 7)
        Me.rbArea.Name = "rbArea"
        Me.rbArea.Size = New System.Drawing.Size(83, 16)
        Me.rbArea.TabIndex = 42
        Me.rbArea.TabStop = True
        Me.rbArea.Text = "面积(m²)："
        Me.rbArea.UseVisualStyleBackColor = True
        '
        'txtMaxPeri
        '
        Me.txtMaxPeri.Location = New System.Drawing.Point(163, 5)
        Me.txtMaxPeri.Name = "txtMaxPeri"
        Me.txtMaxPeri.Size = New System.Drawing.Size(38, 21)
        Me.txtMaxPeri.TabIndex = 38
        Me.txtMaxPeri.Text = "12000"
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(154, 103)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(47, 21)
        Me.tbName.TabIndex = 46
        Me.tbName.Text = "KZ1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(436, 135)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "说明"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnTable)
        Me.GroupBox5.Controls.Add(Me.BtnChange)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.BtnPointChangle)
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.BtnSelect)
        Me.GroupBox5.Controls.Add(Me.GroupBox4)
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(444, 168)
        Me.GroupBox5.TabIndex = 30
        Me.GroupBox5.TabStop = False
        '
        'btnTable
        '
        Me.btnTable.Location = New System.Drawing.Point(120, 129)
        Me.btnTable.Name = "btnTable"
        Me.btnTable.Size = New System.Drawing.Size(75, 25)
        Me.btnTable.TabIndex = 34
        Me.btnTable.Text = "识别柱表"
        Me.btnTable.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("宋体", 6.0!)
        Me.Label1.Location = New System.Drawing.Point(68, 138)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 8)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "▼"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Button1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Button1.Location = New System.Drawing.Point(13, 129)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "规则设置"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'spt1
        '
        Me.spt1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.spt1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spt1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spt1.IsSplitterFixed = True
        Me.spt1.Location = New System.Drawing.Point(0, 0)
        Me.spt1.Name = "spt1"
        Me.spt1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spt1.Panel1
        '
        Me.spt1.Panel1.Controls.Add(Me.GroupBox5)
        '
        'spt1.Panel2
        '
        Me.spt1.Panel2.Controls.Add(Me.TabControl1)
        Me.spt1.Size = New System.Drawing.Size(448, 341)
        Me.spt1.SplitterDistance = 172
        Me.spt1.TabIndex = 31
        '
        'PoleForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(448, 341)
        Me.Controls.Add(Me.spt1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PoleForm"
        Me.ShowIcon = False
        Me.Text = "柱转化"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.spt1.Panel1.ResumeLayout(False)
        Me.spt1.Panel2.ResumeLayout(False)
        CType(Me.spt1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spt1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnDelZF As System.Windows.Forms.Button
    Friend WithEvents ListZF As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZF As System.Windows.Forms.Button
    Friend WithEvents BtnDelLine As System.Windows.Forms.Button
    Friend WithEvents ListZL As System.Windows.Forms.ListBox
    Friend WithEvents BtnGetZL As System.Windows.Forms.Button
    Friend WithEvents BtnSelect As System.Windows.Forms.Button
    Friend WithEvents BtnChange As System.Windows.Forms.Button
    Friend WithEvents BtnIsNeedChangle As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextNameBefore As System.Windows.Forms.TextBox
    Friend WithEvents BtnDelZfAll As System.Windows.Forms.Button
    Friend WithEvents BtnDelZlAll As System.Windows.Forms.Button
    Friend WithEvents BtnPointChangle As System.Windows.Forms.Button
    Friend WithEvents txtBSF As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents spt1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbShow As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbArea As System.Windows.Forms.RadioButton
    Friend WithEvents rbPeri As System.Windows.Forms.RadioButton
    Friend WithEvents txtMaxPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMinPeri As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxArea As System.Windows.Forms.TextBox
    Friend WithEvents txtMinArea As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents cbLevelButton As System.Windows.Forms.ComboBox
    Friend WithEvents cbLevelTop As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnTable As System.Windows.Forms.Button
End Class
