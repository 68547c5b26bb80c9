Partial Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ColumnHeader1 As System.Windows.Forms.ColumnHeader
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoColumnReportForm))
        Me.cmUnion = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.合并计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.修改计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.btnMultExport = New System.Windows.Forms.Button()
        Me.btnOrder = New System.Windows.Forms.Button()
        Me.btnColumnSet = New System.Windows.Forms.Button()
        Me.chkShowZero = New System.Windows.Forms.CheckBox()
        Me.btnReportPreview_auto = New System.Windows.Forms.Button()
        Me.btnShowDetail = New System.Windows.Forms.Button()
        Me.btnImportPDF = New System.Windows.Forms.Button()
        Me.btnShowSetting_auto = New System.Windows.Forms.Button()
        Me.btnExportExcel_auto = New System.Windows.Forms.Button()
        Me.btnCheck_auto = New System.Windows.Forms.Button()
        Me.btnSetRule_auto = New System.Windows.Forms.Button()
        Me.btnColapseAll_auto = New System.Windows.Forms.Button()
        Me.btnApplyRule_auto = New System.Windows.Forms.Button()
        Me.btnExpandAll_auto = New System.Windows.Forms.Button()
        Me.btnDisplaySetting = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnGroupSettingsExtra = New System.Windows.Forms.Button()
        Me.BtnGroupSettings = New System.Windows.Forms.Button()
        Me.BtnSecondary = New System.Windows.Forms.Button()
        Me.BtnSetFloor = New System.Windows.Forms.Button()
        Me.BtnFirst = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnHeader63 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader64 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader65 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader66 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader67 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader86 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader87 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.SplitContainer_auto_all = New System.Windows.Forms.SplitContainer()
        Me.GroupBox_FBName_auto = New System.Windows.Forms.GroupBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.tvFBName_auto = New System.Windows.Forms.TreeView()
        Me.Panel_ExpandOrCollapse_auto = New System.Windows.Forms.Panel()
        Me.btnCollapse_auto = New System.Windows.Forms.Button()
        Me.btnExpand_auto = New System.Windows.Forms.Button()
        Me.GroupBox_FBFXQD_auto = New System.Windows.Forms.GroupBox()
        Me.tabControlFBFXQD_auto = New System.Windows.Forms.TabControl()
        Me.tabFBFXQD_auto = New System.Windows.Forms.TabPage()
        Me.SplitContainer_fbfxqdmx = New System.Windows.Forms.SplitContainer()
        Me.FloorTreeList = New DevExpress.XtraTreeList.TreeList()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FloorDetailTreeList = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn211 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn212 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn213 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnDetailCollapse = New System.Windows.Forms.Button()
        Me.btnDetailSpread = New System.Windows.Forms.Button()
        Me.ssFBFXQD_auto = New System.Windows.Forms.StatusStrip()
        Me.tlstatusFBFXQD_auto = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeList3 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn165 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn166 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn167 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn168 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn169 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn170 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn171 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn172 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn173 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn174 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tabCSQD_auto = New System.Windows.Forms.TabPage()
        Me.SplitContainer_csqdmx = New System.Windows.Forms.SplitContainer()
        Me.tlCSQD_auto = New DevExpress.XtraTreeList.TreeList()
        Me.btnCSCollapse = New System.Windows.Forms.Button()
        Me.btnCSExpend = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CsDetailTreeList = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.ssCSQD_auto = New System.Windows.Forms.StatusStrip()
        Me.tlstatusCSQD_auto = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.StatusStrip4 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeList5 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn183 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn184 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn185 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn186 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn187 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn188 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn189 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn190 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn191 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn192 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.StatusStrip5 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeList6 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn193 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn194 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn195 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn196 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn197 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn198 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn199 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.StatusStrip6 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeList7 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn200 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn201 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn202 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn203 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn204 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn205 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn206 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.cmUnion.SuspendLayout
        Me.Panel2.SuspendLayout
        Me.Panel14.SuspendLayout
        CType(Me.TreeList1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SplitContainer_auto_all,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer_auto_all.Panel1.SuspendLayout
        Me.SplitContainer_auto_all.Panel2.SuspendLayout
        Me.SplitContainer_auto_all.SuspendLayout
        Me.GroupBox_FBName_auto.SuspendLayout
        Me.Panel13.SuspendLayout
        Me.Panel_ExpandOrCollapse_auto.SuspendLayout
        Me.GroupBox_FBFXQD_auto.SuspendLayout
        Me.tabControlFBFXQD_auto.SuspendLayout
        Me.tabFBFXQD_auto.SuspendLayout
        CType(Me.SplitContainer_fbfxqdmx,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer_fbfxqdmx.Panel1.SuspendLayout
        Me.SplitContainer_fbfxqdmx.Panel2.SuspendLayout
        Me.SplitContainer_fbfxqdmx.SuspendLayout
        CType(Me.FloorTreeList,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox2.SuspendLayout
        CType(Me.FloorDetailTreeList,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ssFBFXQD_auto.SuspendLayout
        Me.TabPage2.SuspendLayout
        Me.StatusStrip2.SuspendLayout
        CType(Me.TreeList3,System.ComponentModel.ISupportInitialize).BeginInit
        Me.tabCSQD_auto.SuspendLayout
        CType(Me.SplitContainer_csqdmx,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer_csqdmx.Panel1.SuspendLayout
        Me.SplitContainer_csqdmx.Panel2.SuspendLayout
        Me.SplitContainer_csqdmx.SuspendLayout
        CType(Me.tlCSQD_auto,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox1.SuspendLayout
        CType(Me.CsDetailTreeList,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ssCSQD_auto.SuspendLayout
        Me.TabPage4.SuspendLayout
        Me.StatusStrip4.SuspendLayout
        CType(Me.TreeList5,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabPage5.SuspendLayout
        Me.StatusStrip5.SuspendLayout
        CType(Me.TreeList6,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabPage6.SuspendLayout
        Me.StatusStrip6.SuspendLayout
        CType(Me.TreeList7,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.BehaviorManager1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'ColumnHeader1
        '
        ColumnHeader1.Text = Global.StringResources.StringTable.GetString(58)
        '
        'cmUnion
        '
        Me.cmUnion.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.合并计算式ToolStripMenuItem, Me.删除计算式ToolStripMenuItem, Me.修改计算式ToolStripMenuItem})
        Me.cmUnion.Name = Global.StringResources.StringTable.GetString(66)
        Me.cmUnion.Size = New System.Drawing.Size(154, 70)
        '
        '合并计算式ToolStripMenuItem
        '
        Me.合并计算式ToolStripMenuItem.Name = Global.StringResources.StringTable.GetString(84)
        Me.合并计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.合并计算式ToolStripMenuItem.Text = Global.StringResources.StringTable.GetString(132)
        '
        '删除计算式ToolStripMenuItem
        '
        Me.删除计算式ToolStripMenuItem.Name = Global.StringResources.StringTable.GetString(146)
        Me.删除计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.删除计算式ToolStripMenuItem.Text = Global.StringResources.StringTable.GetString(194)
        '
        '修改计算式ToolStripMenuItem
        '
        Me.修改计算式ToolStripMenuItem.Name = Global.StringResources.StringTable.GetString(208)
        Me.修改计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.修改计算式ToolStripMenuItem.Text = Global.StringResources.StringTable.GetString(256)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject(Global.StringResources.StringTable.GetString(274)),System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, Global.StringResources.StringTable.GetString(322))
        Me.ImageList1.Images.SetKeyName(1, Global.StringResources.StringTable.GetString(350))
        Me.ImageList1.Images.SetKeyName(2, Global.StringResources.StringTable.GetString(378))
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Left _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Panel14)
        Me.Panel2.Controls.Add(Me.btnDisplaySetting)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.BtnGroupSettingsExtra)
        Me.Panel2.Controls.Add(Me.BtnGroupSettings)
        Me.Panel2.Controls.Add(Me.BtnSecondary)
        Me.Panel2.Controls.Add(Me.BtnSetFloor)
        Me.Panel2.Controls.Add(Me.BtnFirst)
        Me.Panel2.Controls.Add(Me.BtnClose)
        Me.Panel2.Location = New System.Drawing.Point(0, 1)
        Me.Panel2.Name = Global.StringResources.StringTable.GetString(406)
        Me.Panel2.Size = New System.Drawing.Size(1387, 31)
        Me.Panel2.TabIndex = 5
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.btnMultExport)
        Me.Panel14.Controls.Add(Me.btnOrder)
        Me.Panel14.Controls.Add(Me.btnColumnSet)
        Me.Panel14.Controls.Add(Me.chkShowZero)
        Me.Panel14.Controls.Add(Me.btnReportPreview_auto)
        Me.Panel14.Controls.Add(Me.btnShowDetail)
        Me.Panel14.Controls.Add(Me.btnImportPDF)
        Me.Panel14.Controls.Add(Me.btnShowSetting_auto)
        Me.Panel14.Controls.Add(Me.btnExportExcel_auto)
        Me.Panel14.Controls.Add(Me.btnCheck_auto)
        Me.Panel14.Controls.Add(Me.btnSetRule_auto)
        Me.Panel14.Controls.Add(Me.btnColapseAll_auto)
        Me.Panel14.Controls.Add(Me.btnApplyRule_auto)
        Me.Panel14.Controls.Add(Me.btnExpandAll_auto)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = Global.StringResources.StringTable.GetString(422)
        Me.Panel14.Size = New System.Drawing.Size(1387, 31)
        Me.Panel14.TabIndex = 37
        '
        'btnMultExport
        '
        Me.btnMultExport.Location = New System.Drawing.Point(698, 3)
        Me.btnMultExport.Name = Global.StringResources.StringTable.GetString(42186)
        Me.btnMultExport.Size = New System.Drawing.Size(96, 23)
        Me.btnMultExport.TabIndex = 35
        Me.btnMultExport.Text = Global.StringResources.StringTable.GetString(590)
        Me.btnMultExport.UseVisualStyleBackColor = true
        '
        'btnOrder
        '
        Me.btnOrder.Location = New System.Drawing.Point(1070, 3)
        Me.btnOrder.Name = Global.StringResources.StringTable.GetString(42216)
        Me.btnOrder.Size = New System.Drawing.Size(75, 23)
        Me.btnOrder.TabIndex = 34
        Me.btnOrder.Text = Global.StringResources.StringTable.GetString(6710)
        Me.btnOrder.UseVisualStyleBackColor = true
        Me.btnOrder.Visible = false
        '
        'btnColumnSet
        '
        Me.btnColumnSet.Location = New System.Drawing.Point(989, 3)
        Me.btnColumnSet.Name = Global.StringResources.StringTable.GetString(42236)
        Me.btnColumnSet.Size = New System.Drawing.Size(75, 23)
        Me.btnColumnSet.TabIndex = 33
        Me.btnColumnSet.Text = Global.StringResources.StringTable.GetString(29342)
        Me.btnColumnSet.UseVisualStyleBackColor = true
        Me.btnColumnSet.Visible = false
        '
        'chkShowZero
        '
        Me.chkShowZero.AutoSize = true
        Me.chkShowZero.Location = New System.Drawing.Point(881, 7)
        Me.chkShowZero.Name = Global.StringResources.StringTable.GetString(612)
        Me.chkShowZero.Size = New System.Drawing.Size(102, 16)
        Me.chkShowZero.TabIndex = 32
        Me.chkShowZero.Text = Global.StringResources.StringTable.GetString(638)
        Me.chkShowZero.UseVisualStyleBackColor = true
        '
        'btnReportPreview_auto
        '
        Me.btnReportPreview_auto.Location = New System.Drawing.Point(7, 3)
        Me.btnReportPreview_auto.Name = Global.StringResources.StringTable.GetString(740)
        Me.btnReportPreview_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnReportPreview_auto.TabIndex = 30
        Me.btnReportPreview_auto.Text = Global.StringResources.StringTable.GetString(786)
        Me.btnReportPreview_auto.UseVisualStyleBackColor = true
        '
        'btnShowDetail
        '
        Me.btnShowDetail.Location = New System.Drawing.Point(800, 3)
        Me.btnShowDetail.Name = Global.StringResources.StringTable.GetString(656)
        Me.btnShowDetail.Size = New System.Drawing.Size(75, 23)
        Me.btnShowDetail.TabIndex = 31
        Me.btnShowDetail.Text = Global.StringResources.StringTable.GetString(686)
        Me.btnShowDetail.UseVisualStyleBackColor = true
        '
        'btnImportPDF
        '
        Me.btnImportPDF.Location = New System.Drawing.Point(542, 3)
        Me.btnImportPDF.Name = Global.StringResources.StringTable.GetString(42264)
        Me.btnImportPDF.Size = New System.Drawing.Size(75, 23)
        Me.btnImportPDF.TabIndex = 31
        Me.btnImportPDF.Text = Global.StringResources.StringTable.GetString(726)
        Me.btnImportPDF.UseVisualStyleBackColor = true
        '
        'btnShowSetting_auto
        '
        Me.btnShowSetting_auto.Location = New System.Drawing.Point(1225, 3)
        Me.btnShowSetting_auto.Name = Global.StringResources.StringTable.GetString(798)
        Me.btnShowSetting_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnShowSetting_auto.TabIndex = 31
        Me.btnShowSetting_auto.Text = Global.StringResources.StringTable.GetString(840)
        Me.btnShowSetting_auto.UseVisualStyleBackColor = true
        Me.btnShowSetting_auto.Visible = false
        '
        'btnExportExcel_auto
        '
        Me.btnExportExcel_auto.Location = New System.Drawing.Point(623, 3)
        Me.btnExportExcel_auto.Name = Global.StringResources.StringTable.GetString(852)
        Me.btnExportExcel_auto.Size = New System.Drawing.Size(69, 23)
        Me.btnExportExcel_auto.TabIndex = 29
        Me.btnExportExcel_auto.Text = Global.StringResources.StringTable.GetString(894)
        Me.btnExportExcel_auto.UseVisualStyleBackColor = true
        '
        'btnCheck_auto
        '
        Me.btnCheck_auto.Location = New System.Drawing.Point(461, 3)
        Me.btnCheck_auto.Name = Global.StringResources.StringTable.GetString(912)
        Me.btnCheck_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCheck_auto.TabIndex = 4
        Me.btnCheck_auto.Text = Global.StringResources.StringTable.GetString(942)
        Me.btnCheck_auto.UseVisualStyleBackColor = true
        '
        'btnSetRule_auto
        '
        Me.btnSetRule_auto.Location = New System.Drawing.Point(88, 3)
        Me.btnSetRule_auto.Name = Global.StringResources.StringTable.GetString(954)
        Me.btnSetRule_auto.Size = New System.Drawing.Size(106, 23)
        Me.btnSetRule_auto.TabIndex = 0
        Me.btnSetRule_auto.Text = Global.StringResources.StringTable.GetString(988)
        Me.btnSetRule_auto.UseVisualStyleBackColor = true
        '
        'btnColapseAll_auto
        '
        Me.btnColapseAll_auto.Location = New System.Drawing.Point(380, 3)
        Me.btnColapseAll_auto.Name = Global.StringResources.StringTable.GetString(1006)
        Me.btnColapseAll_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnColapseAll_auto.TabIndex = 3
        Me.btnColapseAll_auto.Text = Global.StringResources.StringTable.GetString(1046)
        Me.btnColapseAll_auto.UseVisualStyleBackColor = true
        '
        'btnApplyRule_auto
        '
        Me.btnApplyRule_auto.Location = New System.Drawing.Point(200, 3)
        Me.btnApplyRule_auto.Name = Global.StringResources.StringTable.GetString(1058)
        Me.btnApplyRule_auto.Size = New System.Drawing.Size(93, 23)
        Me.btnApplyRule_auto.TabIndex = 1
        Me.btnApplyRule_auto.Text = Global.StringResources.StringTable.GetString(1096)
        Me.btnApplyRule_auto.UseVisualStyleBackColor = true
        '
        'btnExpandAll_auto
        '
        Me.btnExpandAll_auto.Location = New System.Drawing.Point(299, 3)
        Me.btnExpandAll_auto.Name = Global.StringResources.StringTable.GetString(1112)
        Me.btnExpandAll_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpandAll_auto.TabIndex = 2
        Me.btnExpandAll_auto.Text = Global.StringResources.StringTable.GetString(1150)
        Me.btnExpandAll_auto.UseVisualStyleBackColor = true
        '
        'btnDisplaySetting
        '
        Me.btnDisplaySetting.Location = New System.Drawing.Point(800, 4)
        Me.btnDisplaySetting.Name = Global.StringResources.StringTable.GetString(1282)
        Me.btnDisplaySetting.Size = New System.Drawing.Size(69, 23)
        Me.btnDisplaySetting.TabIndex = 31
        Me.btnDisplaySetting.Text = Global.StringResources.StringTable.GetString(1320)
        Me.btnDisplaySetting.UseVisualStyleBackColor = true
        Me.btnDisplaySetting.Visible = false
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = true
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(1213, 10)
        Me.Label1.Name = Global.StringResources.StringTable.GetString(1332)
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = Global.StringResources.StringTable.GetString(1348)
        Me.Label1.Visible = false
        '
        'BtnGroupSettingsExtra
        '
        Me.BtnGroupSettingsExtra.Location = New System.Drawing.Point(1039, 3)
        Me.BtnGroupSettingsExtra.Name = Global.StringResources.StringTable.GetString(1368)
        Me.BtnGroupSettingsExtra.Size = New System.Drawing.Size(78, 23)
        Me.BtnGroupSettingsExtra.TabIndex = 26
        Me.BtnGroupSettingsExtra.Text = Global.StringResources.StringTable.GetString(1386)
        Me.BtnGroupSettingsExtra.UseVisualStyleBackColor = true
        Me.BtnGroupSettingsExtra.Visible = false
        '
        'BtnGroupSettings
        '
        Me.BtnGroupSettings.Location = New System.Drawing.Point(875, 4)
        Me.BtnGroupSettings.Name = Global.StringResources.StringTable.GetString(1402)
        Me.BtnGroupSettings.Size = New System.Drawing.Size(83, 23)
        Me.BtnGroupSettings.TabIndex = 26
        Me.BtnGroupSettings.Text = Global.StringResources.StringTable.GetString(1416)
        Me.BtnGroupSettings.UseVisualStyleBackColor = true
        Me.BtnGroupSettings.Visible = false
        '
        'BtnSecondary
        '
        Me.BtnSecondary.Location = New System.Drawing.Point(627, 4)
        Me.BtnSecondary.Name = Global.StringResources.StringTable.GetString(1432)
        Me.BtnSecondary.Size = New System.Drawing.Size(69, 23)
        Me.BtnSecondary.TabIndex = 26
        Me.BtnSecondary.Text = Global.StringResources.StringTable.GetString(1446)
        Me.BtnSecondary.UseVisualStyleBackColor = true
        Me.BtnSecondary.Visible = false
        '
        'BtnSetFloor
        '
        Me.BtnSetFloor.Location = New System.Drawing.Point(559, 4)
        Me.BtnSetFloor.Name = Global.StringResources.StringTable.GetString(1458)
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.Text = Global.StringResources.StringTable.GetString(840)
        Me.BtnSetFloor.UseVisualStyleBackColor = true
        Me.BtnSetFloor.Visible = false
        '
        'BtnFirst
        '
        Me.BtnFirst.Location = New System.Drawing.Point(490, 3)
        Me.BtnFirst.Name = Global.StringResources.StringTable.GetString(1484)
        Me.BtnFirst.Size = New System.Drawing.Size(65, 25)
        Me.BtnFirst.TabIndex = 22
        Me.BtnFirst.Text = Global.StringResources.StringTable.GetString(1504)
        Me.BtnFirst.UseVisualStyleBackColor = true
        Me.BtnFirst.Visible = false
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1320, 3)
        Me.BtnClose.Name = Global.StringResources.StringTable.GetString(1556)
        Me.BtnClose.Size = New System.Drawing.Size(64, 23)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = Global.StringResources.StringTable.GetString(1576)
        Me.BtnClose.UseVisualStyleBackColor = true
        Me.BtnClose.Visible = false
        '
        'ColumnHeader63
        '
        Me.ColumnHeader63.Text = Global.StringResources.StringTable.GetString(58)
        Me.ColumnHeader63.Width = 100
        '
        'ColumnHeader64
        '
        Me.ColumnHeader64.Text = Global.StringResources.StringTable.GetString(1668)
        Me.ColumnHeader64.Width = 150
        '
        'ColumnHeader65
        '
        Me.ColumnHeader65.Text = Global.StringResources.StringTable.GetString(1680)
        Me.ColumnHeader65.Width = 150
        '
        'ColumnHeader66
        '
        Me.ColumnHeader66.Text = Global.StringResources.StringTable.GetString(1692)
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = Global.StringResources.StringTable.GetString(1700)
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = Global.StringResources.StringTable.GetString(1710)
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = Global.StringResources.StringTable.GetString(1728)
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader86
        '
        Me.ColumnHeader86.Text = Global.StringResources.StringTable.GetString(1744)
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        '
        'ColumnHeader87
        '
        Me.ColumnHeader87.Text = Global.StringResources.StringTable.GetString(1752)
        Me.ColumnHeader87.Width = 300
        '
        'TreeList1
        '
        Me.TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Name = Global.StringResources.StringTable.GetString(1760)
        Me.TreeList1.Size = New System.Drawing.Size(1050, 499)
        Me.TreeList1.TabIndex = 2
        Me.TreeList1.TreeLevelWidth = 12
        '
        'SplitContainer_auto_all
        '
        Me.SplitContainer_auto_all.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SplitContainer_auto_all.Location = New System.Drawing.Point(0, 33)
        Me.SplitContainer_auto_all.Name = Global.StringResources.StringTable.GetString(11962)
        '
        'SplitContainer_auto_all.Panel1
        '
        Me.SplitContainer_auto_all.Panel1.Controls.Add(Me.GroupBox_FBName_auto)
        '
        'SplitContainer_auto_all.Panel2
        '
        Me.SplitContainer_auto_all.Panel2.Controls.Add(Me.GroupBox_FBFXQD_auto)
        Me.SplitContainer_auto_all.Size = New System.Drawing.Size(1387, 573)
        Me.SplitContainer_auto_all.SplitterDistance = 220
        Me.SplitContainer_auto_all.TabIndex = 6
        '
        'GroupBox_FBName_auto
        '
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel13)
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel_ExpandOrCollapse_auto)
        Me.GroupBox_FBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBName_auto.Name = Global.StringResources.StringTable.GetString(12012)
        Me.GroupBox_FBName_auto.Size = New System.Drawing.Size(220, 573)
        Me.GroupBox_FBName_auto.TabIndex = 0
        Me.GroupBox_FBName_auto.TabStop = false
        Me.GroupBox_FBName_auto.Text = Global.StringResources.StringTable.GetString(12056)
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Panel13.Controls.Add(Me.tvFBName_auto)
        Me.Panel13.Location = New System.Drawing.Point(7, 20)
        Me.Panel13.Name = Global.StringResources.StringTable.GetString(12068)
        Me.Panel13.Size = New System.Drawing.Size(209, 513)
        Me.Panel13.TabIndex = 1
        '
        'tvFBName_auto
        '
        Me.tvFBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFBName_auto.ItemHeight = 20
        Me.tvFBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.tvFBName_auto.Name = Global.StringResources.StringTable.GetString(12086)
        Me.tvFBName_auto.Size = New System.Drawing.Size(209, 513)
        Me.tvFBName_auto.TabIndex = 0
        '
        'Panel_ExpandOrCollapse_auto
        '
        Me.Panel_ExpandOrCollapse_auto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnCollapse_auto)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnExpand_auto)
        Me.Panel_ExpandOrCollapse_auto.Location = New System.Drawing.Point(1, 536)
        Me.Panel_ExpandOrCollapse_auto.Name = Global.StringResources.StringTable.GetString(12116)
        Me.Panel_ExpandOrCollapse_auto.Size = New System.Drawing.Size(217, 34)
        Me.Panel_ExpandOrCollapse_auto.TabIndex = 0
        '
        'btnCollapse_auto
        '
        Me.btnCollapse_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnCollapse_auto.Location = New System.Drawing.Point(109, 5)
        Me.btnCollapse_auto.Name = Global.StringResources.StringTable.GetString(12174)
        Me.btnCollapse_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapse_auto.TabIndex = 2
        Me.btnCollapse_auto.Text = Global.StringResources.StringTable.GetString(12210)
        Me.btnCollapse_auto.UseVisualStyleBackColor = true
        '
        'btnExpand_auto
        '
        Me.btnExpand_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnExpand_auto.Location = New System.Drawing.Point(28, 5)
        Me.btnExpand_auto.Name = Global.StringResources.StringTable.GetString(12220)
        Me.btnExpand_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand_auto.TabIndex = 1
        Me.btnExpand_auto.Text = Global.StringResources.StringTable.GetString(12252)
        Me.btnExpand_auto.UseVisualStyleBackColor = true
        '
        'GroupBox_FBFXQD_auto
        '
        Me.GroupBox_FBFXQD_auto.Controls.Add(Me.tabControlFBFXQD_auto)
        Me.GroupBox_FBFXQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBFXQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBFXQD_auto.Name = Global.StringResources.StringTable.GetString(12262)
        Me.GroupBox_FBFXQD_auto.Size = New System.Drawing.Size(1163, 573)
        Me.GroupBox_FBFXQD_auto.TabIndex = 0
        Me.GroupBox_FBFXQD_auto.TabStop = false
        Me.GroupBox_FBFXQD_auto.Text = Global.StringResources.StringTable.GetString(8596)
        '
        'tabControlFBFXQD_auto
        '
        Me.tabControlFBFXQD_auto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabFBFXQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage2)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabCSQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage4)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage5)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage6)
        Me.tabControlFBFXQD_auto.Location = New System.Drawing.Point(3, 20)
        Me.tabControlFBFXQD_auto.Name = Global.StringResources.StringTable.GetString(12306)
        Me.tabControlFBFXQD_auto.SelectedIndex = 0
        Me.tabControlFBFXQD_auto.Size = New System.Drawing.Size(1159, 550)
        Me.tabControlFBFXQD_auto.TabIndex = 32
        '
        'tabFBFXQD_auto
        '
        Me.tabFBFXQD_auto.Controls.Add(Me.SplitContainer_fbfxqdmx)
        Me.tabFBFXQD_auto.Controls.Add(Me.ssFBFXQD_auto)
        Me.tabFBFXQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabFBFXQD_auto.Name = Global.StringResources.StringTable.GetString(12352)
        Me.tabFBFXQD_auto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFBFXQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabFBFXQD_auto.TabIndex = 0
        Me.tabFBFXQD_auto.Text = Global.StringResources.StringTable.GetString(8596)
        Me.tabFBFXQD_auto.UseVisualStyleBackColor = true
        '
        'SplitContainer_fbfxqdmx
        '
        Me.SplitContainer_fbfxqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_fbfxqdmx.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer_fbfxqdmx.Name = Global.StringResources.StringTable.GetString(12384)
        '
        'SplitContainer_fbfxqdmx.Panel1
        '
        Me.SplitContainer_fbfxqdmx.Panel1.Controls.Add(Me.FloorTreeList)
        '
        'SplitContainer_fbfxqdmx.Panel2
        '
        Me.SplitContainer_fbfxqdmx.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer_fbfxqdmx.Panel2.Controls.Add(Me.btnDetailCollapse)
        Me.SplitContainer_fbfxqdmx.Panel2.Controls.Add(Me.btnDetailSpread)
        Me.SplitContainer_fbfxqdmx.Size = New System.Drawing.Size(1145, 518)
        Me.SplitContainer_fbfxqdmx.SplitterDistance = 895
        Me.SplitContainer_fbfxqdmx.TabIndex = 8
        '
        'FloorTreeList
        '
        Me.FloorTreeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.FloorTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FloorTreeList.Location = New System.Drawing.Point(0, 0)
        Me.FloorTreeList.Name = Global.StringResources.StringTable.GetString(12434)
        Me.FloorTreeList.Size = New System.Drawing.Size(895, 518)
        Me.FloorTreeList.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.FloorDetailTreeList)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = Global.StringResources.StringTable.GetString(26236)
        Me.GroupBox2.Size = New System.Drawing.Size(239, 482)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = Global.StringResources.StringTable.GetString(42292)
        '
        'FloorDetailTreeList
        '
        Me.FloorDetailTreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn211, Me.TreeListColumn212, Me.TreeListColumn213})
        Me.FloorDetailTreeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.FloorDetailTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FloorDetailTreeList.Location = New System.Drawing.Point(3, 17)
        Me.FloorDetailTreeList.Name = Global.StringResources.StringTable.GetString(13228)
        Me.FloorDetailTreeList.Size = New System.Drawing.Size(233, 462)
        Me.FloorDetailTreeList.TabIndex = 0
        '
        'TreeListColumn211
        '
        Me.TreeListColumn211.Caption = Global.StringResources.StringTable.GetString(13252)
        Me.TreeListColumn211.FieldName = Global.StringResources.StringTable.GetString(13252)
        Me.TreeListColumn211.Name = Global.StringResources.StringTable.GetString(13270)
        Me.TreeListColumn211.OptionsColumn.AllowEdit = false
        Me.TreeListColumn211.Visible = true
        Me.TreeListColumn211.VisibleIndex = 0
        '
        'TreeListColumn212
        '
        Me.TreeListColumn212.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn212.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn212.Name = Global.StringResources.StringTable.GetString(13308)
        Me.TreeListColumn212.OptionsColumn.AllowEdit = false
        Me.TreeListColumn212.Visible = true
        Me.TreeListColumn212.VisibleIndex = 1
        '
        'TreeListColumn213
        '
        Me.TreeListColumn213.Caption = Global.StringResources.StringTable.GetString(42330)
        Me.TreeListColumn213.FieldName = Global.StringResources.StringTable.GetString(42330)
        Me.TreeListColumn213.Name = Global.StringResources.StringTable.GetString(13358)
        '
        'btnDetailCollapse
        '
        Me.btnDetailCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnDetailCollapse.Location = New System.Drawing.Point(126, 491)
        Me.btnDetailCollapse.Name = Global.StringResources.StringTable.GetString(42338)
        Me.btnDetailCollapse.Size = New System.Drawing.Size(75, 23)
        Me.btnDetailCollapse.TabIndex = 31
        Me.btnDetailCollapse.Text = Global.StringResources.StringTable.GetString(42376)
        Me.btnDetailCollapse.UseVisualStyleBackColor = true
        '
        'btnDetailSpread
        '
        Me.btnDetailSpread.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnDetailSpread.Location = New System.Drawing.Point(45, 491)
        Me.btnDetailSpread.Name = Global.StringResources.StringTable.GetString(42384)
        Me.btnDetailSpread.Size = New System.Drawing.Size(75, 23)
        Me.btnDetailSpread.TabIndex = 31
        Me.btnDetailSpread.Text = Global.StringResources.StringTable.GetString(42418)
        Me.btnDetailSpread.UseVisualStyleBackColor = true
        '
        'ssFBFXQD_auto
        '
        Me.ssFBFXQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFBFXQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusFBFXQD_auto})
        Me.ssFBFXQD_auto.Location = New System.Drawing.Point(3, 499)
        Me.ssFBFXQD_auto.Name = Global.StringResources.StringTable.GetString(13476)
        Me.ssFBFXQD_auto.Size = New System.Drawing.Size(1145, 22)
        Me.ssFBFXQD_auto.TabIndex = 7
        Me.ssFBFXQD_auto.Text = Global.StringResources.StringTable.GetString(2202)
        Me.ssFBFXQD_auto.Visible = false
        '
        'tlstatusFBFXQD_auto
        '
        Me.tlstatusFBFXQD_auto.Name = Global.StringResources.StringTable.GetString(13506)
        Me.tlstatusFBFXQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.StatusStrip2)
        Me.TabPage2.Controls.Add(Me.TreeList3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = Global.StringResources.StringTable.GetString(13548)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = Global.StringResources.StringTable.GetString(4164)
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 499)
        Me.StatusStrip2.Name = Global.StringResources.StringTable.GetString(13568)
        Me.StatusStrip2.Size = New System.Drawing.Size(1145, 22)
        Me.StatusStrip2.TabIndex = 8
        Me.StatusStrip2.Text = Global.StringResources.StringTable.GetString(2202)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = Global.StringResources.StringTable.GetString(13596)
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList3
        '
        Me.TreeList3.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn165, Me.TreeListColumn166, Me.TreeListColumn167, Me.TreeListColumn168, Me.TreeListColumn169, Me.TreeListColumn170, Me.TreeListColumn171, Me.TreeListColumn172, Me.TreeListColumn173, Me.TreeListColumn174})
        Me.TreeList3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList3.Location = New System.Drawing.Point(3, 3)
        Me.TreeList3.Name = Global.StringResources.StringTable.GetString(13642)
        Me.TreeList3.Size = New System.Drawing.Size(1145, 518)
        Me.TreeList3.TabIndex = 5
        '
        'TreeListColumn165
        '
        Me.TreeListColumn165.Caption = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn165.FieldName = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn165.Name = Global.StringResources.StringTable.GetString(13664)
        Me.TreeListColumn165.OptionsColumn.AllowEdit = false
        Me.TreeListColumn165.OptionsColumn.AllowSort = false
        Me.TreeListColumn165.OptionsColumn.FixedWidth = true
        Me.TreeListColumn165.OptionsColumn.ReadOnly = true
        Me.TreeListColumn165.Visible = true
        Me.TreeListColumn165.VisibleIndex = 0
        Me.TreeListColumn165.Width = 60
        '
        'TreeListColumn166
        '
        Me.TreeListColumn166.Caption = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn166.FieldName = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn166.Name = Global.StringResources.StringTable.GetString(13702)
        Me.TreeListColumn166.OptionsColumn.AllowEdit = false
        Me.TreeListColumn166.OptionsColumn.AllowSort = false
        Me.TreeListColumn166.OptionsColumn.FixedWidth = true
        Me.TreeListColumn166.OptionsColumn.ReadOnly = true
        Me.TreeListColumn166.Visible = true
        Me.TreeListColumn166.VisibleIndex = 1
        Me.TreeListColumn166.Width = 150
        '
        'TreeListColumn167
        '
        Me.TreeListColumn167.Caption = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn167.FieldName = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn167.Name = Global.StringResources.StringTable.GetString(13740)
        Me.TreeListColumn167.OptionsColumn.AllowEdit = false
        Me.TreeListColumn167.OptionsColumn.AllowSort = false
        Me.TreeListColumn167.OptionsColumn.FixedWidth = true
        Me.TreeListColumn167.OptionsColumn.ReadOnly = true
        Me.TreeListColumn167.Visible = true
        Me.TreeListColumn167.VisibleIndex = 2
        Me.TreeListColumn167.Width = 150
        '
        'TreeListColumn168
        '
        Me.TreeListColumn168.Caption = Global.StringResources.StringTable.GetString(3954)
        Me.TreeListColumn168.FieldName = Global.StringResources.StringTable.GetString(3954)
        Me.TreeListColumn168.Name = Global.StringResources.StringTable.GetString(13778)
        Me.TreeListColumn168.OptionsColumn.AllowEdit = false
        Me.TreeListColumn168.OptionsColumn.AllowSort = false
        Me.TreeListColumn168.OptionsColumn.FixedWidth = true
        Me.TreeListColumn168.OptionsColumn.ReadOnly = true
        Me.TreeListColumn168.Visible = true
        Me.TreeListColumn168.VisibleIndex = 3
        Me.TreeListColumn168.Width = 546
        '
        'TreeListColumn169
        '
        Me.TreeListColumn169.Caption = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn169.FieldName = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn169.Name = Global.StringResources.StringTable.GetString(13816)
        Me.TreeListColumn169.OptionsColumn.AllowEdit = false
        Me.TreeListColumn169.OptionsColumn.AllowSort = false
        Me.TreeListColumn169.OptionsColumn.FixedWidth = true
        Me.TreeListColumn169.OptionsColumn.ReadOnly = true
        Me.TreeListColumn169.Visible = true
        Me.TreeListColumn169.VisibleIndex = 4
        Me.TreeListColumn169.Width = 93
        '
        'TreeListColumn170
        '
        Me.TreeListColumn170.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn170.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn170.Name = Global.StringResources.StringTable.GetString(13854)
        Me.TreeListColumn170.OptionsColumn.AllowEdit = false
        Me.TreeListColumn170.OptionsColumn.AllowSort = false
        Me.TreeListColumn170.OptionsColumn.ReadOnly = true
        Me.TreeListColumn170.Visible = true
        Me.TreeListColumn170.VisibleIndex = 5
        Me.TreeListColumn170.Width = 163
        '
        'TreeListColumn171
        '
        Me.TreeListColumn171.Caption = Global.StringResources.StringTable.GetString(4504)
        Me.TreeListColumn171.FieldName = Global.StringResources.StringTable.GetString(4504)
        Me.TreeListColumn171.Name = Global.StringResources.StringTable.GetString(13892)
        '
        'TreeListColumn172
        '
        Me.TreeListColumn172.Caption = Global.StringResources.StringTable.GetString(4540)
        Me.TreeListColumn172.FieldName = Global.StringResources.StringTable.GetString(4540)
        Me.TreeListColumn172.Name = Global.StringResources.StringTable.GetString(13930)
        '
        'TreeListColumn173
        '
        Me.TreeListColumn173.Caption = Global.StringResources.StringTable.GetString(4578)
        Me.TreeListColumn173.FieldName = Global.StringResources.StringTable.GetString(4578)
        Me.TreeListColumn173.Name = Global.StringResources.StringTable.GetString(13968)
        Me.TreeListColumn173.OptionsColumn.AllowEdit = false
        Me.TreeListColumn173.OptionsColumn.AllowMove = false
        Me.TreeListColumn173.OptionsColumn.AllowSort = false
        Me.TreeListColumn173.OptionsColumn.ReadOnly = true
        Me.TreeListColumn173.Width = 162
        '
        'TreeListColumn174
        '
        Me.TreeListColumn174.Caption = Global.StringResources.StringTable.GetString(4624)
        Me.TreeListColumn174.FieldName = Global.StringResources.StringTable.GetString(4624)
        Me.TreeListColumn174.Name = Global.StringResources.StringTable.GetString(14006)
        Me.TreeListColumn174.OptionsColumn.AllowEdit = false
        Me.TreeListColumn174.OptionsColumn.AllowMove = false
        Me.TreeListColumn174.OptionsColumn.AllowSort = false
        Me.TreeListColumn174.OptionsColumn.ReadOnly = true
        Me.TreeListColumn174.Width = 162
        '
        'tabCSQD_auto
        '
        Me.tabCSQD_auto.Controls.Add(Me.SplitContainer_csqdmx)
        Me.tabCSQD_auto.Controls.Add(Me.ssCSQD_auto)
        Me.tabCSQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabCSQD_auto.Name = Global.StringResources.StringTable.GetString(14044)
        Me.tabCSQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabCSQD_auto.TabIndex = 2
        Me.tabCSQD_auto.Text = Global.StringResources.StringTable.GetString(3612)
        Me.tabCSQD_auto.UseVisualStyleBackColor = true
        '
        'SplitContainer_csqdmx
        '
        Me.SplitContainer_csqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_csqdmx.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_csqdmx.Name = Global.StringResources.StringTable.GetString(14072)
        '
        'SplitContainer_csqdmx.Panel1
        '
        Me.SplitContainer_csqdmx.Panel1.Controls.Add(Me.tlCSQD_auto)
        '
        'SplitContainer_csqdmx.Panel2
        '
        Me.SplitContainer_csqdmx.Panel2.Controls.Add(Me.btnCSCollapse)
        Me.SplitContainer_csqdmx.Panel2.Controls.Add(Me.btnCSExpend)
        Me.SplitContainer_csqdmx.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer_csqdmx.Size = New System.Drawing.Size(1151, 524)
        Me.SplitContainer_csqdmx.SplitterDistance = 902
        Me.SplitContainer_csqdmx.TabIndex = 9
        '
        'tlCSQD_auto
        '
        Me.tlCSQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCSQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCSQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.tlCSQD_auto.Name = Global.StringResources.StringTable.GetString(14118)
        Me.tlCSQD_auto.Size = New System.Drawing.Size(902, 524)
        Me.tlCSQD_auto.TabIndex = 4
        '
        'btnCSCollapse
        '
        Me.btnCSCollapse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnCSCollapse.Location = New System.Drawing.Point(137, 494)
        Me.btnCSCollapse.Name = Global.StringResources.StringTable.GetString(42426)
        Me.btnCSCollapse.Size = New System.Drawing.Size(75, 23)
        Me.btnCSCollapse.TabIndex = 33
        Me.btnCSCollapse.Text = Global.StringResources.StringTable.GetString(42376)
        Me.btnCSCollapse.UseVisualStyleBackColor = true
        '
        'btnCSExpend
        '
        Me.btnCSExpend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnCSExpend.Location = New System.Drawing.Point(41, 494)
        Me.btnCSExpend.Name = Global.StringResources.StringTable.GetString(42456)
        Me.btnCSExpend.Size = New System.Drawing.Size(75, 23)
        Me.btnCSExpend.TabIndex = 32
        Me.btnCSExpend.Text = Global.StringResources.StringTable.GetString(42418)
        Me.btnCSExpend.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CsDetailTreeList)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = Global.StringResources.StringTable.GetString(2078)
        Me.GroupBox1.Size = New System.Drawing.Size(233, 482)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = Global.StringResources.StringTable.GetString(42292)
        '
        'CsDetailTreeList
        '
        Me.CsDetailTreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3})
        Me.CsDetailTreeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.CsDetailTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CsDetailTreeList.Location = New System.Drawing.Point(3, 17)
        Me.CsDetailTreeList.Name = Global.StringResources.StringTable.GetString(14744)
        Me.CsDetailTreeList.Size = New System.Drawing.Size(227, 462)
        Me.CsDetailTreeList.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = Global.StringResources.StringTable.GetString(13252)
        Me.TreeListColumn1.FieldName = Global.StringResources.StringTable.GetString(13252)
        Me.TreeListColumn1.Name = Global.StringResources.StringTable.GetString(10860)
        Me.TreeListColumn1.OptionsColumn.AllowEdit = false
        Me.TreeListColumn1.Visible = true
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn2.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn2.Name = Global.StringResources.StringTable.GetString(10894)
        Me.TreeListColumn2.OptionsColumn.AllowEdit = false
        Me.TreeListColumn2.Visible = true
        Me.TreeListColumn2.VisibleIndex = 1
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = Global.StringResources.StringTable.GetString(42330)
        Me.TreeListColumn3.FieldName = Global.StringResources.StringTable.GetString(42330)
        Me.TreeListColumn3.Name = Global.StringResources.StringTable.GetString(10928)
        '
        'ssCSQD_auto
        '
        Me.ssCSQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCSQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusCSQD_auto})
        Me.ssCSQD_auto.Location = New System.Drawing.Point(0, 502)
        Me.ssCSQD_auto.Name = Global.StringResources.StringTable.GetString(14982)
        Me.ssCSQD_auto.Size = New System.Drawing.Size(1151, 22)
        Me.ssCSQD_auto.TabIndex = 8
        Me.ssCSQD_auto.Text = Global.StringResources.StringTable.GetString(2202)
        Me.ssCSQD_auto.Visible = false
        '
        'tlstatusCSQD_auto
        '
        Me.tlstatusCSQD_auto.Name = Global.StringResources.StringTable.GetString(15008)
        Me.tlstatusCSQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StatusStrip4)
        Me.TabPage4.Controls.Add(Me.TreeList5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = Global.StringResources.StringTable.GetString(15046)
        Me.TabPage4.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = Global.StringResources.StringTable.GetString(5118)
        Me.TabPage4.UseVisualStyleBackColor = true
        '
        'StatusStrip4
        '
        Me.StatusStrip4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip4.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip4.Name = Global.StringResources.StringTable.GetString(15066)
        Me.StatusStrip4.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip4.TabIndex = 8
        Me.StatusStrip4.Text = Global.StringResources.StringTable.GetString(2202)
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = Global.StringResources.StringTable.GetString(15094)
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList5
        '
        Me.TreeList5.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn183, Me.TreeListColumn184, Me.TreeListColumn185, Me.TreeListColumn186, Me.TreeListColumn187, Me.TreeListColumn188, Me.TreeListColumn189, Me.TreeListColumn190, Me.TreeListColumn191, Me.TreeListColumn192})
        Me.TreeList5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList5.Location = New System.Drawing.Point(0, 0)
        Me.TreeList5.Name = Global.StringResources.StringTable.GetString(15140)
        Me.TreeList5.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList5.TabIndex = 5
        '
        'TreeListColumn183
        '
        Me.TreeListColumn183.Caption = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn183.FieldName = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn183.Name = Global.StringResources.StringTable.GetString(15162)
        Me.TreeListColumn183.OptionsColumn.AllowEdit = false
        Me.TreeListColumn183.OptionsColumn.AllowSort = false
        Me.TreeListColumn183.OptionsColumn.FixedWidth = true
        Me.TreeListColumn183.OptionsColumn.ReadOnly = true
        Me.TreeListColumn183.Visible = true
        Me.TreeListColumn183.VisibleIndex = 0
        Me.TreeListColumn183.Width = 60
        '
        'TreeListColumn184
        '
        Me.TreeListColumn184.Caption = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn184.FieldName = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn184.Name = Global.StringResources.StringTable.GetString(15200)
        Me.TreeListColumn184.OptionsColumn.AllowEdit = false
        Me.TreeListColumn184.OptionsColumn.AllowSort = false
        Me.TreeListColumn184.OptionsColumn.FixedWidth = true
        Me.TreeListColumn184.OptionsColumn.ReadOnly = true
        Me.TreeListColumn184.Visible = true
        Me.TreeListColumn184.VisibleIndex = 1
        Me.TreeListColumn184.Width = 150
        '
        'TreeListColumn185
        '
        Me.TreeListColumn185.Caption = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn185.FieldName = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn185.Name = Global.StringResources.StringTable.GetString(15238)
        Me.TreeListColumn185.OptionsColumn.AllowEdit = false
        Me.TreeListColumn185.OptionsColumn.AllowSort = false
        Me.TreeListColumn185.OptionsColumn.FixedWidth = true
        Me.TreeListColumn185.OptionsColumn.ReadOnly = true
        Me.TreeListColumn185.Visible = true
        Me.TreeListColumn185.VisibleIndex = 2
        Me.TreeListColumn185.Width = 197
        '
        'TreeListColumn186
        '
        Me.TreeListColumn186.Caption = Global.StringResources.StringTable.GetString(3954)
        Me.TreeListColumn186.FieldName = Global.StringResources.StringTable.GetString(3954)
        Me.TreeListColumn186.Name = Global.StringResources.StringTable.GetString(15276)
        Me.TreeListColumn186.OptionsColumn.AllowEdit = false
        Me.TreeListColumn186.OptionsColumn.AllowSort = false
        Me.TreeListColumn186.OptionsColumn.FixedWidth = true
        Me.TreeListColumn186.OptionsColumn.ReadOnly = true
        Me.TreeListColumn186.Visible = true
        Me.TreeListColumn186.VisibleIndex = 3
        Me.TreeListColumn186.Width = 431
        '
        'TreeListColumn187
        '
        Me.TreeListColumn187.Caption = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn187.FieldName = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn187.Name = Global.StringResources.StringTable.GetString(15314)
        Me.TreeListColumn187.OptionsColumn.AllowEdit = false
        Me.TreeListColumn187.OptionsColumn.AllowSort = false
        Me.TreeListColumn187.OptionsColumn.FixedWidth = true
        Me.TreeListColumn187.OptionsColumn.ReadOnly = true
        Me.TreeListColumn187.Visible = true
        Me.TreeListColumn187.VisibleIndex = 4
        Me.TreeListColumn187.Width = 123
        '
        'TreeListColumn188
        '
        Me.TreeListColumn188.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn188.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn188.Name = Global.StringResources.StringTable.GetString(15352)
        Me.TreeListColumn188.OptionsColumn.AllowEdit = false
        Me.TreeListColumn188.OptionsColumn.AllowSort = false
        Me.TreeListColumn188.OptionsColumn.ReadOnly = true
        Me.TreeListColumn188.Visible = true
        Me.TreeListColumn188.VisibleIndex = 5
        Me.TreeListColumn188.Width = 178
        '
        'TreeListColumn189
        '
        Me.TreeListColumn189.Caption = Global.StringResources.StringTable.GetString(5466)
        Me.TreeListColumn189.FieldName = Global.StringResources.StringTable.GetString(5466)
        Me.TreeListColumn189.Name = Global.StringResources.StringTable.GetString(15390)
        '
        'TreeListColumn190
        '
        Me.TreeListColumn190.Caption = Global.StringResources.StringTable.GetString(5504)
        Me.TreeListColumn190.FieldName = Global.StringResources.StringTable.GetString(5504)
        Me.TreeListColumn190.Name = Global.StringResources.StringTable.GetString(15428)
        '
        'TreeListColumn191
        '
        Me.TreeListColumn191.Caption = Global.StringResources.StringTable.GetString(4578)
        Me.TreeListColumn191.FieldName = Global.StringResources.StringTable.GetString(4578)
        Me.TreeListColumn191.Name = Global.StringResources.StringTable.GetString(15466)
        Me.TreeListColumn191.OptionsColumn.AllowEdit = false
        Me.TreeListColumn191.OptionsColumn.AllowMove = false
        Me.TreeListColumn191.OptionsColumn.AllowSort = false
        Me.TreeListColumn191.OptionsColumn.ReadOnly = true
        Me.TreeListColumn191.Width = 177
        '
        'TreeListColumn192
        '
        Me.TreeListColumn192.Caption = Global.StringResources.StringTable.GetString(4624)
        Me.TreeListColumn192.FieldName = Global.StringResources.StringTable.GetString(4624)
        Me.TreeListColumn192.Name = Global.StringResources.StringTable.GetString(15504)
        Me.TreeListColumn192.OptionsColumn.AllowEdit = false
        Me.TreeListColumn192.OptionsColumn.AllowMove = false
        Me.TreeListColumn192.OptionsColumn.AllowSort = false
        Me.TreeListColumn192.OptionsColumn.ReadOnly = true
        Me.TreeListColumn192.Width = 176
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.StatusStrip5)
        Me.TabPage5.Controls.Add(Me.TreeList6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = Global.StringResources.StringTable.GetString(15542)
        Me.TabPage5.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = Global.StringResources.StringTable.GetString(5638)
        Me.TabPage5.UseVisualStyleBackColor = true
        '
        'StatusStrip5
        '
        Me.StatusStrip5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel5})
        Me.StatusStrip5.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip5.Name = Global.StringResources.StringTable.GetString(15562)
        Me.StatusStrip5.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip5.TabIndex = 8
        Me.StatusStrip5.Text = Global.StringResources.StringTable.GetString(2202)
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = Global.StringResources.StringTable.GetString(15590)
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList6
        '
        Me.TreeList6.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn193, Me.TreeListColumn194, Me.TreeListColumn195, Me.TreeListColumn196, Me.TreeListColumn197, Me.TreeListColumn198, Me.TreeListColumn199})
        Me.TreeList6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList6.Location = New System.Drawing.Point(0, 0)
        Me.TreeList6.Name = Global.StringResources.StringTable.GetString(15636)
        Me.TreeList6.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList6.TabIndex = 6
        '
        'TreeListColumn193
        '
        Me.TreeListColumn193.Caption = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn193.FieldName = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn193.Name = Global.StringResources.StringTable.GetString(15658)
        Me.TreeListColumn193.OptionsColumn.AllowEdit = false
        Me.TreeListColumn193.OptionsColumn.AllowSort = false
        Me.TreeListColumn193.OptionsColumn.FixedWidth = true
        Me.TreeListColumn193.OptionsColumn.ReadOnly = true
        Me.TreeListColumn193.Visible = true
        Me.TreeListColumn193.VisibleIndex = 0
        Me.TreeListColumn193.Width = 60
        '
        'TreeListColumn194
        '
        Me.TreeListColumn194.Caption = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn194.FieldName = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn194.Name = Global.StringResources.StringTable.GetString(15696)
        Me.TreeListColumn194.OptionsColumn.AllowEdit = false
        Me.TreeListColumn194.OptionsColumn.AllowSort = false
        Me.TreeListColumn194.OptionsColumn.FixedWidth = true
        Me.TreeListColumn194.OptionsColumn.ReadOnly = true
        Me.TreeListColumn194.Visible = true
        Me.TreeListColumn194.VisibleIndex = 1
        Me.TreeListColumn194.Width = 150
        '
        'TreeListColumn195
        '
        Me.TreeListColumn195.Caption = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn195.FieldName = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn195.Name = Global.StringResources.StringTable.GetString(15734)
        Me.TreeListColumn195.OptionsColumn.AllowEdit = false
        Me.TreeListColumn195.OptionsColumn.AllowSort = false
        Me.TreeListColumn195.OptionsColumn.FixedWidth = true
        Me.TreeListColumn195.OptionsColumn.ReadOnly = true
        Me.TreeListColumn195.Visible = true
        Me.TreeListColumn195.VisibleIndex = 2
        Me.TreeListColumn195.Width = 150
        '
        'TreeListColumn196
        '
        Me.TreeListColumn196.Caption = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn196.FieldName = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn196.Name = Global.StringResources.StringTable.GetString(15772)
        Me.TreeListColumn196.OptionsColumn.AllowEdit = false
        Me.TreeListColumn196.OptionsColumn.AllowSort = false
        Me.TreeListColumn196.OptionsColumn.FixedWidth = true
        Me.TreeListColumn196.OptionsColumn.ReadOnly = true
        Me.TreeListColumn196.Visible = true
        Me.TreeListColumn196.VisibleIndex = 3
        Me.TreeListColumn196.Width = 50
        '
        'TreeListColumn197
        '
        Me.TreeListColumn197.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn197.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn197.Name = Global.StringResources.StringTable.GetString(15810)
        Me.TreeListColumn197.OptionsColumn.AllowEdit = false
        Me.TreeListColumn197.OptionsColumn.AllowSort = false
        Me.TreeListColumn197.OptionsColumn.ReadOnly = true
        Me.TreeListColumn197.Visible = true
        Me.TreeListColumn197.VisibleIndex = 4
        '
        'TreeListColumn198
        '
        Me.TreeListColumn198.Caption = Global.StringResources.StringTable.GetString(5916)
        Me.TreeListColumn198.FieldName = Global.StringResources.StringTable.GetString(5916)
        Me.TreeListColumn198.Name = Global.StringResources.StringTable.GetString(15848)
        '
        'TreeListColumn199
        '
        Me.TreeListColumn199.Caption = Global.StringResources.StringTable.GetString(5954)
        Me.TreeListColumn199.FieldName = Global.StringResources.StringTable.GetString(5954)
        Me.TreeListColumn199.Name = Global.StringResources.StringTable.GetString(15886)
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.StatusStrip6)
        Me.TabPage6.Controls.Add(Me.TreeList7)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = Global.StringResources.StringTable.GetString(15924)
        Me.TabPage6.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = Global.StringResources.StringTable.GetString(6016)
        Me.TabPage6.UseVisualStyleBackColor = true
        '
        'StatusStrip6
        '
        Me.StatusStrip6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel6})
        Me.StatusStrip6.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip6.Name = Global.StringResources.StringTable.GetString(15944)
        Me.StatusStrip6.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip6.TabIndex = 8
        Me.StatusStrip6.Text = Global.StringResources.StringTable.GetString(2202)
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = Global.StringResources.StringTable.GetString(15972)
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList7
        '
        Me.TreeList7.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn200, Me.TreeListColumn201, Me.TreeListColumn202, Me.TreeListColumn203, Me.TreeListColumn204, Me.TreeListColumn205, Me.TreeListColumn206})
        Me.TreeList7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList7.Location = New System.Drawing.Point(0, 0)
        Me.TreeList7.Name = Global.StringResources.StringTable.GetString(16018)
        Me.TreeList7.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList7.TabIndex = 7
        '
        'TreeListColumn200
        '
        Me.TreeListColumn200.Caption = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn200.FieldName = Global.StringResources.StringTable.GetString(58)
        Me.TreeListColumn200.Name = Global.StringResources.StringTable.GetString(16040)
        Me.TreeListColumn200.OptionsColumn.AllowEdit = false
        Me.TreeListColumn200.OptionsColumn.AllowSort = false
        Me.TreeListColumn200.OptionsColumn.FixedWidth = true
        Me.TreeListColumn200.OptionsColumn.ReadOnly = true
        Me.TreeListColumn200.Visible = true
        Me.TreeListColumn200.VisibleIndex = 0
        Me.TreeListColumn200.Width = 60
        '
        'TreeListColumn201
        '
        Me.TreeListColumn201.Caption = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn201.FieldName = Global.StringResources.StringTable.GetString(1668)
        Me.TreeListColumn201.Name = Global.StringResources.StringTable.GetString(16078)
        Me.TreeListColumn201.OptionsColumn.AllowEdit = false
        Me.TreeListColumn201.OptionsColumn.AllowSort = false
        Me.TreeListColumn201.OptionsColumn.FixedWidth = true
        Me.TreeListColumn201.OptionsColumn.ReadOnly = true
        Me.TreeListColumn201.Visible = true
        Me.TreeListColumn201.VisibleIndex = 1
        Me.TreeListColumn201.Width = 200
        '
        'TreeListColumn202
        '
        Me.TreeListColumn202.Caption = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn202.FieldName = Global.StringResources.StringTable.GetString(1680)
        Me.TreeListColumn202.Name = Global.StringResources.StringTable.GetString(16116)
        Me.TreeListColumn202.OptionsColumn.AllowEdit = false
        Me.TreeListColumn202.OptionsColumn.AllowSort = false
        Me.TreeListColumn202.OptionsColumn.FixedWidth = true
        Me.TreeListColumn202.OptionsColumn.ReadOnly = true
        Me.TreeListColumn202.Visible = true
        Me.TreeListColumn202.VisibleIndex = 2
        Me.TreeListColumn202.Width = 200
        '
        'TreeListColumn203
        '
        Me.TreeListColumn203.Caption = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn203.FieldName = Global.StringResources.StringTable.GetString(1692)
        Me.TreeListColumn203.Name = Global.StringResources.StringTable.GetString(16154)
        Me.TreeListColumn203.OptionsColumn.AllowEdit = false
        Me.TreeListColumn203.OptionsColumn.AllowSort = false
        Me.TreeListColumn203.OptionsColumn.FixedWidth = true
        Me.TreeListColumn203.OptionsColumn.ReadOnly = true
        Me.TreeListColumn203.Visible = true
        Me.TreeListColumn203.VisibleIndex = 3
        Me.TreeListColumn203.Width = 50
        '
        'TreeListColumn204
        '
        Me.TreeListColumn204.Caption = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn204.FieldName = Global.StringResources.StringTable.GetString(1700)
        Me.TreeListColumn204.Name = Global.StringResources.StringTable.GetString(16192)
        Me.TreeListColumn204.OptionsColumn.AllowEdit = false
        Me.TreeListColumn204.OptionsColumn.AllowSort = false
        Me.TreeListColumn204.OptionsColumn.ReadOnly = true
        Me.TreeListColumn204.Visible = true
        Me.TreeListColumn204.VisibleIndex = 4
        '
        'TreeListColumn205
        '
        Me.TreeListColumn205.Caption = Global.StringResources.StringTable.GetString(6290)
        Me.TreeListColumn205.FieldName = Global.StringResources.StringTable.GetString(6290)
        Me.TreeListColumn205.Name = Global.StringResources.StringTable.GetString(16230)
        '
        'TreeListColumn206
        '
        Me.TreeListColumn206.Caption = Global.StringResources.StringTable.GetString(6328)
        Me.TreeListColumn206.FieldName = Global.StringResources.StringTable.GetString(6328)
        Me.TreeListColumn206.Name = Global.StringResources.StringTable.GetString(16268)
        '
        'AutoColumnReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1388, 607)
        Me.Controls.Add(Me.SplitContainer_auto_all)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject(Global.StringResources.StringTable.GetString(16306)),System.Drawing.Icon)
        Me.Name = Global.StringResources.StringTable.GetString(42482)
        Me.ShowIcon = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.StringResources.StringTable.GetString(16354)
        Me.cmUnion.ResumeLayout(false)
        Me.Panel2.ResumeLayout(false)
        Me.Panel2.PerformLayout
        Me.Panel14.ResumeLayout(false)
        Me.Panel14.PerformLayout
        CType(Me.TreeList1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer_auto_all.Panel1.ResumeLayout(false)
        Me.SplitContainer_auto_all.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer_auto_all,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer_auto_all.ResumeLayout(false)
        Me.GroupBox_FBName_auto.ResumeLayout(false)
        Me.Panel13.ResumeLayout(false)
        Me.Panel_ExpandOrCollapse_auto.ResumeLayout(false)
        Me.GroupBox_FBFXQD_auto.ResumeLayout(false)
        Me.tabControlFBFXQD_auto.ResumeLayout(false)
        Me.tabFBFXQD_auto.ResumeLayout(false)
        Me.tabFBFXQD_auto.PerformLayout
        Me.SplitContainer_fbfxqdmx.Panel1.ResumeLayout(false)
        Me.SplitContainer_fbfxqdmx.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer_fbfxqdmx,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer_fbfxqdmx.ResumeLayout(false)
        CType(Me.FloorTreeList,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox2.ResumeLayout(false)
        CType(Me.FloorDetailTreeList,System.ComponentModel.ISupportInitialize).EndInit
        Me.ssFBFXQD_auto.ResumeLayout(false)
        Me.ssFBFXQD_auto.PerformLayout
        Me.TabPage2.ResumeLayout(false)
        Me.TabPage2.PerformLayout
        Me.StatusStrip2.ResumeLayout(false)
        Me.StatusStrip2.PerformLayout
        CType(Me.TreeList3,System.ComponentModel.ISupportInitialize).EndInit
        Me.tabCSQD_auto.ResumeLayout(false)
        Me.tabCSQD_auto.PerformLayout
        Me.SplitContainer_csqdmx.Panel1.ResumeLayout(false)
        Me.SplitContainer_csqdmx.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer_csqdmx,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer_csqdmx.ResumeLayout(false)
        CType(Me.tlCSQD_auto,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox1.ResumeLayout(false)
        CType(Me.CsDetailTreeList,System.ComponentModel.ISupportInitialize).EndInit
        Me.ssCSQD_auto.ResumeLayout(false)
        Me.ssCSQD_auto.PerformLayout
        Me.TabPage4.ResumeLayout(false)
        Me.TabPage4.PerformLayout
        Me.StatusStrip4.ResumeLayout(false)
        Me.StatusStrip4.PerformLayout
        CType(Me.TreeList5,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabPage5.ResumeLayout(false)
        Me.TabPage5.PerformLayout
        Me.StatusStrip5.ResumeLayout(false)
        Me.StatusStrip5.PerformLayout
        CType(Me.TreeList6,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabPage6.ResumeLayout(false)
        Me.TabPage6.PerformLayout
        Me.StatusStrip6.ResumeLayout(false)
        Me.StatusStrip6.PerformLayout
        CType(Me.TreeList7,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.BehaviorManager1,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

End Class
