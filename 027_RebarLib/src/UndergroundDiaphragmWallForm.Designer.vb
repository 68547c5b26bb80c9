Partial Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject13 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject14 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject15 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject16 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label_Explain = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_BHC = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TextBox_GJMC = New System.Windows.Forms.TextBox()
        Me.TextBox_ZLXMC = New System.Windows.Forms.TextBox()
        Me.TextBox_GJLX = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_YTMBHC = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_BTMBHC = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBoxEdit_KZDJ = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.ComboBoxEdit_HJLB = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_TQDDJ = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.ComboBoxEdit_SBQBJL = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label_SBQBJL = New System.Windows.Forms.Label()
        Me.Label_XBQBJL = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_XBQBJL = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.GridControl_SPFBJ = New DevExpress.XtraGrid.GridControl()
        Me.GridView_SPFBJ = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.段数 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.布置范围_SPFBJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_SPFBJ_BZFW = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.配筋信息_SPFBJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_SPFBJ_PJXX = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.Label_SPJDS = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_SPJDS = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.ComboBoxEdit_CZJLX = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label_CZJLX = New System.Windows.Forms.Label()
        Me.GridControl_CZFBJ = New DevExpress.XtraGrid.GridControl()
        Me.GridView_CZFBJ = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.计算长度 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_CZFBJ_JSCD = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.起步距离 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_CZFBJ_QBJL = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.配筋信息_CZFBJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_CZFBJ_PJXX = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.布置位置_CZFBJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_CZFBJ_BZWZ = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.GridControl_LJ = New DevExpress.XtraGrid.GridControl()
        Me.GridView_LJ = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.段数_LJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.布置范围_LJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_LJ_BZFW = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.配筋信息_LJ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_LJ_PJXX = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.布置方式 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox_LJ_BZFS = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.Label1_LJDS = New System.Windows.Forms.Label()
        Me.ComboBoxEdit_LJDS = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.ButtonEdit1 = New DevExpress.XtraEditors.ButtonEdit()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ImagePanel = New System.Windows.Forms.Panel()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonEditRightConnector = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEditLeftConnector = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEditLeftCatheterRebar = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEditRightCatheterRebar = New DevExpress.XtraEditors.ButtonEdit()
        Me.ImagePanelLeftConnector = New System.Windows.Forms.Panel()
        Me.ImagePanelLeftCatheterRebar = New System.Windows.Forms.Panel()
        Me.ImagePanelRightCatheterRebar = New System.Windows.Forms.Panel()
        Me.ImagePanelRightConnector = New System.Windows.Forms.Panel()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Button_Reduction = New System.Windows.Forms.Button()
        Me.Button_Search = New System.Windows.Forms.Button()
        Me.TextBox_Search = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button_Help = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ComboBoxEdit_BHC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_YTMBHC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_BTMBHC.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_KZDJ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_HJLB.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_TQDDJ.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.ComboBoxEdit_SBQBJL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_XBQBJL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl_SPFBJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView_SPFBJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_SPFBJ_BZFW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_SPFBJ_PJXX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_SPJDS.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.ComboBoxEdit_CZJLX.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl_CZFBJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView_CZFBJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_CZFBJ_JSCD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_CZFBJ_QBJL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_CZFBJ_PJXX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_CZFBJ_BZWZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.GridControl_LJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView_LJ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_LJ_BZFW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_LJ_PJXX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox_LJ_BZFS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit_LJDS.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.ButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.ButtonEditRightConnector.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditLeftConnector.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditLeftCatheterRebar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditRightCatheterRebar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(3, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(664, 626)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(656, 600)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "基本信息"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.PictureBox1)
        Me.SplitContainer2.Size = New System.Drawing.Size(650, 594)
        Me.SplitContainer2.SplitterDistance = 307
        Me.SplitContainer2.TabIndex = 25
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label_Explain)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 477)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(297, 103)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "说明"
        '
        'Label_Explain
        '
        Me.Label_Explain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_Explain.Location = New System.Drawing.Point(3, 17)
        Me.Label_Explain.Name = "Label_Explain"
        Me.Label_Explain.Size = New System.Drawing.Size(291, 83)
        Me.Label_Explain.TabIndex = 0
        Me.Label_Explain.Text = "1.非标准公筋优先计算遵照《混凝土异形柱结构工程图集》规则计算"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(297, 465)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_BHC)
        Me.Panel1.Controls.Add(Me.TextBox_GJMC)
        Me.Panel1.Controls.Add(Me.TextBox_ZLXMC)
        Me.Panel1.Controls.Add(Me.TextBox_GJLX)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_YTMBHC)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_BTMBHC)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_KZDJ)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_HJLB)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.ComboBoxEdit_TQDDJ)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(291, 445)
        Me.Panel1.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 257)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "布筋百分比："
        '
        'ComboBoxEdit_BHC
        '
        Me.ComboBoxEdit_BHC.Location = New System.Drawing.Point(100, 252)
        Me.ComboBoxEdit_BHC.Name = "ComboBoxEdit_BHC"
        Me.ComboBoxEdit_BHC.Properties.AutoComplete = False
        Me.ComboBoxEdit_BHC.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_BHC.Properties.Items.AddRange(New Object() {"1%", "2%", "3%", "4%", "5%", "100%", "", "默认值", ""})
        Me.ComboBoxEdit_BHC.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_BHC.TabIndex = 25
        '
        'TextBox_GJMC
        '
        Me.TextBox_GJMC.Enabled = False
        Me.TextBox_GJMC.Location = New System.Drawing.Point(100, 12)
        Me.TextBox_GJMC.Name = "TextBox_GJMC"
        Me.TextBox_GJMC.Size = New System.Drawing.Size(180, 21)
        Me.TextBox_GJMC.TabIndex = 10
        '
        'TextBox_ZLXMC
        '
        Me.TextBox_ZLXMC.Enabled = False
        Me.TextBox_ZLXMC.Location = New System.Drawing.Point(100, 54)
        Me.TextBox_ZLXMC.Name = "TextBox_ZLXMC"
        Me.TextBox_ZLXMC.Size = New System.Drawing.Size(180, 21)
        Me.TextBox_ZLXMC.TabIndex = 11
        '
        'TextBox_GJLX
        '
        Me.TextBox_GJLX.Enabled = False
        Me.TextBox_GJLX.Location = New System.Drawing.Point(100, 94)
        Me.TextBox_GJLX.Name = "TextBox_GJLX"
        Me.TextBox_GJLX.Size = New System.Drawing.Size(180, 21)
        Me.TextBox_GJLX.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 219)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "拉筋拐点距："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 295)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "腰筋锚固长度："
        '
        'ComboBoxEdit_YTMBHC
        '
        Me.ComboBoxEdit_YTMBHC.Location = New System.Drawing.Point(100, 290)
        Me.ComboBoxEdit_YTMBHC.Name = "ComboBoxEdit_YTMBHC"
        Me.ComboBoxEdit_YTMBHC.Properties.AutoComplete = False
        Me.ComboBoxEdit_YTMBHC.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_YTMBHC.Properties.Items.AddRange(New Object() {"1%", "2%", "3%", "4%", "5%", "100%", "", "默认值", ""})
        Me.ComboBoxEdit_YTMBHC.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_YTMBHC.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 179)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 12)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "焊接类别："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 335)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "腹板锚固长度："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 139)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "抗震等级："
        '
        'ComboBoxEdit_BTMBHC
        '
        Me.ComboBoxEdit_BTMBHC.Location = New System.Drawing.Point(100, 330)
        Me.ComboBoxEdit_BTMBHC.Name = "ComboBoxEdit_BTMBHC"
        Me.ComboBoxEdit_BTMBHC.Properties.AutoComplete = False
        Me.ComboBoxEdit_BTMBHC.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_BTMBHC.Properties.Items.AddRange(New Object() {"1%", "2%", "3%", "4%", "5%", "100%", "", "默认值", ""})
        Me.ComboBoxEdit_BTMBHC.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_BTMBHC.TabIndex = 20
        '
        'ComboBoxEdit_KZDJ
        '
        Me.ComboBoxEdit_KZDJ.Location = New System.Drawing.Point(100, 134)
        Me.ComboBoxEdit_KZDJ.Name = "ComboBoxEdit_KZDJ"
        Me.ComboBoxEdit_KZDJ.Properties.AutoComplete = False
        Me.ComboBoxEdit_KZDJ.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_KZDJ.Properties.Items.AddRange(New Object() {"一级", "二级", "三级", "四级", "非抗震"})
        Me.ComboBoxEdit_KZDJ.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit_KZDJ.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_KZDJ.TabIndex = 21
        '
        'ComboBoxEdit_HJLB
        '
        Me.ComboBoxEdit_HJLB.Location = New System.Drawing.Point(100, 174)
        Me.ComboBoxEdit_HJLB.Name = "ComboBoxEdit_HJLB"
        Me.ComboBoxEdit_HJLB.Properties.AutoComplete = False
        Me.ComboBoxEdit_HJLB.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_HJLB.Properties.Items.AddRange(New Object() {"默认值", "单面焊", "双面焊", "帮条焊", "坡口焊"})
        Me.ComboBoxEdit_HJLB.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit_HJLB.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_HJLB.TabIndex = 22
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "钢筋类型："
        '
        'ComboBoxEdit_TQDDJ
        '
        Me.ComboBoxEdit_TQDDJ.Location = New System.Drawing.Point(100, 214)
        Me.ComboBoxEdit_TQDDJ.Name = "ComboBoxEdit_TQDDJ"
        Me.ComboBoxEdit_TQDDJ.Properties.AutoComplete = False
        Me.ComboBoxEdit_TQDDJ.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_TQDDJ.Properties.Items.AddRange(New Object() {"默认值", "5", "10", "15", "20", "25", "30", "35", "40", "45", "50", "55", "60", "65", "70"})
        Me.ComboBoxEdit_TQDDJ.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit_TQDDJ.Size = New System.Drawing.Size(180, 20)
        Me.ComboBoxEdit_TQDDJ.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "正筋自由度："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "构件名称："
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(339, 594)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(656, 600)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "受力筋"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.ComboBoxEdit_SBQBJL)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label_SBQBJL)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label_XBQBJL)
        Me.SplitContainer3.Panel1.Controls.Add(Me.ComboBoxEdit_XBQBJL)
        Me.SplitContainer3.Panel1.Controls.Add(Me.GridControl_SPFBJ)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Label_SPJDS)
        Me.SplitContainer3.Panel1.Controls.Add(Me.ComboBoxEdit_SPJDS)
        Me.SplitContainer3.Size = New System.Drawing.Size(650, 594)
        Me.SplitContainer3.SplitterDistance = 166
        Me.SplitContainer3.TabIndex = 0
        '
        'ComboBoxEdit_SBQBJL
        '
        Me.ComboBoxEdit_SBQBJL.Location = New System.Drawing.Point(484, 6)
        Me.ComboBoxEdit_SBQBJL.Name = "ComboBoxEdit_SBQBJL"
        Me.ComboBoxEdit_SBQBJL.Properties.AutoComplete = False
        Me.ComboBoxEdit_SBQBJL.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_SBQBJL.Properties.Items.AddRange(New Object() {"默认值", "45", "60"})
        Me.ComboBoxEdit_SBQBJL.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit_SBQBJL.TabIndex = 9
        '
        'Label_SBQBJL
        '
        Me.Label_SBQBJL.AutoSize = True
        Me.Label_SBQBJL.Location = New System.Drawing.Point(391, 11)
        Me.Label_SBQBJL.Name = "Label_SBQBJL"
        Me.Label_SBQBJL.Size = New System.Drawing.Size(89, 12)
        Me.Label_SBQBJL.TabIndex = 11
        Me.Label_SBQBJL.Text = "上部起步距离："
        '
        'Label_XBQBJL
        '
        Me.Label_XBQBJL.AutoSize = True
        Me.Label_XBQBJL.Location = New System.Drawing.Point(192, 11)
        Me.Label_XBQBJL.Name = "Label_XBQBJL"
        Me.Label_XBQBJL.Size = New System.Drawing.Size(89, 12)
        Me.Label_XBQBJL.TabIndex = 10
        Me.Label_XBQBJL.Text = "下部起步距离："
        '
        'ComboBoxEdit_XBQBJL
        '
        Me.ComboBoxEdit_XBQBJL.Location = New System.Drawing.Point(285, 6)
        Me.ComboBoxEdit_XBQBJL.Name = "ComboBoxEdit_XBQBJL"
        Me.ComboBoxEdit_XBQBJL.Properties.AutoComplete = False
        Me.ComboBoxEdit_XBQBJL.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_XBQBJL.Properties.Items.AddRange(New Object() {"默认值", "45", "60"})
        Me.ComboBoxEdit_XBQBJL.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit_XBQBJL.TabIndex = 8
        '
        'GridControl_SPFBJ
        '
        Me.GridControl_SPFBJ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl_SPFBJ.Location = New System.Drawing.Point(3, 32)
        Me.GridControl_SPFBJ.MainView = Me.GridView_SPFBJ
        Me.GridControl_SPFBJ.Name = "GridControl_SPFBJ"
        Me.GridControl_SPFBJ.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ComboBox_SPFBJ_BZFW, Me.ComboBox_SPFBJ_PJXX})
        Me.GridControl_SPFBJ.Size = New System.Drawing.Size(645, 131)
        Me.GridControl_SPFBJ.TabIndex = 6
        Me.GridControl_SPFBJ.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView_SPFBJ})
        '
        'GridView_SPFBJ
        '
        Me.GridView_SPFBJ.Appearance.FocusedRow.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GridView_SPFBJ.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.CornflowerBlue
        Me.GridView_SPFBJ.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView_SPFBJ.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.段数, Me.布置范围_SPFBJ, Me.配筋信息_SPFBJ})
        Me.GridView_SPFBJ.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridView_SPFBJ.GridControl = Me.GridControl_SPFBJ
        Me.GridView_SPFBJ.Name = "GridView_SPFBJ"
        Me.GridView_SPFBJ.OptionsCustomization.AllowFilter = False
        Me.GridView_SPFBJ.OptionsCustomization.AllowSort = False
        Me.GridView_SPFBJ.OptionsMenu.EnableColumnMenu = False
        Me.GridView_SPFBJ.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView_SPFBJ.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridView_SPFBJ.OptionsView.ShowGroupPanel = False
        Me.GridView_SPFBJ.OptionsView.ShowIndicator = False
        '
        '段数
        '
        Me.段数.Caption = "段数"
        Me.段数.FieldName = "段数"
        Me.段数.Name = "段数"
        Me.段数.OptionsColumn.AllowFocus = False
        Me.段数.OptionsColumn.ReadOnly = True
        Me.段数.Visible = True
        Me.段数.VisibleIndex = 0
        '
        '布置范围_SPFBJ
        '
        Me.布置范围_SPFBJ.Caption = "布置范围"
        Me.布置范围_SPFBJ.ColumnEdit = Me.ComboBox_SPFBJ_BZFW
        Me.布置范围_SPFBJ.FieldName = "布置范围"
        Me.布置范围_SPFBJ.Name = "布置范围_SPFBJ"
        Me.布置范围_SPFBJ.Visible = True
        Me.布置范围_SPFBJ.VisibleIndex = 1
        '
        'ComboBox_SPFBJ_BZFW
        '
        Me.ComboBox_SPFBJ_BZFW.AutoComplete = False
        Me.ComboBox_SPFBJ_BZFW.AutoHeight = False
        Me.ComboBox_SPFBJ_BZFW.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_SPFBJ_BZFW.Name = "ComboBox_SPFBJ_BZFW"
        '
        '配筋信息_SPFBJ
        '
        Me.配筋信息_SPFBJ.Caption = "配筋信息"
        Me.配筋信息_SPFBJ.ColumnEdit = Me.ComboBox_SPFBJ_PJXX
        Me.配筋信息_SPFBJ.FieldName = "配筋信息"
        Me.配筋信息_SPFBJ.Name = "配筋信息_SPFBJ"
        Me.配筋信息_SPFBJ.Visible = True
        Me.配筋信息_SPFBJ.VisibleIndex = 2
        '
        'ComboBox_SPFBJ_PJXX
        '
        Me.ComboBox_SPFBJ_PJXX.AutoComplete = False
        Me.ComboBox_SPFBJ_PJXX.AutoHeight = False
        Me.ComboBox_SPFBJ_PJXX.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_SPFBJ_PJXX.Items.AddRange(New Object() {"默认值", "根数加直径(当前指定为默认值,按图集)", "根数加直径(自定义指定)", "百分比加直径(指定百分比,按原位标注)", "应配筋根数加直径(指定百分比,按集中标)"})
        Me.ComboBox_SPFBJ_PJXX.Name = "ComboBox_SPFBJ_PJXX"
        '
        'Label_SPJDS
        '
        Me.Label_SPJDS.AutoSize = True
        Me.Label_SPJDS.Location = New System.Drawing.Point(3, 11)
        Me.Label_SPJDS.Name = "Label_SPJDS"
        Me.Label_SPJDS.Size = New System.Drawing.Size(77, 12)
        Me.Label_SPJDS.TabIndex = 1
        Me.Label_SPJDS.Text = "上排筋段数："
        '
        'ComboBoxEdit_SPJDS
        '
        Me.ComboBoxEdit_SPJDS.Location = New System.Drawing.Point(86, 6)
        Me.ComboBoxEdit_SPJDS.Name = "ComboBoxEdit_SPJDS"
        Me.ComboBoxEdit_SPJDS.Properties.AutoComplete = False
        Me.ComboBoxEdit_SPJDS.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_SPJDS.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit_SPJDS.TabIndex = 7
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SplitContainer4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(656, 600)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "所有侧面筋"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.ComboBoxEdit_CZJLX)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label_CZJLX)
        Me.SplitContainer4.Panel1.Controls.Add(Me.GridControl_CZFBJ)
        Me.SplitContainer4.Size = New System.Drawing.Size(650, 594)
        Me.SplitContainer4.SplitterDistance = 166
        Me.SplitContainer4.TabIndex = 0
        '
        'ComboBoxEdit_CZJLX
        '
        Me.ComboBoxEdit_CZJLX.Location = New System.Drawing.Point(86, 6)
        Me.ComboBoxEdit_CZJLX.Name = "ComboBoxEdit_CZJLX"
        Me.ComboBoxEdit_CZJLX.Properties.AutoComplete = False
        Me.ComboBoxEdit_CZJLX.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_CZJLX.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit_CZJLX.TabIndex = 11
        '
        'Label_CZJLX
        '
        Me.Label_CZJLX.AutoSize = True
        Me.Label_CZJLX.Location = New System.Drawing.Point(3, 11)
        Me.Label_CZJLX.Name = "Label_CZJLX"
        Me.Label_CZJLX.Size = New System.Drawing.Size(77, 12)
        Me.Label_CZJLX.TabIndex = 7
        Me.Label_CZJLX.Text = "侧筋分布筋："
        '
        'GridControl_CZFBJ
        '
        Me.GridControl_CZFBJ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl_CZFBJ.Location = New System.Drawing.Point(3, 32)
        Me.GridControl_CZFBJ.MainView = Me.GridView_CZFBJ
        Me.GridControl_CZFBJ.Name = "GridControl_CZFBJ"
        Me.GridControl_CZFBJ.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ComboBox_CZFBJ_JSCD, Me.ComboBox_CZFBJ_QBJL, Me.ComboBox_CZFBJ_PJXX, Me.ComboBox_CZFBJ_BZWZ})
        Me.GridControl_CZFBJ.Size = New System.Drawing.Size(645, 131)
        Me.GridControl_CZFBJ.TabIndex = 9
        Me.GridControl_CZFBJ.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView_CZFBJ})
        '
        'GridView_CZFBJ
        '
        Me.GridView_CZFBJ.Appearance.FocusedRow.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GridView_CZFBJ.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.CornflowerBlue
        Me.GridView_CZFBJ.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView_CZFBJ.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.类型, Me.计算长度, Me.起步距离, Me.配筋信息_CZFBJ, Me.布置位置_CZFBJ})
        Me.GridView_CZFBJ.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridView_CZFBJ.GridControl = Me.GridControl_CZFBJ
        Me.GridView_CZFBJ.Name = "GridView_CZFBJ"
        Me.GridView_CZFBJ.OptionsCustomization.AllowFilter = False
        Me.GridView_CZFBJ.OptionsCustomization.AllowSort = False
        Me.GridView_CZFBJ.OptionsMenu.EnableColumnMenu = False
        Me.GridView_CZFBJ.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView_CZFBJ.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridView_CZFBJ.OptionsView.ShowGroupPanel = False
        Me.GridView_CZFBJ.OptionsView.ShowIndicator = False
        '
        '类型
        '
        Me.类型.Caption = "类型"
        Me.类型.FieldName = "类型"
        Me.类型.Name = "类型"
        Me.类型.OptionsColumn.AllowFocus = False
        Me.类型.OptionsColumn.ReadOnly = True
        Me.类型.Visible = True
        Me.类型.VisibleIndex = 0
        '
        '计算长度
        '
        Me.计算长度.Caption = "计算长度"
        Me.计算长度.ColumnEdit = Me.ComboBox_CZFBJ_JSCD
        Me.计算长度.FieldName = "计算长度"
        Me.计算长度.Name = "计算长度"
        Me.计算长度.Visible = True
        Me.计算长度.VisibleIndex = 1
        '
        'ComboBox_CZFBJ_JSCD
        '
        Me.ComboBox_CZFBJ_JSCD.AutoComplete = False
        Me.ComboBox_CZFBJ_JSCD.AutoHeight = False
        Me.ComboBox_CZFBJ_JSCD.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_CZFBJ_JSCD.Items.AddRange(New Object() {"按图集", "设计"})
        Me.ComboBox_CZFBJ_JSCD.Name = "ComboBox_CZFBJ_JSCD"
        '
        '起步距离
        '
        Me.起步距离.Caption = "起步距离"
        Me.起步距离.ColumnEdit = Me.ComboBox_CZFBJ_QBJL
        Me.起步距离.FieldName = "起步距离"
        Me.起步距离.Name = "起步距离"
        Me.起步距离.Visible = True
        Me.起步距离.VisibleIndex = 2
        '
        'ComboBox_CZFBJ_QBJL
        '
        Me.ComboBox_CZFBJ_QBJL.AutoComplete = False
        Me.ComboBox_CZFBJ_QBJL.AutoHeight = False
        Me.ComboBox_CZFBJ_QBJL.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_CZFBJ_QBJL.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.ComboBox_CZFBJ_QBJL.Items.AddRange(New Object() {"默认值", "200", "S/2", "Hn/3", "默认值-1.5d"})
        Me.ComboBox_CZFBJ_QBJL.Name = "ComboBox_CZFBJ_QBJL"
        '
        '配筋信息_CZFBJ
        '
        Me.配筋信息_CZFBJ.Caption = "配筋信息"
        Me.配筋信息_CZFBJ.ColumnEdit = Me.ComboBox_CZFBJ_PJXX
        Me.配筋信息_CZFBJ.FieldName = "配筋信息"
        Me.配筋信息_CZFBJ.Name = "配筋信息_CZFBJ"
        Me.配筋信息_CZFBJ.Visible = True
        Me.配筋信息_CZFBJ.VisibleIndex = 3
        '
        'ComboBox_CZFBJ_PJXX
        '
        Me.ComboBox_CZFBJ_PJXX.AutoComplete = False
        Me.ComboBox_CZFBJ_PJXX.AutoHeight = False
        Me.ComboBox_CZFBJ_PJXX.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_CZFBJ_PJXX.Items.AddRange(New Object() {"默认值", "根数加直径(根数按图集,自定指定直径)", "根数加直径(自定义指定)"})
        Me.ComboBox_CZFBJ_PJXX.Name = "ComboBox_CZFBJ_PJXX"
        '
        '布置位置_CZFBJ
        '
        Me.布置位置_CZFBJ.Caption = "布置位置"
        Me.布置位置_CZFBJ.ColumnEdit = Me.ComboBox_CZFBJ_BZWZ
        Me.布置位置_CZFBJ.FieldName = "布置位置"
        Me.布置位置_CZFBJ.Name = "布置位置_CZFBJ"
        Me.布置位置_CZFBJ.Visible = True
        Me.布置位置_CZFBJ.VisibleIndex = 4
        '
        'ComboBox_CZFBJ_BZWZ
        '
        Me.ComboBox_CZFBJ_BZWZ.AutoHeight = False
        Me.ComboBox_CZFBJ_BZWZ.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_CZFBJ_BZWZ.Items.AddRange(New Object() {"根部-伸至梁底下弯", "梁处-拉筋拐点距梁边", "根部-拉筋拐点距梁边"})
        Me.ComboBox_CZFBJ_BZWZ.Name = "ComboBox_CZFBJ_BZWZ"
        Me.ComboBox_CZFBJ_BZWZ.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.SplitContainer5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(656, 600)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "拉筋"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.GridControl_LJ)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label1_LJDS)
        Me.SplitContainer5.Panel1.Controls.Add(Me.ComboBoxEdit_LJDS)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.PictureBox2)
        Me.SplitContainer5.Size = New System.Drawing.Size(650, 594)
        Me.SplitContainer5.SplitterDistance = 166
        Me.SplitContainer5.TabIndex = 20
        '
        'GridControl_LJ
        '
        Me.GridControl_LJ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl_LJ.Location = New System.Drawing.Point(3, 32)
        Me.GridControl_LJ.MainView = Me.GridView_LJ
        Me.GridControl_LJ.Name = "GridControl_LJ"
        Me.GridControl_LJ.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ComboBox_LJ_BZFW, Me.ComboBox_LJ_PJXX, Me.ComboBox_LJ_BZFS})
        Me.GridControl_LJ.Size = New System.Drawing.Size(645, 131)
        Me.GridControl_LJ.TabIndex = 7
        Me.GridControl_LJ.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView_LJ})
        '
        'GridView_LJ
        '
        Me.GridView_LJ.Appearance.FocusedRow.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GridView_LJ.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.CornflowerBlue
        Me.GridView_LJ.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView_LJ.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.段数_LJ, Me.布置范围_LJ, Me.配筋信息_LJ, Me.布置方式})
        Me.GridView_LJ.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridView_LJ.GridControl = Me.GridControl_LJ
        Me.GridView_LJ.Name = "GridView_LJ"
        Me.GridView_LJ.OptionsCustomization.AllowFilter = False
        Me.GridView_LJ.OptionsCustomization.AllowSort = False
        Me.GridView_LJ.OptionsMenu.EnableColumnMenu = False
        Me.GridView_LJ.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridView_LJ.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridView_LJ.OptionsView.ShowGroupPanel = False
        Me.GridView_LJ.OptionsView.ShowIndicator = False
        '
        '段数_LJ
        '
        Me.段数_LJ.Caption = "段数"
        Me.段数_LJ.FieldName = "段数"
        Me.段数_LJ.Name = "段数_LJ"
        Me.段数_LJ.OptionsColumn.AllowFocus = False
        Me.段数_LJ.OptionsColumn.ReadOnly = True
        Me.段数_LJ.Visible = True
        Me.段数_LJ.VisibleIndex = 0
        Me.段数_LJ.Width = 50
        '
        '布置范围_LJ
        '
        Me.布置范围_LJ.Caption = "布置范围"
        Me.布置范围_LJ.ColumnEdit = Me.ComboBox_LJ_BZFW
        Me.布置范围_LJ.FieldName = "布置范围"
        Me.布置范围_LJ.Name = "布置范围_LJ"
        Me.布置范围_LJ.Visible = True
        Me.布置范围_LJ.VisibleIndex = 1
        Me.布置范围_LJ.Width = 100
        '
        'ComboBox_LJ_BZFW
        '
        Me.ComboBox_LJ_BZFW.AutoComplete = False
        Me.ComboBox_LJ_BZFW.AutoHeight = False
        Me.ComboBox_LJ_BZFW.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_LJ_BZFW.Items.AddRange(New Object() {"按图集", "设计"})
        Me.ComboBox_LJ_BZFW.Name = "ComboBox_LJ_BZFW"
        '
        '配筋信息_LJ
        '
        Me.配筋信息_LJ.Caption = "配筋信息"
        Me.配筋信息_LJ.ColumnEdit = Me.ComboBox_LJ_PJXX
        Me.配筋信息_LJ.FieldName = "配筋信息"
        Me.配筋信息_LJ.Name = "配筋信息_LJ"
        Me.配筋信息_LJ.Visible = True
        Me.配筋信息_LJ.VisibleIndex = 2
        Me.配筋信息_LJ.Width = 99
        '
        'ComboBox_LJ_PJXX
        '
        Me.ComboBox_LJ_PJXX.AutoComplete = False
        Me.ComboBox_LJ_PJXX.AutoHeight = False
        Me.ComboBox_LJ_PJXX.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_LJ_PJXX.Items.AddRange(New Object() {"m@n@d"})
        Me.ComboBox_LJ_PJXX.Name = "ComboBox_LJ_PJXX"
        '
        '布置方式
        '
        Me.布置方式.Caption = "布置方式"
        Me.布置方式.ColumnEdit = Me.ComboBox_LJ_BZFS
        Me.布置方式.FieldName = "布置方式"
        Me.布置方式.Name = "布置方式"
        Me.布置方式.Visible = True
        Me.布置方式.VisibleIndex = 3
        Me.布置方式.Width = 99
        '
        'ComboBox_LJ_BZFS
        '
        Me.ComboBox_LJ_BZFS.AutoComplete = False
        Me.ComboBox_LJ_BZFS.AutoHeight = False
        Me.ComboBox_LJ_BZFS.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox_LJ_BZFS.Items.AddRange(New Object() {"整段布置", "不布置"})
        Me.ComboBox_LJ_BZFS.Name = "ComboBox_LJ_BZFS"
        Me.ComboBox_LJ_BZFS.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'Label1_LJDS
        '
        Me.Label1_LJDS.AutoSize = True
        Me.Label1_LJDS.Location = New System.Drawing.Point(8, 10)
        Me.Label1_LJDS.Name = "Label1_LJDS"
        Me.Label1_LJDS.Size = New System.Drawing.Size(65, 12)
        Me.Label1_LJDS.TabIndex = 8
        Me.Label1_LJDS.Text = "拉筋段数："
        '
        'ComboBoxEdit_LJDS
        '
        Me.ComboBoxEdit_LJDS.Location = New System.Drawing.Point(91, 5)
        Me.ComboBoxEdit_LJDS.Name = "ComboBoxEdit_LJDS"
        Me.ComboBoxEdit_LJDS.Properties.AutoComplete = False
        Me.ComboBoxEdit_LJDS.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit_LJDS.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit_LJDS.TabIndex = 9
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Black
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(650, 424)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 19
        Me.PictureBox2.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.SplitContainer6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(656, 600)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "高级设置"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer6.Name = "SplitContainer6"
        Me.SplitContainer6.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.ButtonEdit1)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Label10)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.ImagePanel)
        Me.SplitContainer6.Size = New System.Drawing.Size(650, 594)
        Me.SplitContainer6.SplitterDistance = 28
        Me.SplitContainer6.TabIndex = 21
        '
        'ButtonEdit1
        '
        Me.ButtonEdit1.Location = New System.Drawing.Point(91, 5)
        Me.ButtonEdit1.Name = "ButtonEdit1"
        Me.ButtonEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit1.Properties.ReadOnly = True
        Me.ButtonEdit1.Size = New System.Drawing.Size(163, 20)
        Me.ButtonEdit1.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 12)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "高级设置面板"
        '
        'ImagePanel
        '
        Me.ImagePanel.BackColor = System.Drawing.Color.Black
        Me.ImagePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImagePanel.Font = New System.Drawing.Font("宋体", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ImagePanel.Location = New System.Drawing.Point(0, 0)
        Me.ImagePanel.Name = "ImagePanel"
        Me.ImagePanel.Size = New System.Drawing.Size(650, 562)
        Me.ImagePanel.TabIndex = 13
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.Black
        Me.TabPage6.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPage6.Controls.Add(Me.ImagePanelLeftConnector)
        Me.TabPage6.Controls.Add(Me.ImagePanelLeftCatheterRebar)
        Me.TabPage6.Controls.Add(Me.ImagePanelRightCatheterRebar)
        Me.TabPage6.Controls.Add(Me.ImagePanelRightConnector)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(656, 600)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "端头形式"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.7439!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.2561!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.2561!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 22.7439!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonEditRightConnector, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonEditLeftConnector, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonEditLeftCatheterRebar, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonEditRightCatheterRebar, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 416)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(650, 40)
        Me.TableLayoutPanel1.TabIndex = 22
        '
        'ButtonEditRightConnector
        '
        Me.ButtonEditRightConnector.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonEditRightConnector.Location = New System.Drawing.Point(510, 9)
        Me.ButtonEditRightConnector.Name = "ButtonEditRightConnector"
        Me.ButtonEditRightConnector.Properties.Appearance.BackColor = System.Drawing.Color.Black
        Me.ButtonEditRightConnector.Properties.Appearance.BorderColor = System.Drawing.Color.Gray
        Me.ButtonEditRightConnector.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.ButtonEditRightConnector.Properties.Appearance.Options.UseBackColor = True
        Me.ButtonEditRightConnector.Properties.Appearance.Options.UseBorderColor = True
        Me.ButtonEditRightConnector.Properties.Appearance.Options.UseForeColor = True
        Me.ButtonEditRightConnector.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        SerializableAppearanceObject1.BackColor = System.Drawing.Color.Black
        SerializableAppearanceObject1.ForeColor = System.Drawing.Color.White
        SerializableAppearanceObject1.Options.UseBackColor = True
        SerializableAppearanceObject1.Options.UseForeColor = True
        Me.ButtonEditRightConnector.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.ButtonEditRightConnector.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ButtonEditRightConnector.Properties.ReadOnly = True
        Me.ButtonEditRightConnector.Size = New System.Drawing.Size(130, 22)
        Me.ButtonEditRightConnector.TabIndex = 23
        '
        'ButtonEditLeftConnector
        '
        Me.ButtonEditLeftConnector.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonEditLeftConnector.Location = New System.Drawing.Point(8, 9)
        Me.ButtonEditLeftConnector.Name = "ButtonEditLeftConnector"
        Me.ButtonEditLeftConnector.Properties.Appearance.BackColor = System.Drawing.Color.Black
        Me.ButtonEditLeftConnector.Properties.Appearance.BorderColor = System.Drawing.Color.Gray
        Me.ButtonEditLeftConnector.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.ButtonEditLeftConnector.Properties.Appearance.Options.UseBackColor = True
        Me.ButtonEditLeftConnector.Properties.Appearance.Options.UseBorderColor = True
        Me.ButtonEditLeftConnector.Properties.Appearance.Options.UseForeColor = True
        Me.ButtonEditLeftConnector.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        SerializableAppearanceObject5.BackColor = System.Drawing.Color.Black
        SerializableAppearanceObject5.ForeColor = System.Drawing.Color.White
        SerializableAppearanceObject5.Options.UseBackColor = True
        SerializableAppearanceObject5.Options.UseForeColor = True
        Me.ButtonEditLeftConnector.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, True, False, EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.ButtonEditLeftConnector.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ButtonEditLeftConnector.Properties.ReadOnly = True
        Me.ButtonEditLeftConnector.Size = New System.Drawing.Size(130, 22)
        Me.ButtonEditLeftConnector.TabIndex = 17
        '
        'ButtonEditLeftCatheterRebar
        '
        Me.ButtonEditLeftCatheterRebar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonEditLeftCatheterRebar.Location = New System.Drawing.Point(170, 9)
        Me.ButtonEditLeftCatheterRebar.Name = "ButtonEditLeftCatheterRebar"
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.BackColor = System.Drawing.Color.Black
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.BorderColor = System.Drawing.Color.Gray
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.Options.UseBackColor = True
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.Options.UseBorderColor = True
        Me.ButtonEditLeftCatheterRebar.Properties.Appearance.Options.UseForeColor = True
        Me.ButtonEditLeftCatheterRebar.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        SerializableAppearanceObject9.BackColor = System.Drawing.Color.Black
        SerializableAppearanceObject9.ForeColor = System.Drawing.Color.White
        SerializableAppearanceObject9.Options.UseBackColor = True
        SerializableAppearanceObject9.Options.UseForeColor = True
        Me.ButtonEditLeftCatheterRebar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, True, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.ButtonEditLeftCatheterRebar.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ButtonEditLeftCatheterRebar.Properties.ReadOnly = True
        Me.ButtonEditLeftCatheterRebar.Size = New System.Drawing.Size(130, 22)
        Me.ButtonEditLeftCatheterRebar.TabIndex = 18
        '
        'ButtonEditRightCatheterRebar
        '
        Me.ButtonEditRightCatheterRebar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonEditRightCatheterRebar.Location = New System.Drawing.Point(347, 9)
        Me.ButtonEditRightCatheterRebar.Name = "ButtonEditRightCatheterRebar"
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.BackColor = System.Drawing.Color.Black
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.BorderColor = System.Drawing.Color.Gray
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.Options.UseBackColor = True
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.Options.UseBorderColor = True
        Me.ButtonEditRightCatheterRebar.Properties.Appearance.Options.UseForeColor = True
        Me.ButtonEditRightCatheterRebar.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        SerializableAppearanceObject13.BackColor = System.Drawing.Color.Black
        SerializableAppearanceObject13.ForeColor = System.Drawing.Color.White
        SerializableAppearanceObject13.Options.UseBackColor = True
        SerializableAppearanceObject13.Options.UseForeColor = True
        Me.ButtonEditRightCatheterRebar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis, "", -1, True, True, False, EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject13, SerializableAppearanceObject14, SerializableAppearanceObject15, SerializableAppearanceObject16, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.ButtonEditRightCatheterRebar.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ButtonEditRightCatheterRebar.Properties.ReadOnly = True
        Me.ButtonEditRightCatheterRebar.Size = New System.Drawing.Size(130, 22)
        Me.ButtonEditRightCatheterRebar.TabIndex = 19
        '
        'ImagePanelLeftConnector
        '
        Me.ImagePanelLeftConnector.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ImagePanelLeftConnector.BackColor = System.Drawing.Color.Black
        Me.ImagePanelLeftConnector.Font = New System.Drawing.Font("宋体", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ImagePanelLeftConnector.Location = New System.Drawing.Point(3, 133)
        Me.ImagePanelLeftConnector.Name = "ImagePanelLeftConnector"
        Me.ImagePanelLeftConnector.Size = New System.Drawing.Size(202, 280)
        Me.ImagePanelLeftConnector.TabIndex = 21
        '
        'ImagePanelLeftCatheterRebar
        '
        Me.ImagePanelLeftCatheterRebar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ImagePanelLeftCatheterRebar.BackColor = System.Drawing.Color.Black
        Me.ImagePanelLeftCatheterRebar.Font = New System.Drawing.Font("宋体", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ImagePanelLeftCatheterRebar.Location = New System.Drawing.Point(204, 133)
        Me.ImagePanelLeftCatheterRebar.Name = "ImagePanelLeftCatheterRebar"
        Me.ImagePanelLeftCatheterRebar.Size = New System.Drawing.Size(222, 280)
        Me.ImagePanelLeftCatheterRebar.TabIndex = 20
        '
        'ImagePanelRightCatheterRebar
        '
        Me.ImagePanelRightCatheterRebar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ImagePanelRightCatheterRebar.Font = New System.Drawing.Font("宋体", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ImagePanelRightCatheterRebar.Location = New System.Drawing.Point(425, 133)
        Me.ImagePanelRightCatheterRebar.Name = "ImagePanelRightCatheterRebar"
        Me.ImagePanelRightCatheterRebar.Size = New System.Drawing.Size(222, 280)
        Me.ImagePanelRightCatheterRebar.TabIndex = 19
        '
        'ImagePanelRightConnector
        '
        Me.ImagePanelRightConnector.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ImagePanelRightConnector.Font = New System.Drawing.Font("宋体", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ImagePanelRightConnector.Location = New System.Drawing.Point(646, 133)
        Me.ImagePanelRightConnector.Name = "ImagePanelRightConnector"
        Me.ImagePanelRightConnector.Size = New System.Drawing.Size(202, 280)
        Me.ImagePanelRightConnector.TabIndex = 18
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(73, 15)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(104, 20)
        Me.ComboBoxEdit1.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "选择工程："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeView1)
        Me.GroupBox1.Controls.Add(Me.Button_Reduction)
        Me.GroupBox1.Controls.Add(Me.Button_Search)
        Me.GroupBox1.Controls.Add(Me.TextBox_Search)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 662)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "填写工程名字点击按钮开始识别"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Font = New System.Drawing.Font("宋体", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.ItemHeight = 20
        Me.TreeView1.Location = New System.Drawing.Point(6, 41)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowLines = False
        Me.TreeView1.ShowPlusMinus = False
        Me.TreeView1.ShowRootLines = False
        Me.TreeView1.Size = New System.Drawing.Size(172, 556)
        Me.TreeView1.TabIndex = 18
        '
        'Button_Reduction
        '
        Me.Button_Reduction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Reduction.Location = New System.Drawing.Point(127, 603)
        Me.Button_Reduction.Name = "Button_Reduction"
        Me.Button_Reduction.Size = New System.Drawing.Size(50, 23)
        Me.Button_Reduction.TabIndex = 15
        Me.Button_Reduction.Text = "还原"
        Me.Button_Reduction.UseVisualStyleBackColor = True
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.Location = New System.Drawing.Point(71, 603)
        Me.Button_Search.Name = "Button_Search"
        Me.Button_Search.Size = New System.Drawing.Size(50, 23)
        Me.Button_Search.TabIndex = 14
        Me.Button_Search.Text = "查询"
        Me.Button_Search.UseVisualStyleBackColor = True
        '
        'TextBox_Search
        '
        Me.TextBox_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Search.ForeColor = System.Drawing.SystemColors.GrayText
        Me.TextBox_Search.Location = New System.Drawing.Point(6, 605)
        Me.TextBox_Search.Name = "TextBox_Search"
        Me.TextBox_Search.Size = New System.Drawing.Size(59, 21)
        Me.TextBox_Search.TabIndex = 13
        Me.TextBox_Search.Text = "当前过滤"
        '
        'Button1
        '
        Me.Button1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(6, 632)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(174, 25)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "刷新"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button_Help)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(854, 662)
        Me.SplitContainer1.SplitterDistance = 180
        Me.SplitContainer1.TabIndex = 11
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(583, 632)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 25)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "配筋率表"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button_Help
        '
        Me.Button_Help.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Help.Location = New System.Drawing.Point(7, 632)
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.Size = New System.Drawing.Size(75, 25)
        Me.Button_Help.TabIndex = 14
        Me.Button_Help.Text = "帮助"
        Me.Button_Help.UseVisualStyleBackColor = True
        '
        'UndergroundDiaphragmWallForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(854, 662)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Name = "UndergroundDiaphragmWallForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "地下连续墙"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ComboBoxEdit_BHC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_YTMBHC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_BTMBHC.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_KZDJ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_HJLB.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_TQDDJ.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.ComboBoxEdit_SBQBJL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_XBQBJL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl_SPFBJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView_SPFBJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_SPFBJ_BZFW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_SPFBJ_PJXX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_SPJDS.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        CType(Me.ComboBoxEdit_CZJLX.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl_CZFBJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView_CZFBJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_CZFBJ_JSCD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_CZFBJ_QBJL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_CZFBJ_PJXX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_CZFBJ_BZWZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel1.PerformLayout()
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.GridControl_LJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView_LJ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_LJ_BZFW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_LJ_PJXX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox_LJ_BZFS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit_LJDS.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel1.PerformLayout()
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        CType(Me.ButtonEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.ButtonEditRightConnector.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditLeftConnector.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditLeftCatheterRebar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditRightCatheterRebar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
