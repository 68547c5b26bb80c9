<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectSettingsFrm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectSettingsFrm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tagContSet = New System.Windows.Forms.TabControl()
        Me.tabPagProjectSet = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.kwgd = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.gzmkd = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cmbDecimal = New System.Windows.Forms.ComboBox()
        Me.cmbFGThick = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbProvince = New System.Windows.Forms.ComboBox()
        Me.cmbQuotae = New System.Windows.Forms.ComboBox()
        Me.cmbBill = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.jzmj = New System.Windows.Forms.TextBox()
        Me.dtp1 = New System.Windows.Forms.DateTimePicker()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.bzrzh = New System.Windows.Forms.TextBox()
        Me.bzry = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.bzdw = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gcmc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gcdz = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.jsdw = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.sjdw = New System.Windows.Forms.TextBox()
        Me.gclb = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.sgdw = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tabPagLevelSet = New System.Windows.Forms.TabPage()
        Me.tabPagElectricalAppliances = New System.Windows.Forms.TabPage()
        Me.elecParamEdit = New RaldaZa.AzCommon3D.AzControl.ElecParameterEdit()
        Me.tabPagPlumbing = New System.Windows.Forms.TabPage()
        Me.plumbingParamEdit = New RaldaZa.AzCommon3D.AzControl.PlumbingParameterEdit()
        Me.tabPagVentilation = New System.Windows.Forms.TabPage()
        Me.hvacParamEdit = New RaldaZa.AzCommon3D.AzControl.HvacParameterEdit()
        Me.tabPagTypeSet = New System.Windows.Forms.TabPage()
        Me.btnUnExpand = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExpand = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.gcCpt = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cboTest = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnNext = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel1.SuspendLayout()
        Me.tagContSet.SuspendLayout()
        Me.tabPagProjectSet.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabPagElectricalAppliances.SuspendLayout()
        Me.tabPagPlumbing.SuspendLayout()
        Me.tabPagVentilation.SuspendLayout()
        Me.tabPagTypeSet.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "CommSet.ico")
        Me.ImageList1.Images.SetKeyName(1, "Level.ico")
        Me.ImageList1.Images.SetKeyName(2, "Electrical.ico")
        Me.ImageList1.Images.SetKeyName(3, "Plumbing.ico")
        Me.ImageList1.Images.SetKeyName(4, "Venti.ico")
        Me.ImageList1.Images.SetKeyName(5, "CptType.ico")
        Me.ImageList1.Images.SetKeyName(6, "LevelDefinition")
        Me.ImageList1.Images.SetKeyName(7, "Key-1-5-5-5-5-5.ico")
        Me.ImageList1.Images.SetKeyName(8, "1_0.png")
        Me.ImageList1.Images.SetKeyName(9, "2_v.png")
        Me.ImageList1.Images.SetKeyName(10, "3_v.png")
        Me.ImageList1.Images.SetKeyName(11, "0_v.png")
        Me.ImageList1.Images.SetKeyName(12, "4_v.png")
        Me.ImageList1.Images.SetKeyName(13, "5_v.png")
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.tagContSet)
        Me.Panel1.Location = New System.Drawing.Point(-2, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1025, 562)
        Me.Panel1.TabIndex = 0
        '
        'tagContSet
        '
        Me.tagContSet.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tagContSet.Controls.Add(Me.tabPagProjectSet)
        Me.tagContSet.Controls.Add(Me.tabPagLevelSet)
        Me.tagContSet.Controls.Add(Me.tabPagElectricalAppliances)
        Me.tagContSet.Controls.Add(Me.tabPagPlumbing)
        Me.tagContSet.Controls.Add(Me.tabPagVentilation)
        Me.tagContSet.Controls.Add(Me.tabPagTypeSet)
        Me.tagContSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tagContSet.ImageList = Me.ImageList1
        Me.tagContSet.ItemSize = New System.Drawing.Size(85, 80)
        Me.tagContSet.Location = New System.Drawing.Point(0, 0)
        Me.tagContSet.Multiline = True
        Me.tagContSet.Name = "tagContSet"
        Me.tagContSet.SelectedIndex = 0
        Me.tagContSet.Size = New System.Drawing.Size(1025, 562)
        Me.tagContSet.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tagContSet.TabIndex = 4
        '
        'tabPagProjectSet
        '
        Me.tabPagProjectSet.Controls.Add(Me.GroupBox2)
        Me.tabPagProjectSet.Controls.Add(Me.GroupBox1)
        Me.tabPagProjectSet.ImageKey = "Venti.ico"
        Me.tabPagProjectSet.Location = New System.Drawing.Point(84, 4)
        Me.tabPagProjectSet.Name = "tabPagProjectSet"
        Me.tabPagProjectSet.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPagProjectSet.Size = New System.Drawing.Size(937, 554)
        Me.tabPagProjectSet.TabIndex = 0
        Me.tabPagProjectSet.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.kwgd)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.gzmkd)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.cmbDecimal)
        Me.GroupBox2.Controls.Add(Me.cmbFGThick)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.cmbProvince)
        Me.GroupBox2.Controls.Add(Me.cmbQuotae)
        Me.GroupBox2.Controls.Add(Me.cmbBill)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(497, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 498)
        Me.GroupBox2.TabIndex = 50
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "计算设置"
        '
        'kwgd
        '
        Me.kwgd.Location = New System.Drawing.Point(120, 269)
        Me.kwgd.Name = "kwgd"
        Me.kwgd.Size = New System.Drawing.Size(240, 21)
        Me.kwgd.TabIndex = 99
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(24, 272)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(89, 12)
        Me.Label30.TabIndex = 98
        Me.Label30.Text = "控制屋高度(mm):"
        '
        'gzmkd
        '
        Me.gzmkd.Location = New System.Drawing.Point(120, 229)
        Me.gzmkd.Name = "gzmkd"
        Me.gzmkd.Size = New System.Drawing.Size(240, 21)
        Me.gzmkd.TabIndex = 97
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(12, 232)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 12)
        Me.Label29.TabIndex = 96
        Me.Label29.Text = "管沟模版宽度(mm):"
        '
        'cmbDecimal
        '
        Me.cmbDecimal.AutoCompleteCustomSource.AddRange(New String() {"1", "2", "0", "3", "4"})
        Me.cmbDecimal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDecimal.FormattingEnabled = True
        Me.cmbDecimal.Items.AddRange(New Object() {"1", "2", "0", "3", "4"})
        Me.cmbDecimal.Location = New System.Drawing.Point(119, 34)
        Me.cmbDecimal.Name = "cmbDecimal"
        Me.cmbDecimal.Size = New System.Drawing.Size(240, 20)
        Me.cmbDecimal.TabIndex = 95
        '
        'cmbFGThick
        '
        Me.cmbFGThick.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFGThick.FormattingEnabled = True
        Me.cmbFGThick.Location = New System.Drawing.Point(119, 189)
        Me.cmbFGThick.Name = "cmbFGThick"
        Me.cmbFGThick.Size = New System.Drawing.Size(240, 20)
        Me.cmbFGThick.TabIndex = 94
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(48, 34)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 92
        Me.Label13.Text = "小数位数:"
        '
        'cmbProvince
        '
        Me.cmbProvince.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProvince.FormattingEnabled = True
        Me.cmbProvince.Location = New System.Drawing.Point(119, 70)
        Me.cmbProvince.Name = "cmbProvince"
        Me.cmbProvince.Size = New System.Drawing.Size(240, 20)
        Me.cmbProvince.TabIndex = 91
        '
        'cmbQuotae
        '
        Me.cmbQuotae.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuotae.FormattingEnabled = True
        Me.cmbQuotae.Location = New System.Drawing.Point(119, 149)
        Me.cmbQuotae.Name = "cmbQuotae"
        Me.cmbQuotae.Size = New System.Drawing.Size(240, 20)
        Me.cmbQuotae.TabIndex = 90
        '
        'cmbBill
        '
        Me.cmbBill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBill.FormattingEnabled = True
        Me.cmbBill.Location = New System.Drawing.Point(119, 111)
        Me.cmbBill.Name = "cmbBill"
        Me.cmbBill.Size = New System.Drawing.Size(240, 20)
        Me.cmbBill.TabIndex = 89
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(48, 192)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 12)
        Me.Label16.TabIndex = 88
        Me.Label16.Text = "分管厚度:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(48, 154)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 12)
        Me.Label15.TabIndex = 87
        Me.Label15.Text = "定额库:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(48, 114)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 12)
        Me.Label14.TabIndex = 86
        Me.Label14.Text = "清单库:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(48, 73)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 82
        Me.Label7.Text = "省、市区:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.jzmj)
        Me.GroupBox1.Controls.Add(Me.dtp1)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.bzrzh)
        Me.GroupBox1.Controls.Add(Me.bzry)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.bzdw)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.gcmc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.gcdz)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.jsdw)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.sjdw)
        Me.GroupBox1.Controls.Add(Me.gclb)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.sgdw)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(48, 19)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 499)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "工程信息"
        '
        'jzmj
        '
        Me.jzmj.Location = New System.Drawing.Point(114, 415)
        Me.jzmj.Name = "jzmj"
        Me.jzmj.Size = New System.Drawing.Size(240, 21)
        Me.jzmj.TabIndex = 80
        '
        'dtp1
        '
        Me.dtp1.Location = New System.Drawing.Point(114, 305)
        Me.dtp1.Name = "dtp1"
        Me.dtp1.Size = New System.Drawing.Size(240, 21)
        Me.dtp1.TabIndex = 81
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(43, 418)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 77
        Me.Label12.Text = "建筑面积:"
        '
        'bzrzh
        '
        Me.bzrzh.Location = New System.Drawing.Point(114, 376)
        Me.bzrzh.Name = "bzrzh"
        Me.bzrzh.Size = New System.Drawing.Size(240, 21)
        Me.bzrzh.TabIndex = 79
        '
        'bzry
        '
        Me.bzry.Location = New System.Drawing.Point(114, 340)
        Me.bzry.Name = "bzry"
        Me.bzry.Size = New System.Drawing.Size(240, 21)
        Me.bzry.TabIndex = 78
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(31, 379)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 76
        Me.Label11.Text = "编制人证号:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(43, 343)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 12)
        Me.Label10.TabIndex = 75
        Me.Label10.Text = "编制人员:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(43, 311)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 73
        Me.Label9.Text = "编制日期:"
        '
        'bzdw
        '
        Me.bzdw.Location = New System.Drawing.Point(114, 269)
        Me.bzdw.Name = "bzdw"
        Me.bzdw.Size = New System.Drawing.Size(240, 21)
        Me.bzdw.TabIndex = 74
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(43, 272)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 72
        Me.Label8.Text = "编制单位:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "工程名称:"
        '
        'gcmc
        '
        Me.gcmc.Location = New System.Drawing.Point(114, 34)
        Me.gcmc.Name = "gcmc"
        Me.gcmc.Size = New System.Drawing.Size(240, 21)
        Me.gcmc.TabIndex = 57
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(43, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "工程地址:"
        '
        'gcdz
        '
        Me.gcdz.Location = New System.Drawing.Point(114, 73)
        Me.gcdz.Name = "gcdz"
        Me.gcdz.Size = New System.Drawing.Size(240, 21)
        Me.gcdz.TabIndex = 58
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(43, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "建设单位:"
        '
        'jsdw
        '
        Me.jsdw.Location = New System.Drawing.Point(114, 113)
        Me.jsdw.Name = "jsdw"
        Me.jsdw.Size = New System.Drawing.Size(240, 21)
        Me.jsdw.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(43, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "设计单位:"
        '
        'sjdw
        '
        Me.sjdw.Location = New System.Drawing.Point(114, 154)
        Me.sjdw.Name = "sjdw"
        Me.sjdw.Size = New System.Drawing.Size(240, 21)
        Me.sjdw.TabIndex = 60
        '
        'gclb
        '
        Me.gclb.Location = New System.Drawing.Point(114, 231)
        Me.gclb.Name = "gclb"
        Me.gclb.Size = New System.Drawing.Size(240, 21)
        Me.gclb.TabIndex = 62
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(43, 195)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "施工单位:"
        '
        'sgdw
        '
        Me.sgdw.Location = New System.Drawing.Point(114, 192)
        Me.sgdw.Name = "sgdw"
        Me.sgdw.Size = New System.Drawing.Size(240, 21)
        Me.sgdw.TabIndex = 61
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(43, 234)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "工程类别:"
        '
        'tabPagLevelSet
        '
        Me.tabPagLevelSet.ImageKey = "LevelDefinition"
        Me.tabPagLevelSet.Location = New System.Drawing.Point(84, 4)
        Me.tabPagLevelSet.Name = "tabPagLevelSet"
        Me.tabPagLevelSet.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPagLevelSet.Size = New System.Drawing.Size(937, 554)
        Me.tabPagLevelSet.TabIndex = 1
        Me.tabPagLevelSet.UseVisualStyleBackColor = True
        '
        'tabPagElectricalAppliances
        '
        Me.tabPagElectricalAppliances.Controls.Add(Me.elecParamEdit)
        Me.tabPagElectricalAppliances.ImageKey = "CommSet.ico"
        Me.tabPagElectricalAppliances.Location = New System.Drawing.Point(84, 4)
        Me.tabPagElectricalAppliances.Name = "tabPagElectricalAppliances"
        Me.tabPagElectricalAppliances.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPagElectricalAppliances.Size = New System.Drawing.Size(937, 554)
        Me.tabPagElectricalAppliances.TabIndex = 2
        Me.tabPagElectricalAppliances.UseVisualStyleBackColor = True
        '
        'elecParamEdit
        '
        Me.elecParamEdit.DataSource = Nothing
        Me.elecParamEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.elecParamEdit.KindProject = Nothing
        Me.elecParamEdit.Location = New System.Drawing.Point(3, 3)
        Me.elecParamEdit.Margin = New System.Windows.Forms.Padding(0)
        Me.elecParamEdit.Name = "elecParamEdit"
        Me.elecParamEdit.Size = New System.Drawing.Size(931, 548)
        Me.elecParamEdit.TabIndex = 0
        '
        'tabPagPlumbing
        '
        Me.tabPagPlumbing.Controls.Add(Me.plumbingParamEdit)
        Me.tabPagPlumbing.ImageKey = "1_0.png"
        Me.tabPagPlumbing.Location = New System.Drawing.Point(84, 4)
        Me.tabPagPlumbing.Name = "tabPagPlumbing"
        Me.tabPagPlumbing.Size = New System.Drawing.Size(937, 554)
        Me.tabPagPlumbing.TabIndex = 3
        Me.tabPagPlumbing.UseVisualStyleBackColor = True
        '
        'plumbingParamEdit
        '
        Me.plumbingParamEdit.DataSource = Nothing
        Me.plumbingParamEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plumbingParamEdit.KindProject = Nothing
        Me.plumbingParamEdit.Location = New System.Drawing.Point(0, 0)
        Me.plumbingParamEdit.Name = "plumbingParamEdit"
        Me.plumbingParamEdit.Size = New System.Drawing.Size(937, 554)
        Me.plumbingParamEdit.TabIndex = 0
        '
        'tabPagVentilation
        '
        Me.tabPagVentilation.Controls.Add(Me.hvacParamEdit)
        Me.tabPagVentilation.ImageKey = "4_v.png"
        Me.tabPagVentilation.Location = New System.Drawing.Point(84, 4)
        Me.tabPagVentilation.Name = "tabPagVentilation"
        Me.tabPagVentilation.Size = New System.Drawing.Size(937, 554)
        Me.tabPagVentilation.TabIndex = 4
        Me.tabPagVentilation.UseVisualStyleBackColor = True
        '
        'hvacParamEdit
        '
        Me.hvacParamEdit.DataSource = Nothing
        Me.hvacParamEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hvacParamEdit.KindProject = Nothing
        Me.hvacParamEdit.Location = New System.Drawing.Point(0, 0)
        Me.hvacParamEdit.Name = "hvacParamEdit"
        Me.hvacParamEdit.Size = New System.Drawing.Size(937, 554)
        Me.hvacParamEdit.TabIndex = 0
        '
        'tabPagTypeSet
        '
        Me.tabPagTypeSet.Controls.Add(Me.btnUnExpand)
        Me.tabPagTypeSet.Controls.Add(Me.btnExpand)
        Me.tabPagTypeSet.Controls.Add(Me.GroupBox4)
        Me.tabPagTypeSet.Controls.Add(Me.GroupBox3)
        Me.tabPagTypeSet.ImageKey = "Electrical.ico"
        Me.tabPagTypeSet.Location = New System.Drawing.Point(84, 4)
        Me.tabPagTypeSet.Name = "tabPagTypeSet"
        Me.tabPagTypeSet.Size = New System.Drawing.Size(937, 554)
        Me.tabPagTypeSet.TabIndex = 5
        Me.tabPagTypeSet.UseVisualStyleBackColor = True
        '
        'btnUnExpand
        '
        Me.btnUnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnExpand.Location = New System.Drawing.Point(90, 528)
        Me.btnUnExpand.Name = "btnUnExpand"
        Me.btnUnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnUnExpand.TabIndex = 16
        Me.btnUnExpand.Text = "折叠"
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.Location = New System.Drawing.Point(9, 528)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand.TabIndex = 15
        Me.btnExpand.Text = "展开"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Location = New System.Drawing.Point(766, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(168, 543)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "专业分类"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(8, 97)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(65, 12)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "净化空调"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 231)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(101, 12)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "低压短路功率高压"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(6, 212)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(161, 12)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "电力变压器、发电机容量低压"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 194)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(77, 12)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "低压配电设备"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 168)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(89, 12)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "电气及低压开关"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(8, 151)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(161, 12)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "电力电容器、低压成套配电控制屏"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(8, 133)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(161, 12)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "配电柜(箱)保护电器、母线槽"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 116)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(161, 12)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "普通照明、布置灯具、开关插座"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 72)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(149, 12)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "架空线路、电力电缆、控制线缆"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 55)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(161, 12)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "普通照明、密布灯管、开关插座"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 39)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(161, 12)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "普通照明、布置灯具、开关插座"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 21)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(77, 12)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "防雷及接地"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.gcCpt)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(757, 518)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "构件类型设置"
        '
        'gcCpt
        '
        Me.gcCpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCpt.Location = New System.Drawing.Point(3, 17)
        Me.gcCpt.MainView = Me.GridView1
        Me.gcCpt.Name = "gcCpt"
        Me.gcCpt.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cboTest})
        Me.gcCpt.Size = New System.Drawing.Size(751, 498)
        Me.gcCpt.TabIndex = 10
        Me.gcCpt.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn3, Me.GridColumn7, Me.GridColumn2, Me.GridColumn1, Me.GridColumn4})
        Me.GridView1.GridControl = Me.gcCpt
        Me.GridView1.GroupCount = 1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "专业"
        Me.GridColumn3.FieldName = "Speciality"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 4
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "WallBaseId"
        Me.GridColumn7.FieldName = "WallBaseId"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "专业类型"
        Me.GridColumn2.FieldName = "GroupName"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 150
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "分类名称"
        Me.GridColumn1.FieldName = "Name"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 816
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "关键字"
        Me.GridColumn4.FieldName = "KeyWord"
        Me.GridColumn4.Name = "GridColumn4"
        '
        'cboTest
        '
        Me.cboTest.AutoHeight = False
        Me.cboTest.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTest.Name = "cboTest"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(929, 574)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "取消"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(848, 574)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "完成"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(767, 574)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 6
        Me.btnNext.Text = "下一个"
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.Location = New System.Drawing.Point(686, 574)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(75, 23)
        Me.btnUp.TabIndex = 5
        Me.btnUp.Text = "上一个"
        '
        'ProjectSettingsFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(1024, 608)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnNext)
        Me.MinimumSize = New System.Drawing.Size(1040, 646)
        Me.Name = "ProjectSettingsFrm"
        Me.ShowIcon = False
        Me.Text = "设置"
        Me.Panel1.ResumeLayout(False)
        Me.tagContSet.ResumeLayout(False)
        Me.tabPagProjectSet.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabPagElectricalAppliances.ResumeLayout(False)
        Me.tabPagPlumbing.ResumeLayout(False)
        Me.tabPagVentilation.ResumeLayout(False)
        Me.tabPagTypeSet.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tagContSet As System.Windows.Forms.TabControl
    Friend WithEvents tabPagProjectSet As System.Windows.Forms.TabPage
    Friend WithEvents tabPagLevelSet As System.Windows.Forms.TabPage
    Friend WithEvents tabPagElectricalAppliances As System.Windows.Forms.TabPage
    Friend WithEvents tabPagPlumbing As System.Windows.Forms.TabPage
    Friend WithEvents tabPagVentilation As System.Windows.Forms.TabPage
    Friend WithEvents tabPagTypeSet As System.Windows.Forms.TabPage
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gcmc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gcdz As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents jsdw As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents sjdw As System.Windows.Forms.TextBox
    Friend WithEvents gclb As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents sgdw As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents jzmj As System.Windows.Forms.TextBox
    Friend WithEvents dtp1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents bzrzh As System.Windows.Forms.TextBox
    Friend WithEvents bzry As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents bzdw As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbQuotae As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBill As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFGThick As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbProvince As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gcCpt As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cboTest As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnUnExpand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExpand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbDecimal As System.Windows.Forms.ComboBox
    Friend WithEvents elecParamEdit As RaldaZa.AzCommon3D.AzControl.ElecParameterEdit
    Friend WithEvents plumbingParamEdit As RaldaZa.AzCommon3D.AzControl.PlumbingParameterEdit
    Friend WithEvents hvacParamEdit As RaldaZa.AzCommon3D.AzControl.HvacParameterEdit
    Friend WithEvents Label23 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents kwgd As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents gzmkd As TextBox
    Friend WithEvents Label29 As Label
End Class
