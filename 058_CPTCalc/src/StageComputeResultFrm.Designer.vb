Imports BaseControlLib
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Partial Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tlQddeHz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn34 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn35 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn36 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn114 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn37 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn38 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn99 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn100 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.rbtnBmcph = New System.Windows.Forms.RadioButton()
        Me.rbtnBmcpq = New System.Windows.Forms.RadioButton()
        Me.chkGirderCombine = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnExportExcel = New System.Windows.Forms.Button()
        Me.btnCollapseAll = New System.Windows.Forms.Button()
        Me.btnNodeExpend = New System.Windows.Forms.Button()
        Me.btnError = New System.Windows.Forms.Button()
        Me.btnExpendAll = New System.Windows.Forms.Button()
        Me.btnNodeCollapse = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbBoxResultRound = New System.Windows.Forms.ComboBox()
        Me.lblResultRound = New System.Windows.Forms.Label()
        Me.chkComBoxStage = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.btnResultFilter = New System.Windows.Forms.Button()
        Me.rbtnDERule = New System.Windows.Forms.RadioButton()
        Me.rbtnQDRule = New System.Windows.Forms.RadioButton()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.tvStageTypeName = New System.Windows.Forms.TreeView()
        Me.SplitContainer_RationHZ = New System.Windows.Forms.SplitContainer()
        Me.TabQDItem = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.tvSwl = New System.Windows.Forms.TreeView()
        Me.tlSwlMx = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn5 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn16 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn13 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn14 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.tlSwlHz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn118 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn119 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn120 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn121 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn122 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn123 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn124 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn125 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.tvQDDE = New System.Windows.Forms.TreeView()
        Me.tlQddeMx = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn7 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn9 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn10 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn11 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn15 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn6 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn12 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Panel_SwlRationHZ = New System.Windows.Forms.Panel()
        Me.btnSwlRationFilter = New System.Windows.Forms.Button()
        Me.rbtnSwlRaionBCP = New System.Windows.Forms.RadioButton()
        Me.rbtnSwlRaionSPT = New System.Windows.Forms.RadioButton()
        Me.rbtnSwlRaionMaterial = New System.Windows.Forms.RadioButton()
        Me.rbtnSwlRaionAll = New System.Windows.Forms.RadioButton()
        Me.tlSwlRationHZ = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn8 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn17 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn18 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn20 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnQDDERationFilter = New System.Windows.Forms.Button()
        Me.rbtnQDDERaionBCP = New System.Windows.Forms.RadioButton()
        Me.rbtnQDDERaionSPT = New System.Windows.Forms.RadioButton()
        Me.rbtnQDDERaionMaterial = New System.Windows.Forms.RadioButton()
        Me.rbtnQDDERaionAll = New System.Windows.Forms.RadioButton()
        Me.tlQDDERationHZ = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn19 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn21 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn22 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn23 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn24 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.dgvDEMatName = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip_dgvDEName = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbCatalog = New System.Windows.Forms.TabControl()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsStatusReplace = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlRation = New DevExpress.XtraTreeList.TreeList()
        Me.tlColId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColMatId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColMatBh = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColNo = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColMatName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlMatGG = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlMatDw = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlMatSH = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlMatCount = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColSum = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColFormula = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlColParentId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.SplitContainer_Navigation = New System.Windows.Forms.SplitContainer()
        Me.tvCatalog = New System.Windows.Forms.TreeView()
        Me.dgvRation = New System.Windows.Forms.DataGridView()
        Me.colRatinId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRationCatalogId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRationName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRationUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMatNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.tlQddeHz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.chkComBoxStage.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.SplitContainer_RationHZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_RationHZ.Panel1.SuspendLayout()
        Me.SplitContainer_RationHZ.Panel2.SuspendLayout()
        Me.SplitContainer_RationHZ.SuspendLayout()
        Me.TabQDItem.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.tlSwlMx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.tlSwlHz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.tlQddeMx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.Panel_SwlRationHZ.SuspendLayout()
        CType(Me.tlSwlRationHZ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.tlQDDERationHZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.dgvDEMatName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip_dgvDEName.SuspendLayout()
        Me.tbCatalog.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.tlRation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        CType(Me.SplitContainer_Navigation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_Navigation.Panel1.SuspendLayout()
        Me.SplitContainer_Navigation.Panel2.SuspendLayout()
        Me.SplitContainer_Navigation.SuspendLayout()
        CType(Me.dgvRation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlQddeHz
        '
        Me.tlQddeHz.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlQddeHz.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlQddeHz.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlQddeHz.Appearance.VertLine.Options.UseBackColor = True
        Me.tlQddeHz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn34, Me.TreeListColumn35, Me.TreeListColumn36, Me.TreeListColumn114, Me.TreeListColumn37, Me.TreeListColumn38, Me.TreeListColumn99, Me.TreeListColumn100})
        Me.tlQddeHz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlQddeHz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlQddeHz.Location = New System.Drawing.Point(0, 0)
        Me.tlQddeHz.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73738)
        Me.tlQddeHz.OptionsView.ShowIndicator = False
        Me.tlQddeHz.Size = New System.Drawing.Size(1033, 310)
        Me.tlQddeHz.TabIndex = 6
        '
        'TreeListColumn34
        '
        Me.TreeListColumn34.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn34.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn34.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn34.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn34.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68138)
        Me.TreeListColumn34.OptionsColumn.AllowEdit = False
        Me.TreeListColumn34.OptionsColumn.AllowSort = False
        Me.TreeListColumn34.OptionsColumn.FixedWidth = True
        Me.TreeListColumn34.OptionsColumn.ReadOnly = True
        Me.TreeListColumn34.Visible = True
        Me.TreeListColumn34.VisibleIndex = 0
        Me.TreeListColumn34.Width = 60
        '
        'TreeListColumn35
        '
        Me.TreeListColumn35.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn35.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn35.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68174)
        Me.TreeListColumn35.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68174)
        Me.TreeListColumn35.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68186)
        Me.TreeListColumn35.OptionsColumn.AllowEdit = False
        Me.TreeListColumn35.OptionsColumn.AllowSort = False
        Me.TreeListColumn35.OptionsColumn.FixedWidth = True
        Me.TreeListColumn35.OptionsColumn.ReadOnly = True
        Me.TreeListColumn35.Visible = True
        Me.TreeListColumn35.VisibleIndex = 1
        Me.TreeListColumn35.Width = 150
        '
        'TreeListColumn36
        '
        Me.TreeListColumn36.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn36.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn36.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn36.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn36.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68222)
        Me.TreeListColumn36.OptionsColumn.AllowEdit = False
        Me.TreeListColumn36.OptionsColumn.AllowSort = False
        Me.TreeListColumn36.OptionsColumn.FixedWidth = True
        Me.TreeListColumn36.OptionsColumn.ReadOnly = True
        Me.TreeListColumn36.Visible = True
        Me.TreeListColumn36.VisibleIndex = 2
        Me.TreeListColumn36.Width = 150
        '
        'TreeListColumn114
        '
        Me.TreeListColumn114.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn114.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn114.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58358)
        Me.TreeListColumn114.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58358)
        Me.TreeListColumn114.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68258)
        Me.TreeListColumn114.OptionsColumn.AllowEdit = False
        Me.TreeListColumn114.OptionsColumn.AllowSort = False
        Me.TreeListColumn114.OptionsColumn.FixedWidth = True
        Me.TreeListColumn114.OptionsColumn.ReadOnly = True
        Me.TreeListColumn114.Visible = True
        Me.TreeListColumn114.VisibleIndex = 3
        Me.TreeListColumn114.Width = 150
        '
        'TreeListColumn37
        '
        Me.TreeListColumn37.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn37.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn37.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn37.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn37.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68296)
        Me.TreeListColumn37.OptionsColumn.AllowEdit = False
        Me.TreeListColumn37.OptionsColumn.AllowSort = False
        Me.TreeListColumn37.OptionsColumn.FixedWidth = True
        Me.TreeListColumn37.OptionsColumn.ReadOnly = True
        Me.TreeListColumn37.Visible = True
        Me.TreeListColumn37.VisibleIndex = 4
        '
        'TreeListColumn38
        '
        Me.TreeListColumn38.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn38.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn38.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn38.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn38.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68332)
        Me.TreeListColumn38.OptionsColumn.AllowEdit = False
        Me.TreeListColumn38.OptionsColumn.AllowSort = False
        Me.TreeListColumn38.OptionsColumn.ReadOnly = True
        Me.TreeListColumn38.Visible = True
        Me.TreeListColumn38.VisibleIndex = 5
        '
        'TreeListColumn99
        '
        Me.TreeListColumn99.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn99.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn99.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68368)
        Me.TreeListColumn99.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68368)
        Me.TreeListColumn99.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68368)
        '
        'TreeListColumn100
        '
        Me.TreeListColumn100.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn100.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn100.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68404)
        Me.TreeListColumn100.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68404)
        Me.TreeListColumn100.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68404)
        '
        'rbtnBmcph
        '
        Me.rbtnBmcph.AutoCheck = False
        Me.rbtnBmcph.AutoSize = True
        Me.rbtnBmcph.Location = New System.Drawing.Point(997, 7)
        Me.rbtnBmcph.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67294)
        Me.rbtnBmcph.Size = New System.Drawing.Size(83, 16)
        Me.rbtnBmcph.TabIndex = 7
        Me.rbtnBmcph.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67316)
        Me.rbtnBmcph.UseVisualStyleBackColor = True
        Me.rbtnBmcph.Visible = False
        '
        'rbtnBmcpq
        '
        Me.rbtnBmcpq.AutoCheck = False
        Me.rbtnBmcpq.AutoSize = True
        Me.rbtnBmcpq.Checked = True
        Me.rbtnBmcpq.Location = New System.Drawing.Point(997, 16)
        Me.rbtnBmcpq.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67330)
        Me.rbtnBmcpq.Size = New System.Drawing.Size(83, 16)
        Me.rbtnBmcpq.TabIndex = 6
        Me.rbtnBmcpq.TabStop = True
        Me.rbtnBmcpq.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67352)
        Me.rbtnBmcpq.UseVisualStyleBackColor = True
        Me.rbtnBmcpq.Visible = False
        '
        'chkGirderCombine
        '
        Me.chkGirderCombine.AutoSize = True
        Me.chkGirderCombine.Location = New System.Drawing.Point(996, 3)
        Me.chkGirderCombine.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67366)
        Me.chkGirderCombine.Size = New System.Drawing.Size(84, 16)
        Me.chkGirderCombine.TabIndex = 5
        Me.chkGirderCombine.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67402)
        Me.chkGirderCombine.UseVisualStyleBackColor = True
        Me.chkGirderCombine.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(1099, 9)
        Me.Label2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39260)
        Me.Label2.Size = New System.Drawing.Size(149, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67416)
        '
        'btnExportExcel
        '
        Me.btnExportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportExcel.Location = New System.Drawing.Point(1330, 3)
        Me.btnExportExcel.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46520)
        Me.btnExportExcel.Size = New System.Drawing.Size(70, 25)
        Me.btnExportExcel.TabIndex = 3
        Me.btnExportExcel.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73758)
        Me.btnExportExcel.UseVisualStyleBackColor = True
        '
        'btnCollapseAll
        '
        Me.btnCollapseAll.Location = New System.Drawing.Point(443, 3)
        Me.btnCollapseAll.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67486)
        Me.btnCollapseAll.Size = New System.Drawing.Size(70, 25)
        Me.btnCollapseAll.TabIndex = 1
        Me.btnCollapseAll.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67518)
        Me.btnCollapseAll.UseVisualStyleBackColor = True
        '
        'btnNodeExpend
        '
        Me.btnNodeExpend.Location = New System.Drawing.Point(519, 3)
        Me.btnNodeExpend.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67530)
        Me.btnNodeExpend.Size = New System.Drawing.Size(70, 25)
        Me.btnNodeExpend.TabIndex = 2
        Me.btnNodeExpend.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67560)
        Me.btnNodeExpend.UseVisualStyleBackColor = True
        '
        'btnError
        '
        Me.btnError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnError.Location = New System.Drawing.Point(1254, 4)
        Me.btnError.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67572)
        Me.btnError.Size = New System.Drawing.Size(70, 25)
        Me.btnError.TabIndex = 4
        Me.btnError.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(37462)
        Me.btnError.UseVisualStyleBackColor = True
        '
        'btnExpendAll
        '
        Me.btnExpendAll.Location = New System.Drawing.Point(367, 3)
        Me.btnExpendAll.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67592)
        Me.btnExpendAll.Size = New System.Drawing.Size(70, 25)
        Me.btnExpendAll.TabIndex = 0
        Me.btnExpendAll.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67620)
        Me.btnExpendAll.UseVisualStyleBackColor = True
        '
        'btnNodeCollapse
        '
        Me.btnNodeCollapse.Location = New System.Drawing.Point(595, 3)
        Me.btnNodeCollapse.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67632)
        Me.btnNodeCollapse.Size = New System.Drawing.Size(70, 25)
        Me.btnNodeCollapse.TabIndex = 3
        Me.btnNodeCollapse.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67666)
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 1)
        Me.SplitContainer1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(1178)
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1MinSize = 1
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer1.Panel2MinSize = 1
        Me.SplitContainer1.Size = New System.Drawing.Size(1405, 752)
        Me.SplitContainer1.SplitterDistance = 34
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbBoxResultRound)
        Me.Panel1.Controls.Add(Me.lblResultRound)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.chkComBoxStage)
        Me.Panel1.Controls.Add(Me.btnResultFilter)
        Me.Panel1.Controls.Add(Me.rbtnDERule)
        Me.Panel1.Controls.Add(Me.rbtnQDRule)
        Me.Panel1.Controls.Add(Me.chkFilter)
        Me.Panel1.Controls.Add(Me.rbtnBmcph)
        Me.Panel1.Controls.Add(Me.rbtnBmcpq)
        Me.Panel1.Controls.Add(Me.chkGirderCombine)
        Me.Panel1.Controls.Add(Me.btnExportExcel)
        Me.Panel1.Controls.Add(Me.btnCollapseAll)
        Me.Panel1.Controls.Add(Me.btnNodeExpend)
        Me.Panel1.Controls.Add(Me.btnError)
        Me.Panel1.Controls.Add(Me.btnExpendAll)
        Me.Panel1.Controls.Add(Me.btnNodeCollapse)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(57072)
        Me.Panel1.Size = New System.Drawing.Size(1403, 32)
        Me.Panel1.TabIndex = 2
        '
        'cbBoxResultRound
        '
        Me.cbBoxResultRound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBoxResultRound.FormattingEnabled = True
        Me.cbBoxResultRound.Items.AddRange(New Object() {Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73770), Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73784), Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73798), Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73812), Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73826), Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73840)})
        Me.cbBoxResultRound.Location = New System.Drawing.Point(912, 4)
        Me.cbBoxResultRound.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73854)
        Me.cbBoxResultRound.Size = New System.Drawing.Size(79, 20)
        Me.cbBoxResultRound.TabIndex = 14
        '
        'lblResultRound
        '
        Me.lblResultRound.AutoSize = True
        Me.lblResultRound.Location = New System.Drawing.Point(828, 9)
        Me.lblResultRound.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73890)
        Me.lblResultRound.Size = New System.Drawing.Size(89, 12)
        Me.lblResultRound.TabIndex = 13
        Me.lblResultRound.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73922)
        '
        'chkComBoxStage
        '
        Me.chkComBoxStage.Location = New System.Drawing.Point(7, 5)
        Me.chkComBoxStage.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73940)
        Me.chkComBoxStage.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.chkComBoxStage.Size = New System.Drawing.Size(194, 20)
        Me.chkComBoxStage.TabIndex = 12
        '
        'btnResultFilter
        '
        Me.btnResultFilter.Location = New System.Drawing.Point(671, 3)
        Me.btnResultFilter.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(73972)
        Me.btnResultFilter.Size = New System.Drawing.Size(70, 25)
        Me.btnResultFilter.TabIndex = 8
        Me.btnResultFilter.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74006)
        Me.btnResultFilter.UseVisualStyleBackColor = True
        '
        'rbtnDERule
        '
        Me.rbtnDERule.AutoCheck = False
        Me.rbtnDERule.AutoSize = True
        Me.rbtnDERule.Location = New System.Drawing.Point(293, 7)
        Me.rbtnDERule.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67222)
        Me.rbtnDERule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDERule.TabIndex = 11
        Me.rbtnDERule.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67246)
        Me.rbtnDERule.UseVisualStyleBackColor = True
        '
        'rbtnQDRule
        '
        Me.rbtnQDRule.AutoCheck = False
        Me.rbtnQDRule.AutoSize = True
        Me.rbtnQDRule.Checked = True
        Me.rbtnQDRule.Location = New System.Drawing.Point(221, 7)
        Me.rbtnQDRule.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67258)
        Me.rbtnQDRule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDRule.TabIndex = 10
        Me.rbtnQDRule.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67282)
        Me.rbtnQDRule.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Location = New System.Drawing.Point(747, 8)
        Me.chkFilter.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74018)
        Me.chkFilter.Size = New System.Drawing.Size(84, 16)
        Me.chkFilter.TabIndex = 9
        Me.chkFilter.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74040)
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(41680)
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.tvStageTypeName)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer_RationHZ)
        Me.SplitContainer4.Size = New System.Drawing.Size(1405, 717)
        Me.SplitContainer4.SplitterDistance = 221
        Me.SplitContainer4.SplitterWidth = 1
        Me.SplitContainer4.TabIndex = 3
        '
        'tvStageTypeName
        '
        Me.tvStageTypeName.Location = New System.Drawing.Point(12, 13)
        Me.tvStageTypeName.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74054)
        Me.tvStageTypeName.Size = New System.Drawing.Size(189, 675)
        Me.tvStageTypeName.TabIndex = 0
        '
        'SplitContainer_RationHZ
        '
        Me.SplitContainer_RationHZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer_RationHZ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_RationHZ.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_RationHZ.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74088)
        Me.SplitContainer_RationHZ.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_RationHZ.Panel1
        '
        Me.SplitContainer_RationHZ.Panel1.Controls.Add(Me.TabQDItem)
        '
        'SplitContainer_RationHZ.Panel2
        '
        Me.SplitContainer_RationHZ.Panel2.Controls.Add(Me.SplitContainer6)
        Me.SplitContainer_RationHZ.Size = New System.Drawing.Size(1183, 717)
        Me.SplitContainer_RationHZ.SplitterDistance = 368
        Me.SplitContainer_RationHZ.SplitterWidth = 1
        Me.SplitContainer_RationHZ.TabIndex = 3
        '
        'TabQDItem
        '
        Me.TabQDItem.Controls.Add(Me.TabPage2)
        Me.TabQDItem.Controls.Add(Me.TabPage4)
        Me.TabQDItem.Controls.Add(Me.TabPage1)
        Me.TabQDItem.Controls.Add(Me.TabPage3)
        Me.TabQDItem.Controls.Add(Me.TabPage5)
        Me.TabQDItem.Controls.Add(Me.TabPage6)
        Me.TabQDItem.Location = New System.Drawing.Point(37, 13)
        Me.TabQDItem.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67678)
        Me.TabQDItem.SelectedIndex = 0
        Me.TabQDItem.Size = New System.Drawing.Size(1041, 336)
        Me.TabQDItem.TabIndex = 2
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58762)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74138)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer3.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(41646)
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.tvSwl)
        Me.SplitContainer3.Panel1Collapsed = True
        Me.SplitContainer3.Panel1MinSize = 1
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.tlSwlMx)
        Me.SplitContainer3.Size = New System.Drawing.Size(1027, 304)
        Me.SplitContainer3.SplitterDistance = 195
        Me.SplitContainer3.SplitterWidth = 1
        Me.SplitContainer3.TabIndex = 7
        '
        'tvSwl
        '
        Me.tvSwl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvSwl.Location = New System.Drawing.Point(0, 0)
        Me.tvSwl.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74160)
        Me.tvSwl.Size = New System.Drawing.Size(191, 96)
        Me.tvSwl.TabIndex = 0
        '
        'tlSwlMx
        '
        Me.tlSwlMx.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlMx.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlSwlMx.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlMx.Appearance.VertLine.Options.UseBackColor = True
        Me.tlSwlMx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlSwlMx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn3, Me.TreeListColumn4, Me.TreeListColumn5, Me.TreeListColumn16, Me.TreeListColumn13, Me.TreeListColumn14})
        Me.tlSwlMx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlMx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlSwlMx.Location = New System.Drawing.Point(0, 0)
        Me.tlSwlMx.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74174)
        Me.tlSwlMx.OptionsView.ShowIndicator = False
        Me.tlSwlMx.Size = New System.Drawing.Size(1023, 300)
        Me.tlSwlMx.TabIndex = 0
        Me.tlSwlMx.TreeLevelWidth = 12
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn1.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68510)
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.FixedWidth = True
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 45
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn3.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn3.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68578)
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowMove = False
        Me.TreeListColumn3.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.FixedWidth = True
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 1
        Me.TreeListColumn3.Width = 200
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn4.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn4.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68612)
        Me.TreeListColumn4.OptionsColumn.AllowEdit = False
        Me.TreeListColumn4.OptionsColumn.AllowMove = False
        Me.TreeListColumn4.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.FixedWidth = True
        Me.TreeListColumn4.OptionsColumn.ReadOnly = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 2
        Me.TreeListColumn4.Width = 60
        '
        'TreeListColumn5
        '
        Me.TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn5.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn5.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68646)
        Me.TreeListColumn5.OptionsColumn.AllowEdit = False
        Me.TreeListColumn5.OptionsColumn.AllowMove = False
        Me.TreeListColumn5.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn5.OptionsColumn.AllowSort = False
        Me.TreeListColumn5.OptionsColumn.FixedWidth = True
        Me.TreeListColumn5.OptionsColumn.ReadOnly = True
        Me.TreeListColumn5.Visible = True
        Me.TreeListColumn5.VisibleIndex = 3
        Me.TreeListColumn5.Width = 50
        '
        'TreeListColumn16
        '
        Me.TreeListColumn16.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn16.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn16.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67972)
        Me.TreeListColumn16.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67972)
        Me.TreeListColumn16.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68680)
        Me.TreeListColumn16.OptionsColumn.AllowEdit = False
        Me.TreeListColumn16.OptionsColumn.AllowMove = False
        Me.TreeListColumn16.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn16.OptionsColumn.AllowSort = False
        Me.TreeListColumn16.OptionsColumn.ReadOnly = True
        Me.TreeListColumn16.Visible = True
        Me.TreeListColumn16.VisibleIndex = 4
        Me.TreeListColumn16.Width = 100
        '
        'TreeListColumn13
        '
        Me.TreeListColumn13.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn13.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn13.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68716)
        Me.TreeListColumn13.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68716)
        Me.TreeListColumn13.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68716)
        Me.TreeListColumn13.OptionsColumn.AllowFocus = False
        Me.TreeListColumn13.OptionsColumn.AllowMove = False
        '
        'TreeListColumn14
        '
        Me.TreeListColumn14.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn14.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn14.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68752)
        Me.TreeListColumn14.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68752)
        Me.TreeListColumn14.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68752)
        Me.TreeListColumn14.OptionsColumn.AllowFocus = False
        Me.TreeListColumn14.OptionsColumn.AllowMove = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.tlSwlHz)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58338)
        Me.TabPage4.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68788)
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'tlSwlHz
        '
        Me.tlSwlHz.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlHz.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlSwlHz.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlHz.Appearance.VertLine.Options.UseBackColor = True
        Me.tlSwlHz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn118, Me.TreeListColumn119, Me.TreeListColumn120, Me.TreeListColumn121, Me.TreeListColumn122, Me.TreeListColumn123, Me.TreeListColumn124, Me.TreeListColumn125})
        Me.tlSwlHz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlSwlHz.Location = New System.Drawing.Point(0, 0)
        Me.tlSwlHz.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74192)
        Me.tlSwlHz.OptionsView.ShowIndicator = False
        Me.tlSwlHz.Size = New System.Drawing.Size(1033, 310)
        Me.tlSwlHz.TabIndex = 8
        '
        'TreeListColumn118
        '
        Me.TreeListColumn118.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn118.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn118.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn118.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn118.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68838)
        Me.TreeListColumn118.OptionsColumn.AllowEdit = False
        Me.TreeListColumn118.OptionsColumn.AllowSort = False
        Me.TreeListColumn118.OptionsColumn.FixedWidth = True
        Me.TreeListColumn118.OptionsColumn.ReadOnly = True
        Me.TreeListColumn118.Visible = True
        Me.TreeListColumn118.VisibleIndex = 0
        Me.TreeListColumn118.Width = 60
        '
        'TreeListColumn119
        '
        Me.TreeListColumn119.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn119.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn119.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68174)
        Me.TreeListColumn119.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68174)
        Me.TreeListColumn119.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68876)
        Me.TreeListColumn119.OptionsColumn.AllowEdit = False
        Me.TreeListColumn119.OptionsColumn.AllowSort = False
        Me.TreeListColumn119.OptionsColumn.FixedWidth = True
        Me.TreeListColumn119.OptionsColumn.ReadOnly = True
        Me.TreeListColumn119.Visible = True
        Me.TreeListColumn119.VisibleIndex = 1
        Me.TreeListColumn119.Width = 150
        '
        'TreeListColumn120
        '
        Me.TreeListColumn120.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn120.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn120.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn120.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn120.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68914)
        Me.TreeListColumn120.OptionsColumn.AllowEdit = False
        Me.TreeListColumn120.OptionsColumn.AllowSort = False
        Me.TreeListColumn120.OptionsColumn.FixedWidth = True
        Me.TreeListColumn120.OptionsColumn.ReadOnly = True
        Me.TreeListColumn120.Visible = True
        Me.TreeListColumn120.VisibleIndex = 2
        Me.TreeListColumn120.Width = 150
        '
        'TreeListColumn121
        '
        Me.TreeListColumn121.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn121.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn121.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58358)
        Me.TreeListColumn121.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58358)
        Me.TreeListColumn121.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68952)
        Me.TreeListColumn121.OptionsColumn.AllowEdit = False
        Me.TreeListColumn121.OptionsColumn.AllowSort = False
        Me.TreeListColumn121.OptionsColumn.FixedWidth = True
        Me.TreeListColumn121.OptionsColumn.ReadOnly = True
        Me.TreeListColumn121.Visible = True
        Me.TreeListColumn121.VisibleIndex = 3
        Me.TreeListColumn121.Width = 150
        '
        'TreeListColumn122
        '
        Me.TreeListColumn122.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn122.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn122.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn122.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn122.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68990)
        Me.TreeListColumn122.OptionsColumn.AllowEdit = False
        Me.TreeListColumn122.OptionsColumn.AllowSort = False
        Me.TreeListColumn122.OptionsColumn.FixedWidth = True
        Me.TreeListColumn122.OptionsColumn.ReadOnly = True
        Me.TreeListColumn122.Visible = True
        Me.TreeListColumn122.VisibleIndex = 4
        Me.TreeListColumn122.Width = 50
        '
        'TreeListColumn123
        '
        Me.TreeListColumn123.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn123.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn123.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn123.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn123.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69028)
        Me.TreeListColumn123.OptionsColumn.AllowEdit = False
        Me.TreeListColumn123.OptionsColumn.AllowSort = False
        Me.TreeListColumn123.OptionsColumn.ReadOnly = True
        Me.TreeListColumn123.Visible = True
        Me.TreeListColumn123.VisibleIndex = 5
        Me.TreeListColumn123.Width = 527
        '
        'TreeListColumn124
        '
        Me.TreeListColumn124.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn124.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn124.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69066)
        Me.TreeListColumn124.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69066)
        Me.TreeListColumn124.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69102)
        '
        'TreeListColumn125
        '
        Me.TreeListColumn125.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn125.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn125.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69140)
        Me.TreeListColumn125.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69140)
        Me.TreeListColumn125.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(69176)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58742)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74210)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(41476)
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.tvQDDE)
        Me.SplitContainer2.Panel1Collapsed = True
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.tlQddeMx)
        Me.SplitContainer2.Size = New System.Drawing.Size(1027, 304)
        Me.SplitContainer2.SplitterDistance = 192
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 7
        '
        'tvQDDE
        '
        Me.tvQDDE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvQDDE.Location = New System.Drawing.Point(0, 0)
        Me.tvQDDE.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74234)
        Me.tvQDDE.Size = New System.Drawing.Size(188, 96)
        Me.tvQDDE.TabIndex = 1
        '
        'tlQddeMx
        '
        Me.tlQddeMx.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlQddeMx.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlQddeMx.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlQddeMx.Appearance.VertLine.Options.UseBackColor = True
        Me.tlQddeMx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlQddeMx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn7, Me.TreeListColumn9, Me.TreeListColumn10, Me.TreeListColumn11, Me.TreeListColumn15, Me.TreeListColumn6, Me.TreeListColumn12})
        Me.tlQddeMx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlQddeMx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlQddeMx.Location = New System.Drawing.Point(0, 0)
        Me.tlQddeMx.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74250)
        Me.tlQddeMx.OptionsView.ShowIndicator = False
        Me.tlQddeMx.OptionsView.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.Percent50
        Me.tlQddeMx.Size = New System.Drawing.Size(1023, 300)
        Me.tlQddeMx.TabIndex = 1
        Me.tlQddeMx.TreeLevelWidth = 12
        '
        'TreeListColumn7
        '
        Me.TreeListColumn7.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn7.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn7.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn7.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67776)
        Me.TreeListColumn7.OptionsColumn.AllowEdit = False
        Me.TreeListColumn7.OptionsColumn.AllowMove = False
        Me.TreeListColumn7.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn7.OptionsColumn.AllowSort = False
        Me.TreeListColumn7.OptionsColumn.FixedWidth = True
        Me.TreeListColumn7.OptionsColumn.ReadOnly = True
        Me.TreeListColumn7.Visible = True
        Me.TreeListColumn7.VisibleIndex = 0
        Me.TreeListColumn7.Width = 45
        '
        'TreeListColumn9
        '
        Me.TreeListColumn9.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn9.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn9.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40776)
        Me.TreeListColumn9.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67866)
        Me.TreeListColumn9.OptionsColumn.AllowEdit = False
        Me.TreeListColumn9.OptionsColumn.AllowMove = False
        Me.TreeListColumn9.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn9.OptionsColumn.AllowSort = False
        Me.TreeListColumn9.OptionsColumn.FixedWidth = True
        Me.TreeListColumn9.OptionsColumn.ReadOnly = True
        Me.TreeListColumn9.Visible = True
        Me.TreeListColumn9.VisibleIndex = 1
        Me.TreeListColumn9.Width = 200
        '
        'TreeListColumn10
        '
        Me.TreeListColumn10.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn10.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn10.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn10.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67900)
        Me.TreeListColumn10.OptionsColumn.AllowEdit = False
        Me.TreeListColumn10.OptionsColumn.AllowMove = False
        Me.TreeListColumn10.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn10.OptionsColumn.AllowSort = False
        Me.TreeListColumn10.OptionsColumn.FixedWidth = True
        Me.TreeListColumn10.OptionsColumn.ReadOnly = True
        Me.TreeListColumn10.Visible = True
        Me.TreeListColumn10.VisibleIndex = 2
        Me.TreeListColumn10.Width = 60
        '
        'TreeListColumn11
        '
        Me.TreeListColumn11.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn11.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn11.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58944)
        Me.TreeListColumn11.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67936)
        Me.TreeListColumn11.OptionsColumn.AllowEdit = False
        Me.TreeListColumn11.OptionsColumn.AllowMove = False
        Me.TreeListColumn11.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn11.OptionsColumn.AllowSort = False
        Me.TreeListColumn11.OptionsColumn.FixedWidth = True
        Me.TreeListColumn11.OptionsColumn.ReadOnly = True
        Me.TreeListColumn11.Visible = True
        Me.TreeListColumn11.VisibleIndex = 3
        Me.TreeListColumn11.Width = 50
        '
        'TreeListColumn15
        '
        Me.TreeListColumn15.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn15.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn15.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67972)
        Me.TreeListColumn15.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67972)
        Me.TreeListColumn15.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67984)
        Me.TreeListColumn15.OptionsColumn.AllowEdit = False
        Me.TreeListColumn15.OptionsColumn.AllowMove = False
        Me.TreeListColumn15.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn15.OptionsColumn.AllowSort = False
        Me.TreeListColumn15.OptionsColumn.ReadOnly = True
        Me.TreeListColumn15.Visible = True
        Me.TreeListColumn15.VisibleIndex = 4
        Me.TreeListColumn15.Width = 100
        '
        'TreeListColumn6
        '
        Me.TreeListColumn6.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn6.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68020)
        Me.TreeListColumn6.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68020)
        Me.TreeListColumn6.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68020)
        Me.TreeListColumn6.OptionsColumn.AllowFocus = False
        Me.TreeListColumn6.OptionsColumn.AllowMove = False
        '
        'TreeListColumn12
        '
        Me.TreeListColumn12.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn12.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68054)
        Me.TreeListColumn12.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68054)
        Me.TreeListColumn12.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68054)
        Me.TreeListColumn12.OptionsColumn.AllowFocus = False
        Me.TreeListColumn12.OptionsColumn.AllowMove = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.tlQddeHz)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58144)
        Me.TabPage3.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68090)
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Panel_SwlRationHZ)
        Me.TabPage5.Controls.Add(Me.tlSwlRationHZ)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74270)
        Me.TabPage5.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74290)
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Panel_SwlRationHZ
        '
        Me.Panel_SwlRationHZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_SwlRationHZ.Controls.Add(Me.btnSwlRationFilter)
        Me.Panel_SwlRationHZ.Controls.Add(Me.rbtnSwlRaionBCP)
        Me.Panel_SwlRationHZ.Controls.Add(Me.rbtnSwlRaionSPT)
        Me.Panel_SwlRationHZ.Controls.Add(Me.rbtnSwlRaionMaterial)
        Me.Panel_SwlRationHZ.Controls.Add(Me.rbtnSwlRaionAll)
        Me.Panel_SwlRationHZ.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SwlRationHZ.Location = New System.Drawing.Point(0, 0)
        Me.Panel_SwlRationHZ.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74312)
        Me.Panel_SwlRationHZ.Size = New System.Drawing.Size(1033, 26)
        Me.Panel_SwlRationHZ.TabIndex = 1
        '
        'btnSwlRationFilter
        '
        Me.btnSwlRationFilter.Location = New System.Drawing.Point(225, 0)
        Me.btnSwlRationFilter.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74350)
        Me.btnSwlRationFilter.Size = New System.Drawing.Size(75, 23)
        Me.btnSwlRationFilter.TabIndex = 4
        Me.btnSwlRationFilter.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(71818)
        Me.btnSwlRationFilter.UseVisualStyleBackColor = True
        '
        'rbtnSwlRaionBCP
        '
        Me.rbtnSwlRaionBCP.AutoSize = True
        Me.rbtnSwlRaionBCP.Location = New System.Drawing.Point(161, 4)
        Me.rbtnSwlRaionBCP.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74390)
        Me.rbtnSwlRaionBCP.Size = New System.Drawing.Size(59, 16)
        Me.rbtnSwlRaionBCP.TabIndex = 3
        Me.rbtnSwlRaionBCP.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74424)
        Me.rbtnSwlRaionBCP.UseVisualStyleBackColor = True
        '
        'rbtnSwlRaionSPT
        '
        Me.rbtnSwlRaionSPT.AutoSize = True
        Me.rbtnSwlRaionSPT.Location = New System.Drawing.Point(103, 4)
        Me.rbtnSwlRaionSPT.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74434)
        Me.rbtnSwlRaionSPT.Size = New System.Drawing.Size(59, 16)
        Me.rbtnSwlRaionSPT.TabIndex = 2
        Me.rbtnSwlRaionSPT.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74468)
        Me.rbtnSwlRaionSPT.UseVisualStyleBackColor = True
        '
        'rbtnSwlRaionMaterial
        '
        Me.rbtnSwlRaionMaterial.AutoSize = True
        Me.rbtnSwlRaionMaterial.Location = New System.Drawing.Point(53, 4)
        Me.rbtnSwlRaionMaterial.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74478)
        Me.rbtnSwlRaionMaterial.Size = New System.Drawing.Size(47, 16)
        Me.rbtnSwlRaionMaterial.TabIndex = 1
        Me.rbtnSwlRaionMaterial.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74522)
        Me.rbtnSwlRaionMaterial.UseVisualStyleBackColor = True
        '
        'rbtnSwlRaionAll
        '
        Me.rbtnSwlRaionAll.AutoSize = True
        Me.rbtnSwlRaionAll.Checked = True
        Me.rbtnSwlRaionAll.Location = New System.Drawing.Point(5, 4)
        Me.rbtnSwlRaionAll.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74530)
        Me.rbtnSwlRaionAll.Size = New System.Drawing.Size(47, 16)
        Me.rbtnSwlRaionAll.TabIndex = 0
        Me.rbtnSwlRaionAll.TabStop = True
        Me.rbtnSwlRaionAll.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46478)
        Me.rbtnSwlRaionAll.UseVisualStyleBackColor = True
        '
        'tlSwlRationHZ
        '
        Me.tlSwlRationHZ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlSwlRationHZ.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlRationHZ.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlSwlRationHZ.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlSwlRationHZ.Appearance.VertLine.Options.UseBackColor = True
        Me.tlSwlRationHZ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2, Me.TreeListColumn8, Me.TreeListColumn17, Me.TreeListColumn18, Me.TreeListColumn20})
        Me.tlSwlRationHZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlRationHZ.Location = New System.Drawing.Point(3, 27)
        Me.tlSwlRationHZ.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74564)
        Me.tlSwlRationHZ.OptionsView.ShowIndicator = False
        Me.tlSwlRationHZ.Size = New System.Drawing.Size(1030, 280)
        Me.tlSwlRationHZ.TabIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn2.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn2.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(68544)
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 0
        Me.TreeListColumn2.Width = 73
        '
        'TreeListColumn8
        '
        Me.TreeListColumn8.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn8.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn8.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn8.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.TreeListColumn8.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.TreeListColumn8.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(67832)
        Me.TreeListColumn8.OptionsColumn.AllowEdit = False
        Me.TreeListColumn8.OptionsColumn.AllowMove = False
        Me.TreeListColumn8.OptionsColumn.AllowSort = False
        Me.TreeListColumn8.OptionsColumn.ReadOnly = True
        Me.TreeListColumn8.Visible = True
        Me.TreeListColumn8.VisibleIndex = 1
        Me.TreeListColumn8.Width = 196
        '
        'TreeListColumn17
        '
        Me.TreeListColumn17.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn17.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn17.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn17.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn17.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74594)
        Me.TreeListColumn17.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74594)
        Me.TreeListColumn17.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74608)
        Me.TreeListColumn17.OptionsColumn.AllowEdit = False
        Me.TreeListColumn17.OptionsColumn.AllowMove = False
        Me.TreeListColumn17.OptionsColumn.AllowSort = False
        Me.TreeListColumn17.OptionsColumn.ReadOnly = True
        Me.TreeListColumn17.Visible = True
        Me.TreeListColumn17.VisibleIndex = 2
        Me.TreeListColumn17.Width = 290
        '
        'TreeListColumn18
        '
        Me.TreeListColumn18.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn18.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn18.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn18.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn18.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn18.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn18.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74644)
        Me.TreeListColumn18.OptionsColumn.AllowEdit = False
        Me.TreeListColumn18.OptionsColumn.AllowMove = False
        Me.TreeListColumn18.OptionsColumn.AllowSort = False
        Me.TreeListColumn18.OptionsColumn.ReadOnly = True
        Me.TreeListColumn18.Visible = True
        Me.TreeListColumn18.VisibleIndex = 3
        Me.TreeListColumn18.Width = 76
        '
        'TreeListColumn20
        '
        Me.TreeListColumn20.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn20.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn20.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn20.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn20.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(22794)
        Me.TreeListColumn20.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(22794)
        Me.TreeListColumn20.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74680)
        Me.TreeListColumn20.OptionsColumn.AllowEdit = False
        Me.TreeListColumn20.OptionsColumn.AllowMove = False
        Me.TreeListColumn20.OptionsColumn.AllowSort = False
        Me.TreeListColumn20.OptionsColumn.ReadOnly = True
        Me.TreeListColumn20.Visible = True
        Me.TreeListColumn20.VisibleIndex = 4
        Me.TreeListColumn20.Width = 87
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Panel2)
        Me.TabPage6.Controls.Add(Me.tlQDDERationHZ)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74716)
        Me.TabPage6.Size = New System.Drawing.Size(1033, 310)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74736)
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.btnQDDERationFilter)
        Me.Panel2.Controls.Add(Me.rbtnQDDERaionBCP)
        Me.Panel2.Controls.Add(Me.rbtnQDDERaionSPT)
        Me.Panel2.Controls.Add(Me.rbtnQDDERaionMaterial)
        Me.Panel2.Controls.Add(Me.rbtnQDDERaionAll)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58532)
        Me.Panel2.Size = New System.Drawing.Size(1033, 26)
        Me.Panel2.TabIndex = 2
        '
        'btnQDDERationFilter
        '
        Me.btnQDDERationFilter.Location = New System.Drawing.Point(225, 0)
        Me.btnQDDERationFilter.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74760)
        Me.btnQDDERationFilter.Size = New System.Drawing.Size(75, 23)
        Me.btnQDDERationFilter.TabIndex = 4
        Me.btnQDDERationFilter.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(71818)
        Me.btnQDDERationFilter.UseVisualStyleBackColor = True
        '
        'rbtnQDDERaionBCP
        '
        Me.rbtnQDDERaionBCP.AutoSize = True
        Me.rbtnQDDERaionBCP.Location = New System.Drawing.Point(161, 4)
        Me.rbtnQDDERaionBCP.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74802)
        Me.rbtnQDDERaionBCP.Size = New System.Drawing.Size(59, 16)
        Me.rbtnQDDERaionBCP.TabIndex = 3
        Me.rbtnQDDERaionBCP.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74424)
        Me.rbtnQDDERaionBCP.UseVisualStyleBackColor = True
        '
        'rbtnQDDERaionSPT
        '
        Me.rbtnQDDERaionSPT.AutoSize = True
        Me.rbtnQDDERaionSPT.Location = New System.Drawing.Point(103, 4)
        Me.rbtnQDDERaionSPT.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74838)
        Me.rbtnQDDERaionSPT.Size = New System.Drawing.Size(59, 16)
        Me.rbtnQDDERaionSPT.TabIndex = 2
        Me.rbtnQDDERaionSPT.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74468)
        Me.rbtnQDDERaionSPT.UseVisualStyleBackColor = True
        '
        'rbtnQDDERaionMaterial
        '
        Me.rbtnQDDERaionMaterial.AutoSize = True
        Me.rbtnQDDERaionMaterial.Location = New System.Drawing.Point(53, 4)
        Me.rbtnQDDERaionMaterial.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74874)
        Me.rbtnQDDERaionMaterial.Size = New System.Drawing.Size(47, 16)
        Me.rbtnQDDERaionMaterial.TabIndex = 1
        Me.rbtnQDDERaionMaterial.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74522)
        Me.rbtnQDDERaionMaterial.UseVisualStyleBackColor = True
        '
        'rbtnQDDERaionAll
        '
        Me.rbtnQDDERaionAll.AutoSize = True
        Me.rbtnQDDERaionAll.Checked = True
        Me.rbtnQDDERaionAll.Location = New System.Drawing.Point(5, 4)
        Me.rbtnQDDERaionAll.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74920)
        Me.rbtnQDDERaionAll.Size = New System.Drawing.Size(47, 16)
        Me.rbtnQDDERaionAll.TabIndex = 0
        Me.rbtnQDDERaionAll.TabStop = True
        Me.rbtnQDDERaionAll.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46478)
        Me.rbtnQDDERaionAll.UseVisualStyleBackColor = True
        '
        'tlQDDERationHZ
        '
        Me.tlQDDERationHZ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlQDDERationHZ.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlQDDERationHZ.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlQDDERationHZ.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlQDDERationHZ.Appearance.VertLine.Options.UseBackColor = True
        Me.tlQDDERationHZ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn19, Me.TreeListColumn21, Me.TreeListColumn22, Me.TreeListColumn23, Me.TreeListColumn24})
        Me.tlQDDERationHZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlQDDERationHZ.Location = New System.Drawing.Point(0, 27)
        Me.tlQDDERationHZ.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74956)
        Me.tlQDDERationHZ.OptionsView.ShowIndicator = False
        Me.tlQDDERationHZ.Size = New System.Drawing.Size(1033, 280)
        Me.tlQDDERationHZ.TabIndex = 1
        '
        'TreeListColumn19
        '
        Me.TreeListColumn19.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn19.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn19.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn19.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn19.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn19.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn19.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.TreeListColumn19.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74988)
        Me.TreeListColumn19.OptionsColumn.AllowEdit = False
        Me.TreeListColumn19.OptionsColumn.AllowMove = False
        Me.TreeListColumn19.OptionsColumn.AllowSort = False
        Me.TreeListColumn19.OptionsColumn.ReadOnly = True
        Me.TreeListColumn19.Visible = True
        Me.TreeListColumn19.VisibleIndex = 0
        Me.TreeListColumn19.Width = 73
        '
        'TreeListColumn21
        '
        Me.TreeListColumn21.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn21.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn21.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn21.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn21.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.TreeListColumn21.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.TreeListColumn21.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75024)
        Me.TreeListColumn21.OptionsColumn.AllowEdit = False
        Me.TreeListColumn21.OptionsColumn.AllowMove = False
        Me.TreeListColumn21.OptionsColumn.AllowSort = False
        Me.TreeListColumn21.OptionsColumn.ReadOnly = True
        Me.TreeListColumn21.Visible = True
        Me.TreeListColumn21.VisibleIndex = 1
        Me.TreeListColumn21.Width = 196
        '
        'TreeListColumn22
        '
        Me.TreeListColumn22.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn22.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn22.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn22.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn22.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74594)
        Me.TreeListColumn22.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(74594)
        Me.TreeListColumn22.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75060)
        Me.TreeListColumn22.OptionsColumn.AllowEdit = False
        Me.TreeListColumn22.OptionsColumn.AllowMove = False
        Me.TreeListColumn22.OptionsColumn.AllowSort = False
        Me.TreeListColumn22.OptionsColumn.ReadOnly = True
        Me.TreeListColumn22.Visible = True
        Me.TreeListColumn22.VisibleIndex = 2
        Me.TreeListColumn22.Width = 290
        '
        'TreeListColumn23
        '
        Me.TreeListColumn23.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn23.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn23.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn23.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn23.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn23.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.TreeListColumn23.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75096)
        Me.TreeListColumn23.OptionsColumn.AllowEdit = False
        Me.TreeListColumn23.OptionsColumn.AllowMove = False
        Me.TreeListColumn23.OptionsColumn.AllowSort = False
        Me.TreeListColumn23.OptionsColumn.ReadOnly = True
        Me.TreeListColumn23.Visible = True
        Me.TreeListColumn23.VisibleIndex = 3
        Me.TreeListColumn23.Width = 76
        '
        'TreeListColumn24
        '
        Me.TreeListColumn24.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn24.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn24.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn24.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn24.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(22794)
        Me.TreeListColumn24.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(22794)
        Me.TreeListColumn24.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75132)
        Me.TreeListColumn24.OptionsColumn.AllowEdit = False
        Me.TreeListColumn24.OptionsColumn.AllowMove = False
        Me.TreeListColumn24.OptionsColumn.AllowSort = False
        Me.TreeListColumn24.OptionsColumn.ReadOnly = True
        Me.TreeListColumn24.Visible = True
        Me.TreeListColumn24.VisibleIndex = 4
        Me.TreeListColumn24.Width = 87
        '
        'SplitContainer6
        '
        Me.SplitContainer6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75168)
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.dgvDEMatName)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.tbCatalog)
        Me.SplitContainer6.Size = New System.Drawing.Size(1183, 348)
        Me.SplitContainer6.SplitterDistance = 221
        Me.SplitContainer6.SplitterWidth = 1
        Me.SplitContainer6.TabIndex = 0
        '
        'dgvDEMatName
        '
        Me.dgvDEMatName.AllowUserToAddRows = False
        Me.dgvDEMatName.AllowUserToDeleteRows = False
        Me.dgvDEMatName.AllowUserToResizeRows = False
        Me.dgvDEMatName.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font(Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39610), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDEMatName.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgvDEMatName.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDEMatName.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5})
        Me.dgvDEMatName.ContextMenuStrip = Me.ContextMenuStrip_dgvDEName
        Me.dgvDEMatName.Location = New System.Drawing.Point(22, 19)
        Me.dgvDEMatName.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75202)
        Me.dgvDEMatName.RowHeadersVisible = False
        Me.dgvDEMatName.RowTemplate.Height = 23
        Me.dgvDEMatName.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDEMatName.Size = New System.Drawing.Size(193, 285)
        Me.dgvDEMatName.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75230)
        Me.Column1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40946)
        Me.Column1.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75256)
        Me.Column2.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(40824)
        Me.Column2.Visible = False
        '
        'Column3
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle17
        Me.Column3.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.Column3.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(41390)
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 70
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle18
        Me.Column4.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75268)
        Me.Column4.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46150)
        Me.Column4.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75276)
        Me.Column5.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(46104)
        Me.Column5.Visible = False
        '
        'ContextMenuStrip_dgvDEName
        '
        Me.ContextMenuStrip_dgvDEName.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.删除ToolStripMenuItem})
        Me.ContextMenuStrip_dgvDEName.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75292)
        Me.ContextMenuStrip_dgvDEName.Size = New System.Drawing.Size(118, 26)
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75348)
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.删除ToolStripMenuItem.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75390)
        '
        'tbCatalog
        '
        Me.tbCatalog.Controls.Add(Me.TabPage7)
        Me.tbCatalog.Controls.Add(Me.TabPage8)
        Me.tbCatalog.Location = New System.Drawing.Point(12, 19)
        Me.tbCatalog.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75406)
        Me.tbCatalog.SelectedIndex = 0
        Me.tbCatalog.Size = New System.Drawing.Size(892, 300)
        Me.tbCatalog.TabIndex = 7
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.Transparent
        Me.TabPage7.Controls.Add(Me.StatusStrip1)
        Me.TabPage7.Controls.Add(Me.tlRation)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75428)
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(884, 274)
        Me.TabPage7.TabIndex = 0
        Me.TabPage7.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75448)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsStatusReplace})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 249)
        Me.StatusStrip1.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75460)
        Me.StatusStrip1.Size = New System.Drawing.Size(878, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75460)
        '
        'tsStatusReplace
        '
        Me.tsStatusReplace.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tsStatusReplace.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75488)
        Me.tsStatusReplace.Size = New System.Drawing.Size(32, 17)
        Me.tsStatusReplace.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(57234)
        '
        'tlRation
        '
        Me.tlRation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlRation.Appearance.HorzLine.BackColor = System.Drawing.Color.Gray
        Me.tlRation.Appearance.HorzLine.Options.UseBackColor = True
        Me.tlRation.Appearance.VertLine.BackColor = System.Drawing.Color.Gray
        Me.tlRation.Appearance.VertLine.Options.UseBackColor = True
        Me.tlRation.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlColId, Me.tlColMatId, Me.tlColMatBh, Me.tlColNo, Me.tlColMatName, Me.tlMatGG, Me.tlMatDw, Me.tlMatSH, Me.tlMatCount, Me.tlColSum, Me.tlColFormula, Me.tlColParentId})
        Me.tlRation.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlRation.Location = New System.Drawing.Point(0, 3)
        Me.tlRation.LookAndFeel.UseDefaultLookAndFeel = False
        Me.tlRation.LookAndFeel.UseWindowsXPTheme = True
        Me.tlRation.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75522)
        Me.tlRation.OptionsView.ShowIndicator = False
        Me.tlRation.Size = New System.Drawing.Size(881, 243)
        Me.tlRation.TabIndex = 0
        '
        'tlColId
        '
        Me.tlColId.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColId.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColId.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75542)
        Me.tlColId.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75542)
        Me.tlColId.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75554)
        Me.tlColId.OptionsColumn.AllowMove = False
        Me.tlColId.OptionsColumn.AllowSort = False
        '
        'tlColMatId
        '
        Me.tlColMatId.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72274)
        Me.tlColMatId.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72274)
        Me.tlColMatId.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75572)
        Me.tlColMatId.OptionsColumn.AllowMove = False
        Me.tlColMatId.OptionsColumn.AllowSort = False
        '
        'tlColMatBh
        '
        Me.tlColMatBh.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColMatBh.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColMatBh.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72286)
        Me.tlColMatBh.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72286)
        Me.tlColMatBh.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75596)
        Me.tlColMatBh.OptionsColumn.AllowMove = False
        Me.tlColMatBh.OptionsColumn.AllowSort = False
        '
        'tlColNo
        '
        Me.tlColNo.AppearanceCell.Options.UseTextOptions = True
        Me.tlColNo.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColNo.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColNo.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColNo.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.tlColNo.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.tlColNo.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75620)
        Me.tlColNo.OptionsColumn.AllowEdit = False
        Me.tlColNo.OptionsColumn.AllowMove = False
        Me.tlColNo.OptionsColumn.AllowSort = False
        Me.tlColNo.OptionsColumn.ReadOnly = True
        Me.tlColNo.Visible = True
        Me.tlColNo.VisibleIndex = 0
        Me.tlColNo.Width = 64
        '
        'tlColMatName
        '
        Me.tlColMatName.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColMatName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColMatName.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.tlColMatName.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72310)
        Me.tlColMatName.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75638)
        Me.tlColMatName.OptionsColumn.AllowEdit = False
        Me.tlColMatName.OptionsColumn.AllowMove = False
        Me.tlColMatName.OptionsColumn.AllowSort = False
        Me.tlColMatName.OptionsColumn.ReadOnly = True
        Me.tlColMatName.Visible = True
        Me.tlColMatName.VisibleIndex = 1
        Me.tlColMatName.Width = 125
        '
        'tlMatGG
        '
        Me.tlMatGG.AppearanceHeader.Options.UseTextOptions = True
        Me.tlMatGG.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatGG.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72322)
        Me.tlMatGG.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72322)
        Me.tlMatGG.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75666)
        Me.tlMatGG.OptionsColumn.AllowEdit = False
        Me.tlMatGG.OptionsColumn.AllowMove = False
        Me.tlMatGG.OptionsColumn.AllowSort = False
        Me.tlMatGG.OptionsColumn.ReadOnly = True
        Me.tlMatGG.Visible = True
        Me.tlMatGG.VisibleIndex = 2
        Me.tlMatGG.Width = 115
        '
        'tlMatDw
        '
        Me.tlMatDw.AppearanceCell.Options.UseTextOptions = True
        Me.tlMatDw.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatDw.AppearanceHeader.Options.UseTextOptions = True
        Me.tlMatDw.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatDw.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.tlMatDw.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.tlMatDw.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75684)
        Me.tlMatDw.OptionsColumn.AllowEdit = False
        Me.tlMatDw.OptionsColumn.AllowMove = False
        Me.tlMatDw.OptionsColumn.AllowSort = False
        Me.tlMatDw.OptionsColumn.ReadOnly = True
        Me.tlMatDw.Visible = True
        Me.tlMatDw.VisibleIndex = 3
        Me.tlMatDw.Width = 115
        '
        'tlMatSH
        '
        Me.tlMatSH.AppearanceCell.Options.UseTextOptions = True
        Me.tlMatSH.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatSH.AppearanceHeader.Options.UseTextOptions = True
        Me.tlMatSH.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatSH.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75702)
        Me.tlMatSH.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75702)
        Me.tlMatSH.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75712)
        Me.tlMatSH.OptionsColumn.AllowEdit = False
        Me.tlMatSH.OptionsColumn.AllowMove = False
        Me.tlMatSH.OptionsColumn.AllowSort = False
        Me.tlMatSH.OptionsColumn.ReadOnly = True
        Me.tlMatSH.Visible = True
        Me.tlMatSH.VisibleIndex = 4
        Me.tlMatSH.Width = 115
        '
        'tlMatCount
        '
        Me.tlMatCount.AppearanceCell.Options.UseTextOptions = True
        Me.tlMatCount.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatCount.AppearanceHeader.Options.UseTextOptions = True
        Me.tlMatCount.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlMatCount.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75730)
        Me.tlMatCount.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75730)
        Me.tlMatCount.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75738)
        Me.tlMatCount.OptionsColumn.AllowEdit = False
        Me.tlMatCount.OptionsColumn.AllowMove = False
        Me.tlMatCount.OptionsColumn.AllowSort = False
        Me.tlMatCount.OptionsColumn.ReadOnly = True
        Me.tlMatCount.Visible = True
        Me.tlMatCount.VisibleIndex = 5
        Me.tlMatCount.Width = 114
        '
        'tlColSum
        '
        Me.tlColSum.AppearanceCell.Options.UseTextOptions = True
        Me.tlColSum.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColSum.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColSum.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColSum.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75762)
        Me.tlColSum.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75762)
        Me.tlColSum.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75770)
        Me.tlColSum.OptionsColumn.AllowEdit = False
        Me.tlColSum.OptionsColumn.AllowMove = False
        Me.tlColSum.OptionsColumn.AllowSort = False
        Me.tlColSum.OptionsColumn.ReadOnly = True
        Me.tlColSum.Visible = True
        Me.tlColSum.VisibleIndex = 6
        Me.tlColSum.Width = 79
        '
        'tlColFormula
        '
        Me.tlColFormula.AppearanceHeader.Options.UseTextOptions = True
        Me.tlColFormula.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.tlColFormula.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(53204)
        Me.tlColFormula.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(53204)
        Me.tlColFormula.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75790)
        Me.tlColFormula.OptionsColumn.AllowEdit = False
        Me.tlColFormula.OptionsColumn.AllowMove = False
        Me.tlColFormula.OptionsColumn.AllowSort = False
        Me.tlColFormula.OptionsColumn.ReadOnly = True
        Me.tlColFormula.Visible = True
        Me.tlColFormula.VisibleIndex = 7
        Me.tlColFormula.Width = 149
        '
        'tlColParentId
        '
        Me.tlColParentId.Caption = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75818)
        Me.tlColParentId.FieldName = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75818)
        Me.tlColParentId.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75834)
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.SplitContainer_Navigation)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75864)
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(884, 274)
        Me.TabPage8.TabIndex = 1
        Me.TabPage8.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75884)
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'SplitContainer_Navigation
        '
        Me.SplitContainer_Navigation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer_Navigation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_Navigation.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer_Navigation.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75896)
        '
        'SplitContainer_Navigation.Panel1
        '
        Me.SplitContainer_Navigation.Panel1.Controls.Add(Me.tvCatalog)
        '
        'SplitContainer_Navigation.Panel2
        '
        Me.SplitContainer_Navigation.Panel2.Controls.Add(Me.dgvRation)
        Me.SplitContainer_Navigation.Size = New System.Drawing.Size(878, 268)
        Me.SplitContainer_Navigation.SplitterDistance = 231
        Me.SplitContainer_Navigation.SplitterWidth = 1
        Me.SplitContainer_Navigation.TabIndex = 0
        '
        'tvCatalog
        '
        Me.tvCatalog.Location = New System.Drawing.Point(11, 13)
        Me.tvCatalog.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75950)
        Me.tvCatalog.Size = New System.Drawing.Size(199, 217)
        Me.tvCatalog.TabIndex = 4
        '
        'dgvRation
        '
        Me.dgvRation.AllowUserToAddRows = False
        Me.dgvRation.AllowUserToDeleteRows = False
        Me.dgvRation.AllowUserToOrderColumns = True
        Me.dgvRation.AllowUserToResizeRows = False
        Me.dgvRation.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font(Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(39610), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRation.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.dgvRation.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvRation.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colRatinId, Me.colRationCatalogId, Me.colNo, Me.colRationName, Me.colRationUnit, Me.colMatNo})
        Me.dgvRation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRation.Location = New System.Drawing.Point(0, 0)
        Me.dgvRation.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75972)
        Me.dgvRation.ReadOnly = True
        Me.dgvRation.RowHeadersVisible = False
        Me.dgvRation.RowHeadersWidth = 60
        Me.dgvRation.RowTemplate.Height = 23
        Me.dgvRation.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRation.Size = New System.Drawing.Size(644, 266)
        Me.dgvRation.TabIndex = 6
        '
        'colRatinId
        '
        Me.colRatinId.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(72274)
        Me.colRatinId.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75994)
        Me.colRatinId.ReadOnly = True
        Me.colRatinId.Visible = False
        '
        'colRationCatalogId
        '
        Me.colRationCatalogId.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76018)
        Me.colRationCatalogId.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76034)
        Me.colRationCatalogId.ReadOnly = True
        Me.colRationCatalogId.Visible = False
        '
        'colNo
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colNo.DefaultCellStyle = DataGridViewCellStyle20
        Me.colNo.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(58824)
        Me.colNo.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76074)
        Me.colNo.ReadOnly = True
        Me.colNo.Width = 80
        '
        'colRationName
        '
        Me.colRationName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colRationName.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(75268)
        Me.colRationName.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76088)
        Me.colRationName.ReadOnly = True
        '
        'colRationUnit
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colRationUnit.DefaultCellStyle = DataGridViewCellStyle21
        Me.colRationUnit.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(50362)
        Me.colRationUnit.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76118)
        Me.colRationUnit.ReadOnly = True
        '
        'colMatNo
        '
        Me.colMatNo.HeaderText = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76148)
        Me.colMatNo.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76160)
        Me.colMatNo.ReadOnly = True
        Me.colMatNo.Visible = False
        '
        'StageComputeResultFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1405, 753)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76180)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(76226)
        CType(Me.tlQddeHz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.chkComBoxStage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer_RationHZ.Panel1.ResumeLayout(False)
        Me.SplitContainer_RationHZ.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_RationHZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_RationHZ.ResumeLayout(False)
        Me.TabQDItem.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.tlSwlMx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.tlSwlHz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.tlQddeMx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.Panel_SwlRationHZ.ResumeLayout(False)
        Me.Panel_SwlRationHZ.PerformLayout()
        CType(Me.tlSwlRationHZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.tlQDDERationHZ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        CType(Me.dgvDEMatName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip_dgvDEName.ResumeLayout(False)
        Me.tbCatalog.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.tlRation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.SplitContainer_Navigation.Panel1.ResumeLayout(False)
        Me.SplitContainer_Navigation.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_Navigation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_Navigation.ResumeLayout(False)
        CType(Me.dgvRation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
