Partial Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim headerColumn As System.Windows.Forms.ColumnHeader
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChaKanReportForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.chkSort = New System.Windows.Forms.CheckBox()
        Me.cboPriceMonth = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnDeletePrice = New System.Windows.Forms.Button()
        Me.btnGetPrice = New System.Windows.Forms.Button()
        Me.btnMultEptExcel = New System.Windows.Forms.Button()
        Me.chkShowZero = New System.Windows.Forms.CheckBox()
        Me.btnShowDetail = New System.Windows.Forms.Button()
        Me.btnExportPdf = New System.Windows.Forms.Button()
        Me.btnReportPreview_auto = New System.Windows.Forms.Button()
        Me.btnShowSetting_auto = New System.Windows.Forms.Button()
        Me.btnExportExcel_auto = New System.Windows.Forms.Button()
        Me.btnCheck_auto = New System.Windows.Forms.Button()
        Me.btnSetRule_auto = New System.Windows.Forms.Button()
        Me.btnColapseAll_auto = New System.Windows.Forms.Button()
        Me.btnApplyRule_auto = New System.Windows.Forms.Button()
        Me.btnExpandAll_auto = New System.Windows.Forms.Button()
        Me.btnBatchExport = New System.Windows.Forms.Button()
        Me.btnNodeCollapse = New System.Windows.Forms.Button()
        Me.btnNodeExpand = New System.Windows.Forms.Button()
        Me.btnDisplaySetting = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btnsg17 = New System.Windows.Forms.Button()
        Me.BtnSetFloor = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.BtnColse = New System.Windows.Forms.Button()
        Me.BtnExpand = New System.Windows.Forms.Button()
        Me.BtnReadreport = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnHeader63 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader64 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader65 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader66 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader67 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader86 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader87 = New System.Windows.Forms.ColumnHeader()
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
        Me.ItemTree = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListBand23 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn157 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand24 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn158 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand25 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn159 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand26 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn160 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand27 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn161 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand28 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn163 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand29 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand20 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn180 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand19 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn208 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand22 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand21 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn210 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.FirstGroupBox = New System.Windows.Forms.GroupBox()
        Me.SplitContainer_fbfxgjmx = New System.Windows.Forms.SplitContainer()
        Me.FirstTreeList = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn211 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn212 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn213 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlCharacter_fb = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnCheckCharacter = New System.Windows.Forms.Button()
        Me.CollapseFirstButton = New System.Windows.Forms.Button()
        Me.ExpandFirstButton = New System.Windows.Forms.Button()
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
        Me.treeListBand1 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn175 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand2 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn176 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand3 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn177 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand4 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn179 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand5 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn178 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand6 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn181 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand7 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand30 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn182 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand31 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn209 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.treeListBand32 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand33 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListColumn217 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SecondGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecondTreeList = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn214 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn215 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn216 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.btnCollapseCsqdmx = New System.Windows.Forms.Button()
        Me.ExpandSecondButton = New System.Windows.Forms.Button()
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
        Me.TreeListColumn224 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn223 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn222 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn221 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn207 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn164 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn162 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListBand12 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand13 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand14 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand15 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand16 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand17 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.TreeListBand18 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand8 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand9 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand10 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.treeListBand11 = New DevExpress.XtraTreeList.Columns.TreeListBand()
        Me.SplitContainer_csgjmx = New System.Windows.Forms.SplitContainer()
        Me.btnCSCharacter = New System.Windows.Forms.Button()
        Me.tlCharacter_cs = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        headerColumn = New System.Windows.Forms.ColumnHeader()
        Me.Panel2.SuspendLayout()
        Me.Panel14.SuspendLayout()
        CType(Me.cboPriceMonth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer_auto_all, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_auto_all.Panel1.SuspendLayout()
        Me.SplitContainer_auto_all.Panel2.SuspendLayout()
        Me.SplitContainer_auto_all.SuspendLayout()
        Me.GroupBox_FBName_auto.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel_ExpandOrCollapse_auto.SuspendLayout()
        Me.GroupBox_FBFXQD_auto.SuspendLayout()
        Me.tabControlFBFXQD_auto.SuspendLayout()
        Me.tabFBFXQD_auto.SuspendLayout()
        CType(Me.SplitContainer_fbfxqdmx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_fbfxqdmx.Panel1.SuspendLayout()
        Me.SplitContainer_fbfxqdmx.Panel2.SuspendLayout()
        Me.SplitContainer_fbfxqdmx.SuspendLayout()
        CType(Me.ItemTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.FirstGroupBox.SuspendLayout()
        CType(Me.SplitContainer_fbfxgjmx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_fbfxgjmx.Panel1.SuspendLayout()
        Me.SplitContainer_fbfxgjmx.Panel2.SuspendLayout()
        Me.SplitContainer_fbfxgjmx.SuspendLayout()
        CType(Me.FirstTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tlCharacter_fb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ssFBFXQD_auto.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        CType(Me.TreeList3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCSQD_auto.SuspendLayout()
        CType(Me.SplitContainer_csqdmx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_csqdmx.Panel1.SuspendLayout()
        Me.SplitContainer_csqdmx.Panel2.SuspendLayout()
        Me.SplitContainer_csqdmx.SuspendLayout()
        CType(Me.tlCSQD_auto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SecondGroupBox.SuspendLayout()
        CType(Me.SecondTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ssCSQD_auto.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.StatusStrip4.SuspendLayout()
        CType(Me.TreeList5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.StatusStrip5.SuspendLayout()
        CType(Me.TreeList6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.StatusStrip6.SuspendLayout()
        CType(Me.TreeList7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer_csgjmx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_csgjmx.Panel1.SuspendLayout()
        Me.SplitContainer_csgjmx.Panel2.SuspendLayout()
        Me.SplitContainer_csgjmx.SuspendLayout()
        CType(Me.tlCharacter_cs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        headerColumn.Text = StringResources.StringTable.ol99ukmDA(58)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject(StringResources.StringTable.ol99ukmDA(274)), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, StringResources.StringTable.ol99ukmDA(322))
        Me.ImageList1.Images.SetKeyName(1, StringResources.StringTable.ol99ukmDA(350))
        Me.ImageList1.Images.SetKeyName(2, StringResources.StringTable.ol99ukmDA(378))
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Panel14)
        Me.Panel2.Controls.Add(Me.btnBatchExport)
        Me.Panel2.Controls.Add(Me.btnNodeCollapse)
        Me.Panel2.Controls.Add(Me.btnNodeExpand)
        Me.Panel2.Controls.Add(Me.btnDisplaySetting)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Btnsg17)
        Me.Panel2.Controls.Add(Me.BtnSetFloor)
        Me.Panel2.Controls.Add(Me.BtnClose)
        Me.Panel2.Controls.Add(Me.BtnColse)
        Me.Panel2.Controls.Add(Me.BtnExpand)
        Me.Panel2.Controls.Add(Me.BtnReadreport)
        Me.Panel2.Location = New System.Drawing.Point(0, 1)
        Me.Panel2.Name = StringResources.StringTable.ol99ukmDA(406)
        Me.Panel2.Size = New System.Drawing.Size(1387, 31)
        Me.Panel2.TabIndex = 5
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.chkSort)
        Me.Panel14.Controls.Add(Me.cboPriceMonth)
        Me.Panel14.Controls.Add(Me.btnDeletePrice)
        Me.Panel14.Controls.Add(Me.btnGetPrice)
        Me.Panel14.Controls.Add(Me.btnMultEptExcel)
        Me.Panel14.Controls.Add(Me.chkShowZero)
        Me.Panel14.Controls.Add(Me.btnShowDetail)
        Me.Panel14.Controls.Add(Me.btnExportPdf)
        Me.Panel14.Controls.Add(Me.btnReportPreview_auto)
        Me.Panel14.Controls.Add(Me.btnShowSetting_auto)
        Me.Panel14.Controls.Add(Me.btnExportExcel_auto)
        Me.Panel14.Controls.Add(Me.btnCheck_auto)
        Me.Panel14.Controls.Add(Me.btnSetRule_auto)
        Me.Panel14.Controls.Add(Me.btnColapseAll_auto)
        Me.Panel14.Controls.Add(Me.btnApplyRule_auto)
        Me.Panel14.Controls.Add(Me.btnExpandAll_auto)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = StringResources.StringTable.ol99ukmDA(422)
        Me.Panel14.Size = New System.Drawing.Size(1387, 31)
        Me.Panel14.TabIndex = 0
        '
        'chkSort
        '
        Me.chkSort.AutoSize = True
        Me.chkSort.Location = New System.Drawing.Point(989, 7)
        Me.chkSort.Name = StringResources.StringTable.ol99ukmDA(38510)
        Me.chkSort.Size = New System.Drawing.Size(72, 16)
        Me.chkSort.TabIndex = 105
        Me.chkSort.Text = StringResources.StringTable.ol99ukmDA(38528)
        Me.chkSort.UseVisualStyleBackColor = True
        Me.chkSort.Visible = False
        '
        'cboPriceMonth
        '
        Me.cboPriceMonth.Location = New System.Drawing.Point(1070, 5)
        Me.cboPriceMonth.Name = StringResources.StringTable.ol99ukmDA(440)
        Me.cboPriceMonth.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboPriceMonth.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboPriceMonth.Size = New System.Drawing.Size(121, 20)
        Me.cboPriceMonth.TabIndex = 104
        Me.cboPriceMonth.Visible = False
        '
        'btnDeletePrice
        '
        Me.btnDeletePrice.Location = New System.Drawing.Point(1197, 4)
        Me.btnDeletePrice.Name = StringResources.StringTable.ol99ukmDA(470)
        Me.btnDeletePrice.Size = New System.Drawing.Size(75, 23)
        Me.btnDeletePrice.TabIndex = 103
        Me.btnDeletePrice.Text = StringResources.StringTable.ol99ukmDA(502)
        Me.btnDeletePrice.UseVisualStyleBackColor = True
        Me.btnDeletePrice.Visible = False
        '
        'btnGetPrice
        '
        Me.btnGetPrice.Location = New System.Drawing.Point(989, 4)
        Me.btnGetPrice.Name = StringResources.StringTable.ol99ukmDA(516)
        Me.btnGetPrice.Size = New System.Drawing.Size(75, 23)
        Me.btnGetPrice.TabIndex = 102
        Me.btnGetPrice.Text = StringResources.StringTable.ol99ukmDA(542)
        Me.btnGetPrice.UseVisualStyleBackColor = True
        Me.btnGetPrice.Visible = False
        '
        'btnMultEptExcel
        '
        Me.btnMultEptExcel.Location = New System.Drawing.Point(693, 3)
        Me.btnMultEptExcel.Name = StringResources.StringTable.ol99ukmDA(556)
        Me.btnMultEptExcel.Size = New System.Drawing.Size(101, 23)
        Me.btnMultEptExcel.TabIndex = 101
        Me.btnMultEptExcel.Text = StringResources.StringTable.ol99ukmDA(590)
        Me.btnMultEptExcel.UseVisualStyleBackColor = True
        '
        'chkShowZero
        '
        Me.chkShowZero.AutoSize = True
        Me.chkShowZero.Checked = True
        Me.chkShowZero.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowZero.Location = New System.Drawing.Point(881, 7)
        Me.chkShowZero.Name = StringResources.StringTable.ol99ukmDA(612)
        Me.chkShowZero.Size = New System.Drawing.Size(102, 16)
        Me.chkShowZero.TabIndex = 0
        Me.chkShowZero.Text = StringResources.StringTable.ol99ukmDA(638)
        Me.chkShowZero.UseVisualStyleBackColor = True
        '
        'btnShowDetail
        '
        Me.btnShowDetail.Location = New System.Drawing.Point(800, 3)
        Me.btnShowDetail.Name = StringResources.StringTable.ol99ukmDA(656)
        Me.btnShowDetail.Size = New System.Drawing.Size(75, 23)
        Me.btnShowDetail.TabIndex = 33
        Me.btnShowDetail.Text = StringResources.StringTable.ol99ukmDA(686)
        Me.btnShowDetail.UseVisualStyleBackColor = True
        '
        'btnExportPdf
        '
        Me.btnExportPdf.Location = New System.Drawing.Point(537, 3)
        Me.btnExportPdf.Name = StringResources.StringTable.ol99ukmDA(698)
        Me.btnExportPdf.Size = New System.Drawing.Size(75, 23)
        Me.btnExportPdf.TabIndex = 32
        Me.btnExportPdf.Text = StringResources.StringTable.ol99ukmDA(726)
        Me.btnExportPdf.UseVisualStyleBackColor = True
        '
        'btnReportPreview_auto
        '
        Me.btnReportPreview_auto.Location = New System.Drawing.Point(7, 3)
        Me.btnReportPreview_auto.Name = StringResources.StringTable.ol99ukmDA(740)
        Me.btnReportPreview_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnReportPreview_auto.TabIndex = 30
        Me.btnReportPreview_auto.Text = StringResources.StringTable.ol99ukmDA(786)
        Me.btnReportPreview_auto.UseVisualStyleBackColor = True
        '
        'btnShowSetting_auto
        '
        Me.btnShowSetting_auto.Location = New System.Drawing.Point(1279, 4)
        Me.btnShowSetting_auto.Name = StringResources.StringTable.ol99ukmDA(798)
        Me.btnShowSetting_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnShowSetting_auto.TabIndex = 31
        Me.btnShowSetting_auto.Text = StringResources.StringTable.ol99ukmDA(840)
        Me.btnShowSetting_auto.UseVisualStyleBackColor = True
        Me.btnShowSetting_auto.Visible = False
        '
        'btnExportExcel_auto
        '
        Me.btnExportExcel_auto.Location = New System.Drawing.Point(618, 3)
        Me.btnExportExcel_auto.Name = StringResources.StringTable.ol99ukmDA(852)
        Me.btnExportExcel_auto.Size = New System.Drawing.Size(69, 23)
        Me.btnExportExcel_auto.TabIndex = 29
        Me.btnExportExcel_auto.Text = StringResources.StringTable.ol99ukmDA(894)
        Me.btnExportExcel_auto.UseVisualStyleBackColor = True
        '
        'btnCheck_auto
        '
        Me.btnCheck_auto.Location = New System.Drawing.Point(456, 3)
        Me.btnCheck_auto.Name = StringResources.StringTable.ol99ukmDA(912)
        Me.btnCheck_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCheck_auto.TabIndex = 4
        Me.btnCheck_auto.Text = StringResources.StringTable.ol99ukmDA(942)
        Me.btnCheck_auto.UseVisualStyleBackColor = True
        '
        'btnSetRule_auto
        '
        Me.btnSetRule_auto.Location = New System.Drawing.Point(88, 3)
        Me.btnSetRule_auto.Name = StringResources.StringTable.ol99ukmDA(954)
        Me.btnSetRule_auto.Size = New System.Drawing.Size(106, 23)
        Me.btnSetRule_auto.TabIndex = 100
        Me.btnSetRule_auto.Text = StringResources.StringTable.ol99ukmDA(988)
        Me.btnSetRule_auto.UseVisualStyleBackColor = True
        '
        'btnColapseAll_auto
        '
        Me.btnColapseAll_auto.Location = New System.Drawing.Point(375, 3)
        Me.btnColapseAll_auto.Name = StringResources.StringTable.ol99ukmDA(1006)
        Me.btnColapseAll_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnColapseAll_auto.TabIndex = 3
        Me.btnColapseAll_auto.Text = StringResources.StringTable.ol99ukmDA(1046)
        Me.btnColapseAll_auto.UseVisualStyleBackColor = True
        '
        'btnApplyRule_auto
        '
        Me.btnApplyRule_auto.Location = New System.Drawing.Point(196, 3)
        Me.btnApplyRule_auto.Name = StringResources.StringTable.ol99ukmDA(1058)
        Me.btnApplyRule_auto.Size = New System.Drawing.Size(93, 23)
        Me.btnApplyRule_auto.TabIndex = 1
        Me.btnApplyRule_auto.Text = StringResources.StringTable.ol99ukmDA(1096)
        Me.btnApplyRule_auto.UseVisualStyleBackColor = True
        '
        'btnExpandAll_auto
        '
        Me.btnExpandAll_auto.Location = New System.Drawing.Point(294, 3)
        Me.btnExpandAll_auto.Name = StringResources.StringTable.ol99ukmDA(1112)
        Me.btnExpandAll_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpandAll_auto.TabIndex = 2
        Me.btnExpandAll_auto.Text = StringResources.StringTable.ol99ukmDA(1150)
        Me.btnExpandAll_auto.UseVisualStyleBackColor = True
        '
        'btnBatchExport
        '
        Me.btnBatchExport.Location = New System.Drawing.Point(702, 4)
        Me.btnBatchExport.Name = StringResources.StringTable.ol99ukmDA(1162)
        Me.btnBatchExport.Size = New System.Drawing.Size(95, 23)
        Me.btnBatchExport.TabIndex = 36
        Me.btnBatchExport.Text = StringResources.StringTable.ol99ukmDA(590)
        Me.btnBatchExport.UseVisualStyleBackColor = True
        Me.btnBatchExport.Visible = False
        '
        'btnNodeCollapse
        '
        Me.btnNodeCollapse.Location = New System.Drawing.Point(423, 3)
        Me.btnNodeCollapse.Name = StringResources.StringTable.ol99ukmDA(1194)
        Me.btnNodeCollapse.Size = New System.Drawing.Size(63, 25)
        Me.btnNodeCollapse.TabIndex = 35
        Me.btnNodeCollapse.Text = StringResources.StringTable.ol99ukmDA(1228)
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        Me.btnNodeCollapse.Visible = False
        '
        'btnNodeExpand
        '
        Me.btnNodeExpand.Location = New System.Drawing.Point(357, 3)
        Me.btnNodeExpand.Name = StringResources.StringTable.ol99ukmDA(1240)
        Me.btnNodeExpand.Size = New System.Drawing.Size(62, 25)
        Me.btnNodeExpand.TabIndex = 34
        Me.btnNodeExpand.Text = StringResources.StringTable.ol99ukmDA(1270)
        Me.btnNodeExpand.UseVisualStyleBackColor = True
        Me.btnNodeExpand.Visible = False
        '
        'btnDisplaySetting
        '
        Me.btnDisplaySetting.Location = New System.Drawing.Point(800, 4)
        Me.btnDisplaySetting.Name = StringResources.StringTable.ol99ukmDA(1282)
        Me.btnDisplaySetting.Size = New System.Drawing.Size(69, 23)
        Me.btnDisplaySetting.TabIndex = 31
        Me.btnDisplaySetting.Text = StringResources.StringTable.ol99ukmDA(1320)
        Me.btnDisplaySetting.UseVisualStyleBackColor = True
        Me.btnDisplaySetting.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(1213, 10)
        Me.Label1.Name = StringResources.StringTable.ol99ukmDA(1332)
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = StringResources.StringTable.ol99ukmDA(1348)
        Me.Label1.Visible = False
        '
        'Btnsg17
        '
        Me.Btnsg17.Location = New System.Drawing.Point(1039, 3)
        Me.Btnsg17.Name = StringResources.StringTable.ol99ukmDA(1368)
        Me.Btnsg17.Size = New System.Drawing.Size(78, 23)
        Me.Btnsg17.TabIndex = 26
        Me.Btnsg17.Text = StringResources.StringTable.ol99ukmDA(1386)
        Me.Btnsg17.UseVisualStyleBackColor = True
        Me.Btnsg17.Visible = False
        '
        'BtnSetFloor
        '
        Me.BtnSetFloor.Location = New System.Drawing.Point(559, 4)
        Me.BtnSetFloor.Name = StringResources.StringTable.ol99ukmDA(1458)
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.Text = StringResources.StringTable.ol99ukmDA(840)
        Me.BtnSetFloor.UseVisualStyleBackColor = True
        Me.BtnSetFloor.Visible = False
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1320, 3)
        Me.BtnClose.Name = StringResources.StringTable.ol99ukmDA(1556)
        Me.BtnClose.Size = New System.Drawing.Size(64, 23)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = StringResources.StringTable.ol99ukmDA(1576)
        Me.BtnClose.UseVisualStyleBackColor = True
        Me.BtnClose.Visible = False
        '
        'BtnColse
        '
        Me.BtnColse.Location = New System.Drawing.Point(288, 3)
        Me.BtnColse.Name = StringResources.StringTable.ol99ukmDA(1584)
        Me.BtnColse.Size = New System.Drawing.Size(63, 25)
        Me.BtnColse.TabIndex = 2
        Me.BtnColse.Text = StringResources.StringTable.ol99ukmDA(1046)
        Me.BtnColse.UseVisualStyleBackColor = True
        Me.BtnColse.Visible = False
        '
        'BtnExpand
        '
        Me.BtnExpand.Location = New System.Drawing.Point(222, 3)
        Me.BtnExpand.Name = StringResources.StringTable.ol99ukmDA(1604)
        Me.BtnExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnExpand.TabIndex = 1
        Me.BtnExpand.Text = StringResources.StringTable.ol99ukmDA(1150)
        Me.BtnExpand.UseVisualStyleBackColor = True
        Me.BtnExpand.Visible = False
        '
        'BtnReadreport
        '
        Me.BtnReadreport.Location = New System.Drawing.Point(7, 3)
        Me.BtnReadreport.Name = StringResources.StringTable.ol99ukmDA(1626)
        Me.BtnReadreport.Size = New System.Drawing.Size(78, 25)
        Me.BtnReadreport.TabIndex = 0
        Me.BtnReadreport.Text = StringResources.StringTable.ol99ukmDA(1656)
        Me.BtnReadreport.UseVisualStyleBackColor = True
        Me.BtnReadreport.Visible = False
        '
        'ColumnHeader63
        '
        Me.ColumnHeader63.Text = StringResources.StringTable.ol99ukmDA(58)
        Me.ColumnHeader63.Width = 100
        '
        'ColumnHeader64
        '
        Me.ColumnHeader64.Text = StringResources.StringTable.ol99ukmDA(1668)
        Me.ColumnHeader64.Width = 150
        '
        'ColumnHeader65
        '
        Me.ColumnHeader65.Text = StringResources.StringTable.ol99ukmDA(1680)
        Me.ColumnHeader65.Width = 150
        '
        'ColumnHeader66
        '
        Me.ColumnHeader66.Text = StringResources.StringTable.ol99ukmDA(1692)
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = StringResources.StringTable.ol99ukmDA(1700)
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = StringResources.StringTable.ol99ukmDA(1710)
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = StringResources.StringTable.ol99ukmDA(1728)
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader86
        '
        Me.ColumnHeader86.Text = StringResources.StringTable.ol99ukmDA(1744)
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        '
        'ColumnHeader87
        '
        Me.ColumnHeader87.Text = StringResources.StringTable.ol99ukmDA(1752)
        Me.ColumnHeader87.Width = 300
        '
        'TreeList1
        '
        Me.TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Name = StringResources.StringTable.ol99ukmDA(1760)
        Me.TreeList1.Size = New System.Drawing.Size(1050, 499)
        Me.TreeList1.TabIndex = 2
        Me.TreeList1.TreeLevelWidth = 12
        '
        'SplitContainer_auto_all
        '
        Me.SplitContainer_auto_all.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer_auto_all.Location = New System.Drawing.Point(0, 33)
        Me.SplitContainer_auto_all.Name = StringResources.StringTable.ol99ukmDA(11962)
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
        Me.GroupBox_FBName_auto.Name = StringResources.StringTable.ol99ukmDA(12012)
        Me.GroupBox_FBName_auto.Size = New System.Drawing.Size(220, 573)
        Me.GroupBox_FBName_auto.TabIndex = 0
        Me.GroupBox_FBName_auto.TabStop = False
        Me.GroupBox_FBName_auto.Text = StringResources.StringTable.ol99ukmDA(12056)
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel13.Controls.Add(Me.tvFBName_auto)
        Me.Panel13.Location = New System.Drawing.Point(7, 20)
        Me.Panel13.Name = StringResources.StringTable.ol99ukmDA(12068)
        Me.Panel13.Size = New System.Drawing.Size(209, 513)
        Me.Panel13.TabIndex = 1
        '
        'tvFBName_auto
        '
        Me.tvFBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFBName_auto.ItemHeight = 20
        Me.tvFBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.tvFBName_auto.Name = StringResources.StringTable.ol99ukmDA(12086)
        Me.tvFBName_auto.Size = New System.Drawing.Size(209, 513)
        Me.tvFBName_auto.TabIndex = 0
        '
        'Panel_ExpandOrCollapse_auto
        '
        Me.Panel_ExpandOrCollapse_auto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnCollapse_auto)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnExpand_auto)
        Me.Panel_ExpandOrCollapse_auto.Location = New System.Drawing.Point(1, 536)
        Me.Panel_ExpandOrCollapse_auto.Name = StringResources.StringTable.ol99ukmDA(12116)
        Me.Panel_ExpandOrCollapse_auto.Size = New System.Drawing.Size(217, 34)
        Me.Panel_ExpandOrCollapse_auto.TabIndex = 0
        '
        'btnCollapse_auto
        '
        Me.btnCollapse_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse_auto.Location = New System.Drawing.Point(138, 5)
        Me.btnCollapse_auto.Name = StringResources.StringTable.ol99ukmDA(12174)
        Me.btnCollapse_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapse_auto.TabIndex = 2
        Me.btnCollapse_auto.Text = StringResources.StringTable.ol99ukmDA(12210)
        Me.btnCollapse_auto.UseVisualStyleBackColor = True
        '
        'btnExpand_auto
        '
        Me.btnExpand_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand_auto.Location = New System.Drawing.Point(44, 5)
        Me.btnExpand_auto.Name = StringResources.StringTable.ol99ukmDA(12220)
        Me.btnExpand_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand_auto.TabIndex = 1
        Me.btnExpand_auto.Text = StringResources.StringTable.ol99ukmDA(12252)
        Me.btnExpand_auto.UseVisualStyleBackColor = True
        '
        'GroupBox_FBFXQD_auto
        '
        Me.GroupBox_FBFXQD_auto.Controls.Add(Me.tabControlFBFXQD_auto)
        Me.GroupBox_FBFXQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBFXQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBFXQD_auto.Name = StringResources.StringTable.ol99ukmDA(12262)
        Me.GroupBox_FBFXQD_auto.Size = New System.Drawing.Size(1163, 573)
        Me.GroupBox_FBFXQD_auto.TabIndex = 0
        Me.GroupBox_FBFXQD_auto.TabStop = False
        Me.GroupBox_FBFXQD_auto.Text = StringResources.StringTable.ol99ukmDA(8596)
        '
        'tabControlFBFXQD_auto
        '
        Me.tabControlFBFXQD_auto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabFBFXQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage2)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabCSQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage4)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage5)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage6)
        Me.tabControlFBFXQD_auto.Location = New System.Drawing.Point(3, 20)
        Me.tabControlFBFXQD_auto.Name = StringResources.StringTable.ol99ukmDA(12306)
        Me.tabControlFBFXQD_auto.SelectedIndex = 0
        Me.tabControlFBFXQD_auto.Size = New System.Drawing.Size(1159, 550)
        Me.tabControlFBFXQD_auto.TabIndex = 32
        '
        'tabFBFXQD_auto
        '
        Me.tabFBFXQD_auto.Controls.Add(Me.SplitContainer_fbfxqdmx)
        Me.tabFBFXQD_auto.Controls.Add(Me.ssFBFXQD_auto)
        Me.tabFBFXQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabFBFXQD_auto.Name = StringResources.StringTable.ol99ukmDA(12352)
        Me.tabFBFXQD_auto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFBFXQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabFBFXQD_auto.TabIndex = 0
        Me.tabFBFXQD_auto.Text = StringResources.StringTable.ol99ukmDA(8596)
        Me.tabFBFXQD_auto.UseVisualStyleBackColor = True
        '
        'SplitContainer_fbfxqdmx
        '
        Me.SplitContainer_fbfxqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_fbfxqdmx.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer_fbfxqdmx.Name = StringResources.StringTable.ol99ukmDA(12384)
        '
        'SplitContainer_fbfxqdmx.Panel1
        '
        Me.SplitContainer_fbfxqdmx.Panel1.Controls.Add(Me.ItemTree)
        '
        'SplitContainer_fbfxqdmx.Panel2
        '
        Me.SplitContainer_fbfxqdmx.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer_fbfxqdmx.Panel2Collapsed = True
        Me.SplitContainer_fbfxqdmx.Size = New System.Drawing.Size(1145, 518)
        Me.SplitContainer_fbfxqdmx.SplitterDistance = 923
        Me.SplitContainer_fbfxqdmx.SplitterWidth = 1
        Me.SplitContainer_fbfxqdmx.TabIndex = 8
        '
        'ItemTree
        '
        Me.ItemTree.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.TreeListBand23, Me.TreeListBand24, Me.TreeListBand25, Me.TreeListBand26, Me.TreeListBand27, Me.TreeListBand28, Me.TreeListBand29})
        Me.ItemTree.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn157, Me.TreeListColumn158, Me.TreeListColumn159, Me.TreeListColumn160, Me.TreeListColumn161, Me.TreeListColumn163, Me.TreeListColumn180, Me.TreeListColumn208, Me.TreeListColumn210})
        Me.ItemTree.Cursor = System.Windows.Forms.Cursors.Default
        Me.ItemTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemTree.Location = New System.Drawing.Point(0, 0)
        Me.ItemTree.Name = StringResources.StringTable.ol99ukmDA(12434)
        Me.ItemTree.OptionsCustomization.AllowColumnMoving = False
        Me.ItemTree.OptionsView.ShowColumns = False
        Me.ItemTree.Size = New System.Drawing.Size(1145, 518)
        Me.ItemTree.TabIndex = 9
        '
        'TreeListBand23
        '
        Me.TreeListBand23.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand23.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand23.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListBand23.Columns.Add(Me.TreeListColumn157)
        Me.TreeListBand23.Name = StringResources.StringTable.ol99ukmDA(38540)
        Me.TreeListBand23.OptionsBand.AllowMove = False
        Me.TreeListBand23.Width = 67
        '
        'TreeListColumn157
        '
        Me.TreeListColumn157.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn157.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn157.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn157.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn157.Name = StringResources.StringTable.ol99ukmDA(12470)
        Me.TreeListColumn157.OptionsColumn.AllowEdit = False
        Me.TreeListColumn157.OptionsColumn.AllowMove = False
        Me.TreeListColumn157.OptionsColumn.AllowSort = False
        Me.TreeListColumn157.OptionsColumn.FixedWidth = True
        Me.TreeListColumn157.OptionsColumn.ReadOnly = True
        Me.TreeListColumn157.Visible = True
        Me.TreeListColumn157.VisibleIndex = 0
        Me.TreeListColumn157.Width = 67
        '
        'TreeListBand24
        '
        Me.TreeListBand24.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand24.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand24.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListBand24.Columns.Add(Me.TreeListColumn158)
        Me.TreeListBand24.Name = StringResources.StringTable.ol99ukmDA(38572)
        Me.TreeListBand24.OptionsBand.AllowMove = False
        Me.TreeListBand24.Width = 154
        '
        'TreeListColumn158
        '
        Me.TreeListColumn158.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn158.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn158.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn158.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn158.Name = StringResources.StringTable.ol99ukmDA(12520)
        Me.TreeListColumn158.OptionsColumn.AllowEdit = False
        Me.TreeListColumn158.OptionsColumn.AllowMove = False
        Me.TreeListColumn158.OptionsColumn.AllowSort = False
        Me.TreeListColumn158.OptionsColumn.FixedWidth = True
        Me.TreeListColumn158.OptionsColumn.ReadOnly = True
        Me.TreeListColumn158.Visible = True
        Me.TreeListColumn158.VisibleIndex = 1
        Me.TreeListColumn158.Width = 154
        '
        'TreeListBand25
        '
        Me.TreeListBand25.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand25.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand25.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListBand25.Columns.Add(Me.TreeListColumn159)
        Me.TreeListBand25.Name = StringResources.StringTable.ol99ukmDA(38604)
        Me.TreeListBand25.OptionsBand.AllowMove = False
        Me.TreeListBand25.Width = 156
        '
        'TreeListColumn159
        '
        Me.TreeListColumn159.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn159.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn159.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn159.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn159.Name = StringResources.StringTable.ol99ukmDA(12558)
        Me.TreeListColumn159.OptionsColumn.AllowEdit = False
        Me.TreeListColumn159.OptionsColumn.AllowMove = False
        Me.TreeListColumn159.OptionsColumn.AllowSort = False
        Me.TreeListColumn159.OptionsColumn.FixedWidth = True
        Me.TreeListColumn159.OptionsColumn.ReadOnly = True
        Me.TreeListColumn159.Visible = True
        Me.TreeListColumn159.VisibleIndex = 2
        Me.TreeListColumn159.Width = 156
        '
        'TreeListBand26
        '
        Me.TreeListBand26.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand26.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand26.Caption = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListBand26.Columns.Add(Me.TreeListColumn160)
        Me.TreeListBand26.Name = StringResources.StringTable.ol99ukmDA(38652)
        Me.TreeListBand26.OptionsBand.AllowMove = False
        Me.TreeListBand26.Width = 269
        '
        'TreeListColumn160
        '
        Me.TreeListColumn160.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn160.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn160.Caption = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListColumn160.FieldName = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListColumn160.Name = StringResources.StringTable.ol99ukmDA(12596)
        Me.TreeListColumn160.OptionsColumn.AllowEdit = False
        Me.TreeListColumn160.OptionsColumn.AllowMove = False
        Me.TreeListColumn160.OptionsColumn.AllowSort = False
        Me.TreeListColumn160.OptionsColumn.FixedWidth = True
        Me.TreeListColumn160.OptionsColumn.ReadOnly = True
        Me.TreeListColumn160.Visible = True
        Me.TreeListColumn160.VisibleIndex = 3
        Me.TreeListColumn160.Width = 269
        '
        'TreeListBand27
        '
        Me.TreeListBand27.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand27.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand27.Caption = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListBand27.Columns.Add(Me.TreeListColumn161)
        Me.TreeListBand27.Name = StringResources.StringTable.ol99ukmDA(38696)
        Me.TreeListBand27.OptionsBand.AllowMove = False
        Me.TreeListBand27.Width = 97
        '
        'TreeListColumn161
        '
        Me.TreeListColumn161.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn161.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn161.Caption = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListColumn161.FieldName = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListColumn161.Name = StringResources.StringTable.ol99ukmDA(12642)
        Me.TreeListColumn161.OptionsColumn.AllowEdit = False
        Me.TreeListColumn161.OptionsColumn.AllowMove = False
        Me.TreeListColumn161.OptionsColumn.AllowSort = False
        Me.TreeListColumn161.OptionsColumn.FixedWidth = True
        Me.TreeListColumn161.OptionsColumn.ReadOnly = True
        Me.TreeListColumn161.Visible = True
        Me.TreeListColumn161.VisibleIndex = 4
        Me.TreeListColumn161.Width = 97
        '
        'TreeListBand28
        '
        Me.TreeListBand28.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand28.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand28.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListBand28.Columns.Add(Me.TreeListColumn163)
        Me.TreeListBand28.Name = StringResources.StringTable.ol99ukmDA(38728)
        Me.TreeListBand28.OptionsBand.AllowMove = False
        Me.TreeListBand28.Width = 93
        '
        'TreeListColumn163
        '
        Me.TreeListColumn163.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn163.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.TreeListColumn163.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn163.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn163.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn163.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn163.Name = StringResources.StringTable.ol99ukmDA(12730)
        Me.TreeListColumn163.OptionsColumn.AllowEdit = False
        Me.TreeListColumn163.OptionsColumn.AllowMove = False
        Me.TreeListColumn163.OptionsColumn.AllowSort = False
        Me.TreeListColumn163.OptionsColumn.FixedWidth = True
        Me.TreeListColumn163.Visible = True
        Me.TreeListColumn163.VisibleIndex = 5
        Me.TreeListColumn163.Width = 93
        '
        'TreeListBand29
        '
        Me.TreeListBand29.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand29.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand29.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand20, Me.treeListBand19, Me.treeListBand22})
        Me.TreeListBand29.Caption = StringResources.StringTable.ol99ukmDA(38760)
        Me.TreeListBand29.Name = StringResources.StringTable.ol99ukmDA(38774)
        Me.TreeListBand29.OptionsBand.AllowMove = False
        Me.TreeListBand29.Width = 297
        '
        'treeListBand20
        '
        Me.treeListBand20.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand20.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand20.Caption = StringResources.StringTable.ol99ukmDA(38806)
        Me.treeListBand20.Columns.Add(Me.TreeListColumn180)
        Me.treeListBand20.Name = StringResources.StringTable.ol99ukmDA(38818)
        Me.treeListBand20.OptionsBand.AllowMove = False
        '
        'TreeListColumn180
        '
        Me.TreeListColumn180.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn180.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn180.Caption = StringResources.StringTable.ol99ukmDA(38806)
        Me.TreeListColumn180.FieldName = StringResources.StringTable.ol99ukmDA(38806)
        Me.TreeListColumn180.Name = StringResources.StringTable.ol99ukmDA(14334)
        Me.TreeListColumn180.OptionsColumn.AllowEdit = False
        Me.TreeListColumn180.OptionsColumn.AllowMove = False
        Me.TreeListColumn180.OptionsColumn.AllowSort = False
        Me.TreeListColumn180.OptionsColumn.FixedWidth = True
        Me.TreeListColumn180.Visible = True
        Me.TreeListColumn180.VisibleIndex = 6
        Me.TreeListColumn180.Width = 109
        '
        'treeListBand19
        '
        Me.treeListBand19.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand19.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand19.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.treeListBand19.Columns.Add(Me.TreeListColumn208)
        Me.treeListBand19.Name = StringResources.StringTable.ol99ukmDA(38850)
        Me.treeListBand19.OptionsBand.AllowMove = False
        '
        'TreeListColumn208
        '
        Me.TreeListColumn208.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn208.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn208.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn208.FieldName = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn208.Name = StringResources.StringTable.ol99ukmDA(13080)
        Me.TreeListColumn208.OptionsColumn.AllowEdit = False
        Me.TreeListColumn208.OptionsColumn.AllowMove = False
        Me.TreeListColumn208.OptionsColumn.AllowSort = False
        Me.TreeListColumn208.OptionsColumn.FixedWidth = True
        Me.TreeListColumn208.Visible = True
        Me.TreeListColumn208.VisibleIndex = 7
        Me.TreeListColumn208.Width = 95
        '
        'treeListBand22
        '
        Me.treeListBand22.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand22.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand22.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand21})
        Me.treeListBand22.Caption = StringResources.StringTable.ol99ukmDA(38882)
        Me.treeListBand22.Name = StringResources.StringTable.ol99ukmDA(38890)
        Me.treeListBand22.OptionsBand.AllowMove = False
        '
        'treeListBand21
        '
        Me.treeListBand21.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand21.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand21.Caption = StringResources.StringTable.ol99ukmDA(38922)
        Me.treeListBand21.Columns.Add(Me.TreeListColumn210)
        Me.treeListBand21.Name = StringResources.StringTable.ol99ukmDA(38932)
        Me.treeListBand21.OptionsBand.AllowMove = False
        '
        'TreeListColumn210
        '
        Me.TreeListColumn210.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn210.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn210.Caption = StringResources.StringTable.ol99ukmDA(38922)
        Me.TreeListColumn210.FieldName = StringResources.StringTable.ol99ukmDA(38922)
        Me.TreeListColumn210.Name = StringResources.StringTable.ol99ukmDA(14638)
        Me.TreeListColumn210.OptionsColumn.AllowEdit = False
        Me.TreeListColumn210.OptionsColumn.AllowMove = False
        Me.TreeListColumn210.OptionsColumn.AllowSort = False
        Me.TreeListColumn210.OptionsColumn.FixedWidth = True
        Me.TreeListColumn210.Visible = True
        Me.TreeListColumn210.VisibleIndex = 8
        Me.TreeListColumn210.Width = 93
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = StringResources.StringTable.ol99ukmDA(13118)
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.FirstGroupBox)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCheckCharacter)
        Me.SplitContainer2.Panel2.Controls.Add(Me.CollapseFirstButton)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ExpandFirstButton)
        Me.SplitContainer2.Size = New System.Drawing.Size(221, 518)
        Me.SplitContainer2.SplitterDistance = 492
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 0
        '
        'FirstGroupBox
        '
        Me.FirstGroupBox.Controls.Add(Me.SplitContainer_fbfxgjmx)
        Me.FirstGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FirstGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.FirstGroupBox.Name = StringResources.StringTable.ol99ukmDA(13152)
        Me.FirstGroupBox.Size = New System.Drawing.Size(221, 492)
        Me.FirstGroupBox.TabIndex = 0
        Me.FirstGroupBox.TabStop = False
        Me.FirstGroupBox.Text = StringResources.StringTable.ol99ukmDA(13190)
        '
        'SplitContainer_fbfxgjmx
        '
        Me.SplitContainer_fbfxgjmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_fbfxgjmx.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer_fbfxgjmx.Name = StringResources.StringTable.ol99ukmDA(38964)
        Me.SplitContainer_fbfxgjmx.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_fbfxgjmx.Panel1
        '
        Me.SplitContainer_fbfxgjmx.Panel1.Controls.Add(Me.FirstTreeList)
        '
        'SplitContainer_fbfxgjmx.Panel2
        '
        Me.SplitContainer_fbfxgjmx.Panel2.Controls.Add(Me.tlCharacter_fb)
        Me.SplitContainer_fbfxgjmx.Panel2Collapsed = True
        Me.SplitContainer_fbfxgjmx.Size = New System.Drawing.Size(215, 472)
        Me.SplitContainer_fbfxgjmx.SplitterDistance = 216
        Me.SplitContainer_fbfxgjmx.TabIndex = 1
        '
        'FirstTreeList
        '
        Me.FirstTreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn211, Me.TreeListColumn212, Me.TreeListColumn213})
        Me.FirstTreeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FirstTreeList.Location = New System.Drawing.Point(0, 0)
        Me.FirstTreeList.Name = StringResources.StringTable.ol99ukmDA(13228)
        Me.FirstTreeList.OptionsView.ShowIndicator = False
        Me.FirstTreeList.Size = New System.Drawing.Size(215, 472)
        Me.FirstTreeList.TabIndex = 0
        '
        'TreeListColumn211
        '
        Me.TreeListColumn211.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn211.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn211.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn211.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn211.Caption = StringResources.StringTable.ol99ukmDA(13252)
        Me.TreeListColumn211.FieldName = StringResources.StringTable.ol99ukmDA(13252)
        Me.TreeListColumn211.Name = StringResources.StringTable.ol99ukmDA(13270)
        Me.TreeListColumn211.OptionsColumn.AllowEdit = False
        Me.TreeListColumn211.OptionsColumn.AllowMove = False
        Me.TreeListColumn211.OptionsColumn.AllowSort = False
        Me.TreeListColumn211.OptionsFilter.AllowFilter = False
        Me.TreeListColumn211.Visible = True
        Me.TreeListColumn211.VisibleIndex = 0
        Me.TreeListColumn211.Width = 90
        '
        'TreeListColumn212
        '
        Me.TreeListColumn212.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn212.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn212.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn212.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn212.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn212.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn212.Name = StringResources.StringTable.ol99ukmDA(13308)
        Me.TreeListColumn212.OptionsColumn.AllowEdit = False
        Me.TreeListColumn212.OptionsColumn.AllowMove = False
        Me.TreeListColumn212.OptionsColumn.AllowSort = False
        Me.TreeListColumn212.OptionsFilter.AllowFilter = False
        Me.TreeListColumn212.Visible = True
        Me.TreeListColumn212.VisibleIndex = 1
        Me.TreeListColumn212.Width = 50
        '
        'TreeListColumn213
        '
        Me.TreeListColumn213.Caption = StringResources.StringTable.ol99ukmDA(13346)
        Me.TreeListColumn213.FieldName = StringResources.StringTable.ol99ukmDA(13346)
        Me.TreeListColumn213.Name = StringResources.StringTable.ol99ukmDA(13358)
        '
        'tlCharacter_fb
        '
        Me.tlCharacter_fb.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2})
        Me.tlCharacter_fb.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCharacter_fb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCharacter_fb.Location = New System.Drawing.Point(0, 0)
        Me.tlCharacter_fb.Name = StringResources.StringTable.ol99ukmDA(39014)
        Me.tlCharacter_fb.OptionsView.ShowIndicator = False
        Me.tlCharacter_fb.Size = New System.Drawing.Size(215, 252)
        Me.tlCharacter_fb.TabIndex = 7
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = StringResources.StringTable.ol99ukmDA(22168)
        Me.TreeListColumn1.FieldName = StringResources.StringTable.ol99ukmDA(22168)
        Me.TreeListColumn1.Name = StringResources.StringTable.ol99ukmDA(10860)
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 129
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.Caption = StringResources.StringTable.ol99ukmDA(12634)
        Me.TreeListColumn2.FieldName = StringResources.StringTable.ol99ukmDA(12634)
        Me.TreeListColumn2.Name = StringResources.StringTable.ol99ukmDA(10894)
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 135
        '
        'btnCheckCharacter
        '
        Me.btnCheckCharacter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCheckCharacter.Location = New System.Drawing.Point(8, 1)
        Me.btnCheckCharacter.Name = StringResources.StringTable.ol99ukmDA(39046)
        Me.btnCheckCharacter.Size = New System.Drawing.Size(65, 24)
        Me.btnCheckCharacter.TabIndex = 5
        Me.btnCheckCharacter.Text = StringResources.StringTable.ol99ukmDA(38194)
        Me.btnCheckCharacter.UseVisualStyleBackColor = True
        '
        'CollapseFirstButton
        '
        Me.CollapseFirstButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CollapseFirstButton.Location = New System.Drawing.Point(149, 1)
        Me.CollapseFirstButton.Name = StringResources.StringTable.ol99ukmDA(13396)
        Me.CollapseFirstButton.Size = New System.Drawing.Size(65, 24)
        Me.CollapseFirstButton.TabIndex = 4
        Me.CollapseFirstButton.Text = StringResources.StringTable.ol99ukmDA(12210)
        Me.CollapseFirstButton.UseVisualStyleBackColor = True
        '
        'ExpandFirstButton
        '
        Me.ExpandFirstButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExpandFirstButton.Location = New System.Drawing.Point(78, 1)
        Me.ExpandFirstButton.Name = StringResources.StringTable.ol99ukmDA(13438)
        Me.ExpandFirstButton.Size = New System.Drawing.Size(65, 24)
        Me.ExpandFirstButton.TabIndex = 3
        Me.ExpandFirstButton.Text = StringResources.StringTable.ol99ukmDA(12252)
        Me.ExpandFirstButton.UseVisualStyleBackColor = True
        '
        'ssFBFXQD_auto
        '
        Me.ssFBFXQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFBFXQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusFBFXQD_auto})
        Me.ssFBFXQD_auto.Location = New System.Drawing.Point(3, 499)
        Me.ssFBFXQD_auto.Name = StringResources.StringTable.ol99ukmDA(13476)
        Me.ssFBFXQD_auto.Size = New System.Drawing.Size(1145, 22)
        Me.ssFBFXQD_auto.TabIndex = 7
        Me.ssFBFXQD_auto.Text = StringResources.StringTable.ol99ukmDA(2202)
        Me.ssFBFXQD_auto.Visible = False
        '
        'tlstatusFBFXQD_auto
        '
        Me.tlstatusFBFXQD_auto.Name = StringResources.StringTable.ol99ukmDA(13506)
        Me.tlstatusFBFXQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.StatusStrip2)
        Me.TabPage2.Controls.Add(Me.TreeList3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = StringResources.StringTable.ol99ukmDA(13548)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = StringResources.StringTable.ol99ukmDA(4164)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 499)
        Me.StatusStrip2.Name = StringResources.StringTable.ol99ukmDA(13568)
        Me.StatusStrip2.Size = New System.Drawing.Size(1145, 22)
        Me.StatusStrip2.TabIndex = 8
        Me.StatusStrip2.Text = StringResources.StringTable.ol99ukmDA(2202)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = StringResources.StringTable.ol99ukmDA(13596)
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList3
        '
        Me.TreeList3.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn165, Me.TreeListColumn166, Me.TreeListColumn167, Me.TreeListColumn168, Me.TreeListColumn169, Me.TreeListColumn170, Me.TreeListColumn171, Me.TreeListColumn172, Me.TreeListColumn173, Me.TreeListColumn174})
        Me.TreeList3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList3.Location = New System.Drawing.Point(3, 3)
        Me.TreeList3.Name = StringResources.StringTable.ol99ukmDA(13642)
        Me.TreeList3.Size = New System.Drawing.Size(1145, 518)
        Me.TreeList3.TabIndex = 5
        '
        'TreeListColumn165
        '
        Me.TreeListColumn165.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn165.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn165.Name = StringResources.StringTable.ol99ukmDA(13664)
        Me.TreeListColumn165.OptionsColumn.AllowEdit = False
        Me.TreeListColumn165.OptionsColumn.AllowSort = False
        Me.TreeListColumn165.OptionsColumn.FixedWidth = True
        Me.TreeListColumn165.OptionsColumn.ReadOnly = True
        Me.TreeListColumn165.Visible = True
        Me.TreeListColumn165.VisibleIndex = 0
        Me.TreeListColumn165.Width = 60
        '
        'TreeListColumn166
        '
        Me.TreeListColumn166.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn166.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn166.Name = StringResources.StringTable.ol99ukmDA(13702)
        Me.TreeListColumn166.OptionsColumn.AllowEdit = False
        Me.TreeListColumn166.OptionsColumn.AllowSort = False
        Me.TreeListColumn166.OptionsColumn.FixedWidth = True
        Me.TreeListColumn166.OptionsColumn.ReadOnly = True
        Me.TreeListColumn166.Visible = True
        Me.TreeListColumn166.VisibleIndex = 1
        Me.TreeListColumn166.Width = 150
        '
        'TreeListColumn167
        '
        Me.TreeListColumn167.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn167.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn167.Name = StringResources.StringTable.ol99ukmDA(13740)
        Me.TreeListColumn167.OptionsColumn.AllowEdit = False
        Me.TreeListColumn167.OptionsColumn.AllowSort = False
        Me.TreeListColumn167.OptionsColumn.FixedWidth = True
        Me.TreeListColumn167.OptionsColumn.ReadOnly = True
        Me.TreeListColumn167.Visible = True
        Me.TreeListColumn167.VisibleIndex = 2
        Me.TreeListColumn167.Width = 150
        '
        'TreeListColumn168
        '
        Me.TreeListColumn168.Caption = StringResources.StringTable.ol99ukmDA(3954)
        Me.TreeListColumn168.FieldName = StringResources.StringTable.ol99ukmDA(3954)
        Me.TreeListColumn168.Name = StringResources.StringTable.ol99ukmDA(13778)
        Me.TreeListColumn168.OptionsColumn.AllowEdit = False
        Me.TreeListColumn168.OptionsColumn.AllowSort = False
        Me.TreeListColumn168.OptionsColumn.FixedWidth = True
        Me.TreeListColumn168.OptionsColumn.ReadOnly = True
        Me.TreeListColumn168.Visible = True
        Me.TreeListColumn168.VisibleIndex = 3
        Me.TreeListColumn168.Width = 546
        '
        'TreeListColumn169
        '
        Me.TreeListColumn169.Caption = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn169.FieldName = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn169.Name = StringResources.StringTable.ol99ukmDA(13816)
        Me.TreeListColumn169.OptionsColumn.AllowEdit = False
        Me.TreeListColumn169.OptionsColumn.AllowSort = False
        Me.TreeListColumn169.OptionsColumn.FixedWidth = True
        Me.TreeListColumn169.OptionsColumn.ReadOnly = True
        Me.TreeListColumn169.Visible = True
        Me.TreeListColumn169.VisibleIndex = 4
        Me.TreeListColumn169.Width = 93
        '
        'TreeListColumn170
        '
        Me.TreeListColumn170.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn170.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn170.Name = StringResources.StringTable.ol99ukmDA(13854)
        Me.TreeListColumn170.OptionsColumn.AllowEdit = False
        Me.TreeListColumn170.OptionsColumn.AllowSort = False
        Me.TreeListColumn170.OptionsColumn.ReadOnly = True
        Me.TreeListColumn170.Visible = True
        Me.TreeListColumn170.VisibleIndex = 5
        Me.TreeListColumn170.Width = 163
        '
        'TreeListColumn171
        '
        Me.TreeListColumn171.Caption = StringResources.StringTable.ol99ukmDA(4504)
        Me.TreeListColumn171.FieldName = StringResources.StringTable.ol99ukmDA(4504)
        Me.TreeListColumn171.Name = StringResources.StringTable.ol99ukmDA(13892)
        '
        'TreeListColumn172
        '
        Me.TreeListColumn172.Caption = StringResources.StringTable.ol99ukmDA(4540)
        Me.TreeListColumn172.FieldName = StringResources.StringTable.ol99ukmDA(4540)
        Me.TreeListColumn172.Name = StringResources.StringTable.ol99ukmDA(13930)
        '
        'TreeListColumn173
        '
        Me.TreeListColumn173.Caption = StringResources.StringTable.ol99ukmDA(4578)
        Me.TreeListColumn173.FieldName = StringResources.StringTable.ol99ukmDA(4578)
        Me.TreeListColumn173.Name = StringResources.StringTable.ol99ukmDA(13968)
        Me.TreeListColumn173.OptionsColumn.AllowEdit = False
        Me.TreeListColumn173.OptionsColumn.AllowMove = False
        Me.TreeListColumn173.OptionsColumn.AllowSort = False
        Me.TreeListColumn173.OptionsColumn.ReadOnly = True
        Me.TreeListColumn173.Width = 162
        '
        'TreeListColumn174
        '
        Me.TreeListColumn174.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn174.FieldName = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn174.Name = StringResources.StringTable.ol99ukmDA(14006)
        Me.TreeListColumn174.OptionsColumn.AllowEdit = False
        Me.TreeListColumn174.OptionsColumn.AllowMove = False
        Me.TreeListColumn174.OptionsColumn.AllowSort = False
        Me.TreeListColumn174.OptionsColumn.ReadOnly = True
        Me.TreeListColumn174.Width = 162
        '
        'tabCSQD_auto
        '
        Me.tabCSQD_auto.Controls.Add(Me.SplitContainer_csqdmx)
        Me.tabCSQD_auto.Controls.Add(Me.ssCSQD_auto)
        Me.tabCSQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabCSQD_auto.Name = StringResources.StringTable.ol99ukmDA(14044)
        Me.tabCSQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabCSQD_auto.TabIndex = 2
        Me.tabCSQD_auto.Text = StringResources.StringTable.ol99ukmDA(3612)
        Me.tabCSQD_auto.UseVisualStyleBackColor = True
        '
        'SplitContainer_csqdmx
        '
        Me.SplitContainer_csqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_csqdmx.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_csqdmx.Name = StringResources.StringTable.ol99ukmDA(14072)
        '
        'SplitContainer_csqdmx.Panel1
        '
        Me.SplitContainer_csqdmx.Panel1.Controls.Add(Me.tlCSQD_auto)
        '
        'SplitContainer_csqdmx.Panel2
        '
        Me.SplitContainer_csqdmx.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer_csqdmx.Panel2Collapsed = True
        Me.SplitContainer_csqdmx.Size = New System.Drawing.Size(1151, 524)
        Me.SplitContainer_csqdmx.SplitterDistance = 932
        Me.SplitContainer_csqdmx.SplitterWidth = 1
        Me.SplitContainer_csqdmx.TabIndex = 9
        '
        'tlCSQD_auto
        '
        Me.tlCSQD_auto.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand1, Me.treeListBand2, Me.treeListBand3, Me.treeListBand4, Me.treeListBand5, Me.treeListBand6, Me.treeListBand7})
        Me.tlCSQD_auto.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn175, Me.TreeListColumn176, Me.TreeListColumn177, Me.TreeListColumn179, Me.TreeListColumn178, Me.TreeListColumn181, Me.TreeListColumn182, Me.TreeListColumn209, Me.TreeListColumn217})
        Me.tlCSQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCSQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCSQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.tlCSQD_auto.Name = StringResources.StringTable.ol99ukmDA(14118)
        Me.tlCSQD_auto.OptionsCustomization.AllowColumnMoving = False
        Me.tlCSQD_auto.OptionsView.ShowColumns = False
        Me.tlCSQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tlCSQD_auto.TabIndex = 4
        '
        'treeListBand1
        '
        Me.treeListBand1.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand1.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.treeListBand1.Columns.Add(Me.TreeListColumn175)
        Me.treeListBand1.Name = StringResources.StringTable.ol99ukmDA(39084)
        Me.treeListBand1.OptionsBand.AllowMove = False
        Me.treeListBand1.Width = 67
        '
        'TreeListColumn175
        '
        Me.TreeListColumn175.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn175.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn175.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn175.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn175.Name = StringResources.StringTable.ol99ukmDA(14144)
        Me.TreeListColumn175.OptionsColumn.AllowEdit = False
        Me.TreeListColumn175.OptionsColumn.AllowMove = False
        Me.TreeListColumn175.OptionsColumn.AllowSort = False
        Me.TreeListColumn175.OptionsColumn.FixedWidth = True
        Me.TreeListColumn175.OptionsColumn.ReadOnly = True
        Me.TreeListColumn175.Visible = True
        Me.TreeListColumn175.VisibleIndex = 0
        Me.TreeListColumn175.Width = 67
        '
        'treeListBand2
        '
        Me.treeListBand2.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand2.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.treeListBand2.Columns.Add(Me.TreeListColumn176)
        Me.treeListBand2.Name = StringResources.StringTable.ol99ukmDA(39114)
        Me.treeListBand2.OptionsBand.AllowMove = False
        Me.treeListBand2.Width = 154
        '
        'TreeListColumn176
        '
        Me.TreeListColumn176.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn176.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn176.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn176.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn176.Name = StringResources.StringTable.ol99ukmDA(14182)
        Me.TreeListColumn176.OptionsColumn.AllowEdit = False
        Me.TreeListColumn176.OptionsColumn.AllowMove = False
        Me.TreeListColumn176.OptionsColumn.AllowSort = False
        Me.TreeListColumn176.OptionsColumn.FixedWidth = True
        Me.TreeListColumn176.OptionsColumn.ReadOnly = True
        Me.TreeListColumn176.Visible = True
        Me.TreeListColumn176.VisibleIndex = 1
        Me.TreeListColumn176.Width = 154
        '
        'treeListBand3
        '
        Me.treeListBand3.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand3.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.treeListBand3.Columns.Add(Me.TreeListColumn177)
        Me.treeListBand3.Name = StringResources.StringTable.ol99ukmDA(39144)
        Me.treeListBand3.OptionsBand.AllowMove = False
        Me.treeListBand3.Width = 156
        '
        'TreeListColumn177
        '
        Me.TreeListColumn177.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn177.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn177.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn177.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn177.Name = StringResources.StringTable.ol99ukmDA(14220)
        Me.TreeListColumn177.OptionsColumn.AllowEdit = False
        Me.TreeListColumn177.OptionsColumn.AllowMove = False
        Me.TreeListColumn177.OptionsColumn.AllowSort = False
        Me.TreeListColumn177.OptionsColumn.FixedWidth = True
        Me.TreeListColumn177.OptionsColumn.ReadOnly = True
        Me.TreeListColumn177.Visible = True
        Me.TreeListColumn177.VisibleIndex = 2
        Me.TreeListColumn177.Width = 156
        '
        'treeListBand4
        '
        Me.treeListBand4.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand4.Caption = StringResources.StringTable.ol99ukmDA(38636)
        Me.treeListBand4.Columns.Add(Me.TreeListColumn179)
        Me.treeListBand4.Name = StringResources.StringTable.ol99ukmDA(39174)
        Me.treeListBand4.OptionsBand.AllowMove = False
        Me.treeListBand4.Width = 269
        '
        'TreeListColumn179
        '
        Me.TreeListColumn179.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn179.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn179.Caption = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListColumn179.FieldName = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListColumn179.Name = StringResources.StringTable.ol99ukmDA(14296)
        Me.TreeListColumn179.OptionsColumn.AllowEdit = False
        Me.TreeListColumn179.OptionsColumn.AllowMove = False
        Me.TreeListColumn179.OptionsColumn.AllowSort = False
        Me.TreeListColumn179.OptionsColumn.FixedWidth = True
        Me.TreeListColumn179.OptionsColumn.ReadOnly = True
        Me.TreeListColumn179.Visible = True
        Me.TreeListColumn179.VisibleIndex = 3
        Me.TreeListColumn179.Width = 269
        '
        'treeListBand5
        '
        Me.treeListBand5.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand5.Caption = StringResources.StringTable.ol99ukmDA(38684)
        Me.treeListBand5.Columns.Add(Me.TreeListColumn178)
        Me.treeListBand5.Name = StringResources.StringTable.ol99ukmDA(39204)
        Me.treeListBand5.OptionsBand.AllowMove = False
        Me.treeListBand5.Width = 97
        '
        'TreeListColumn178
        '
        Me.TreeListColumn178.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn178.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn178.Caption = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListColumn178.FieldName = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListColumn178.Name = StringResources.StringTable.ol99ukmDA(14258)
        Me.TreeListColumn178.OptionsColumn.AllowEdit = False
        Me.TreeListColumn178.OptionsColumn.AllowMove = False
        Me.TreeListColumn178.OptionsColumn.AllowSort = False
        Me.TreeListColumn178.OptionsColumn.FixedWidth = True
        Me.TreeListColumn178.OptionsColumn.ReadOnly = True
        Me.TreeListColumn178.Visible = True
        Me.TreeListColumn178.VisibleIndex = 4
        Me.TreeListColumn178.Width = 97
        '
        'treeListBand6
        '
        Me.treeListBand6.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand6.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.treeListBand6.Columns.Add(Me.TreeListColumn181)
        Me.treeListBand6.Name = StringResources.StringTable.ol99ukmDA(39234)
        Me.treeListBand6.OptionsBand.AllowMove = False
        Me.treeListBand6.Width = 93
        '
        'TreeListColumn181
        '
        Me.TreeListColumn181.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn181.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.TreeListColumn181.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn181.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn181.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn181.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn181.Name = StringResources.StringTable.ol99ukmDA(14372)
        Me.TreeListColumn181.OptionsColumn.AllowEdit = False
        Me.TreeListColumn181.OptionsColumn.AllowMove = False
        Me.TreeListColumn181.OptionsColumn.AllowSort = False
        Me.TreeListColumn181.OptionsColumn.FixedWidth = True
        Me.TreeListColumn181.Visible = True
        Me.TreeListColumn181.VisibleIndex = 5
        Me.TreeListColumn181.Width = 93
        '
        'treeListBand7
        '
        Me.treeListBand7.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand7.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand30, Me.treeListBand31, Me.treeListBand32})
        Me.treeListBand7.Caption = StringResources.StringTable.ol99ukmDA(38760)
        Me.treeListBand7.Name = StringResources.StringTable.ol99ukmDA(39264)
        Me.treeListBand7.OptionsBand.AllowMove = False
        Me.treeListBand7.Width = 297
        '
        'treeListBand30
        '
        Me.treeListBand30.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand30.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand30.Caption = StringResources.StringTable.ol99ukmDA(38806)
        Me.treeListBand30.Columns.Add(Me.TreeListColumn182)
        Me.treeListBand30.Name = StringResources.StringTable.ol99ukmDA(39294)
        Me.treeListBand30.OptionsBand.AllowMove = False
        '
        'TreeListColumn182
        '
        Me.TreeListColumn182.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn182.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn182.Caption = StringResources.StringTable.ol99ukmDA(38806)
        Me.TreeListColumn182.FieldName = StringResources.StringTable.ol99ukmDA(38806)
        Me.TreeListColumn182.Name = StringResources.StringTable.ol99ukmDA(14410)
        Me.TreeListColumn182.OptionsColumn.AllowEdit = False
        Me.TreeListColumn182.OptionsColumn.AllowMove = False
        Me.TreeListColumn182.OptionsColumn.AllowSort = False
        Me.TreeListColumn182.OptionsColumn.FixedWidth = True
        Me.TreeListColumn182.Visible = True
        Me.TreeListColumn182.VisibleIndex = 6
        Me.TreeListColumn182.Width = 109
        '
        'treeListBand31
        '
        Me.treeListBand31.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand31.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand31.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.treeListBand31.Columns.Add(Me.TreeListColumn209)
        Me.treeListBand31.Name = StringResources.StringTable.ol99ukmDA(39326)
        Me.treeListBand31.OptionsBand.AllowMove = False
        '
        'TreeListColumn209
        '
        Me.TreeListColumn209.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn209.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn209.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn209.FieldName = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn209.Name = StringResources.StringTable.ol99ukmDA(14448)
        Me.TreeListColumn209.OptionsColumn.AllowEdit = False
        Me.TreeListColumn209.OptionsColumn.AllowMove = False
        Me.TreeListColumn209.OptionsColumn.AllowSort = False
        Me.TreeListColumn209.OptionsColumn.FixedWidth = True
        Me.TreeListColumn209.Visible = True
        Me.TreeListColumn209.VisibleIndex = 7
        Me.TreeListColumn209.Width = 95
        '
        'treeListBand32
        '
        Me.treeListBand32.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand32.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand32.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand33})
        Me.treeListBand32.Caption = StringResources.StringTable.ol99ukmDA(38882)
        Me.treeListBand32.Name = StringResources.StringTable.ol99ukmDA(39358)
        Me.treeListBand32.OptionsBand.AllowMove = False
        '
        'treeListBand33
        '
        Me.treeListBand33.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand33.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand33.Caption = StringResources.StringTable.ol99ukmDA(38922)
        Me.treeListBand33.Columns.Add(Me.TreeListColumn217)
        Me.treeListBand33.Name = StringResources.StringTable.ol99ukmDA(39390)
        Me.treeListBand33.OptionsBand.AllowMove = False
        '
        'TreeListColumn217
        '
        Me.TreeListColumn217.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn217.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn217.Caption = StringResources.StringTable.ol99ukmDA(38922)
        Me.TreeListColumn217.FieldName = StringResources.StringTable.ol99ukmDA(38922)
        Me.TreeListColumn217.Name = StringResources.StringTable.ol99ukmDA(14486)
        Me.TreeListColumn217.OptionsColumn.AllowEdit = False
        Me.TreeListColumn217.OptionsColumn.AllowMove = False
        Me.TreeListColumn217.OptionsColumn.AllowSort = False
        Me.TreeListColumn217.OptionsColumn.FixedWidth = True
        Me.TreeListColumn217.Visible = True
        Me.TreeListColumn217.VisibleIndex = 8
        Me.TreeListColumn217.Width = 93
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = StringResources.StringTable.ol99ukmDA(14676)
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SecondGroupBox)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnCSCharacter)
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnCollapseCsqdmx)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ExpandSecondButton)
        Me.SplitContainer3.Size = New System.Drawing.Size(218, 524)
        Me.SplitContainer3.SplitterDistance = 498
        Me.SplitContainer3.SplitterWidth = 1
        Me.SplitContainer3.TabIndex = 0
        '
        'SecondGroupBox
        '
        Me.SecondGroupBox.Controls.Add(Me.SplitContainer_csgjmx)
        Me.SecondGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.SecondGroupBox.Name = StringResources.StringTable.ol99ukmDA(14710)
        Me.SecondGroupBox.Size = New System.Drawing.Size(218, 498)
        Me.SecondGroupBox.TabIndex = 1
        Me.SecondGroupBox.TabStop = False
        Me.SecondGroupBox.Text = StringResources.StringTable.ol99ukmDA(13190)
        '
        'SecondTreeList
        '
        Me.SecondTreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn214, Me.TreeListColumn215, Me.TreeListColumn216})
        Me.SecondTreeList.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondTreeList.Location = New System.Drawing.Point(0, 0)
        Me.SecondTreeList.Name = StringResources.StringTable.ol99ukmDA(14744)
        Me.SecondTreeList.OptionsView.ShowIndicator = False
        Me.SecondTreeList.Size = New System.Drawing.Size(212, 478)
        Me.SecondTreeList.TabIndex = 0
        '
        'TreeListColumn214
        '
        Me.TreeListColumn214.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn214.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn214.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn214.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn214.Caption = StringResources.StringTable.ol99ukmDA(13252)
        Me.TreeListColumn214.FieldName = StringResources.StringTable.ol99ukmDA(14764)
        Me.TreeListColumn214.Name = StringResources.StringTable.ol99ukmDA(14796)
        Me.TreeListColumn214.OptionsColumn.AllowEdit = False
        Me.TreeListColumn214.OptionsColumn.AllowMove = False
        Me.TreeListColumn214.OptionsColumn.AllowSort = False
        Me.TreeListColumn214.OptionsFilter.AllowFilter = False
        Me.TreeListColumn214.Visible = True
        Me.TreeListColumn214.VisibleIndex = 0
        Me.TreeListColumn214.Width = 90
        '
        'TreeListColumn215
        '
        Me.TreeListColumn215.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn215.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn215.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn215.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn215.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn215.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn215.Name = StringResources.StringTable.ol99ukmDA(14834)
        Me.TreeListColumn215.OptionsColumn.AllowEdit = False
        Me.TreeListColumn215.OptionsColumn.AllowMove = False
        Me.TreeListColumn215.OptionsColumn.AllowSort = False
        Me.TreeListColumn215.OptionsFilter.AllowFilter = False
        Me.TreeListColumn215.Visible = True
        Me.TreeListColumn215.VisibleIndex = 1
        Me.TreeListColumn215.Width = 50
        '
        'TreeListColumn216
        '
        Me.TreeListColumn216.Caption = StringResources.StringTable.ol99ukmDA(13346)
        Me.TreeListColumn216.FieldName = StringResources.StringTable.ol99ukmDA(13346)
        Me.TreeListColumn216.Name = StringResources.StringTable.ol99ukmDA(14872)
        '
        'btnCollapseCsqdmx
        '
        Me.btnCollapseCsqdmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollapseCsqdmx.Location = New System.Drawing.Point(146, 1)
        Me.btnCollapseCsqdmx.Name = StringResources.StringTable.ol99ukmDA(14910)
        Me.btnCollapseCsqdmx.Size = New System.Drawing.Size(65, 24)
        Me.btnCollapseCsqdmx.TabIndex = 4
        Me.btnCollapseCsqdmx.Text = StringResources.StringTable.ol99ukmDA(12210)
        Me.btnCollapseCsqdmx.UseVisualStyleBackColor = True
        '
        'ExpandSecondButton
        '
        Me.ExpandSecondButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExpandSecondButton.Location = New System.Drawing.Point(76, 1)
        Me.ExpandSecondButton.Name = StringResources.StringTable.ol99ukmDA(14948)
        Me.ExpandSecondButton.Size = New System.Drawing.Size(65, 24)
        Me.ExpandSecondButton.TabIndex = 3
        Me.ExpandSecondButton.Text = StringResources.StringTable.ol99ukmDA(12252)
        Me.ExpandSecondButton.UseVisualStyleBackColor = True
        '
        'ssCSQD_auto
        '
        Me.ssCSQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCSQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusCSQD_auto})
        Me.ssCSQD_auto.Location = New System.Drawing.Point(0, 502)
        Me.ssCSQD_auto.Name = StringResources.StringTable.ol99ukmDA(14982)
        Me.ssCSQD_auto.Size = New System.Drawing.Size(1151, 22)
        Me.ssCSQD_auto.TabIndex = 8
        Me.ssCSQD_auto.Text = StringResources.StringTable.ol99ukmDA(2202)
        Me.ssCSQD_auto.Visible = False
        '
        'tlstatusCSQD_auto
        '
        Me.tlstatusCSQD_auto.Name = StringResources.StringTable.ol99ukmDA(15008)
        Me.tlstatusCSQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StatusStrip4)
        Me.TabPage4.Controls.Add(Me.TreeList5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = StringResources.StringTable.ol99ukmDA(15046)
        Me.TabPage4.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = StringResources.StringTable.ol99ukmDA(5118)
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'StatusStrip4
        '
        Me.StatusStrip4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip4.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip4.Name = StringResources.StringTable.ol99ukmDA(15066)
        Me.StatusStrip4.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip4.TabIndex = 8
        Me.StatusStrip4.Text = StringResources.StringTable.ol99ukmDA(2202)
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = StringResources.StringTable.ol99ukmDA(15094)
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList5
        '
        Me.TreeList5.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn183, Me.TreeListColumn184, Me.TreeListColumn185, Me.TreeListColumn186, Me.TreeListColumn187, Me.TreeListColumn188, Me.TreeListColumn189, Me.TreeListColumn190, Me.TreeListColumn191, Me.TreeListColumn192})
        Me.TreeList5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList5.Location = New System.Drawing.Point(0, 0)
        Me.TreeList5.Name = StringResources.StringTable.ol99ukmDA(15140)
        Me.TreeList5.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList5.TabIndex = 5
        '
        'TreeListColumn183
        '
        Me.TreeListColumn183.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn183.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn183.Name = StringResources.StringTable.ol99ukmDA(15162)
        Me.TreeListColumn183.OptionsColumn.AllowEdit = False
        Me.TreeListColumn183.OptionsColumn.AllowSort = False
        Me.TreeListColumn183.OptionsColumn.FixedWidth = True
        Me.TreeListColumn183.OptionsColumn.ReadOnly = True
        Me.TreeListColumn183.Visible = True
        Me.TreeListColumn183.VisibleIndex = 0
        Me.TreeListColumn183.Width = 60
        '
        'TreeListColumn184
        '
        Me.TreeListColumn184.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn184.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn184.Name = StringResources.StringTable.ol99ukmDA(15200)
        Me.TreeListColumn184.OptionsColumn.AllowEdit = False
        Me.TreeListColumn184.OptionsColumn.AllowSort = False
        Me.TreeListColumn184.OptionsColumn.FixedWidth = True
        Me.TreeListColumn184.OptionsColumn.ReadOnly = True
        Me.TreeListColumn184.Visible = True
        Me.TreeListColumn184.VisibleIndex = 1
        Me.TreeListColumn184.Width = 150
        '
        'TreeListColumn185
        '
        Me.TreeListColumn185.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn185.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn185.Name = StringResources.StringTable.ol99ukmDA(15238)
        Me.TreeListColumn185.OptionsColumn.AllowEdit = False
        Me.TreeListColumn185.OptionsColumn.AllowSort = False
        Me.TreeListColumn185.OptionsColumn.FixedWidth = True
        Me.TreeListColumn185.OptionsColumn.ReadOnly = True
        Me.TreeListColumn185.Visible = True
        Me.TreeListColumn185.VisibleIndex = 2
        Me.TreeListColumn185.Width = 197
        '
        'TreeListColumn186
        '
        Me.TreeListColumn186.Caption = StringResources.StringTable.ol99ukmDA(3954)
        Me.TreeListColumn186.FieldName = StringResources.StringTable.ol99ukmDA(3954)
        Me.TreeListColumn186.Name = StringResources.StringTable.ol99ukmDA(15276)
        Me.TreeListColumn186.OptionsColumn.AllowEdit = False
        Me.TreeListColumn186.OptionsColumn.AllowSort = False
        Me.TreeListColumn186.OptionsColumn.FixedWidth = True
        Me.TreeListColumn186.OptionsColumn.ReadOnly = True
        Me.TreeListColumn186.Visible = True
        Me.TreeListColumn186.VisibleIndex = 3
        Me.TreeListColumn186.Width = 431
        '
        'TreeListColumn187
        '
        Me.TreeListColumn187.Caption = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn187.FieldName = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn187.Name = StringResources.StringTable.ol99ukmDA(15314)
        Me.TreeListColumn187.OptionsColumn.AllowEdit = False
        Me.TreeListColumn187.OptionsColumn.AllowSort = False
        Me.TreeListColumn187.OptionsColumn.FixedWidth = True
        Me.TreeListColumn187.OptionsColumn.ReadOnly = True
        Me.TreeListColumn187.Visible = True
        Me.TreeListColumn187.VisibleIndex = 4
        Me.TreeListColumn187.Width = 123
        '
        'TreeListColumn188
        '
        Me.TreeListColumn188.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn188.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn188.Name = StringResources.StringTable.ol99ukmDA(15352)
        Me.TreeListColumn188.OptionsColumn.AllowEdit = False
        Me.TreeListColumn188.OptionsColumn.AllowSort = False
        Me.TreeListColumn188.OptionsColumn.ReadOnly = True
        Me.TreeListColumn188.Visible = True
        Me.TreeListColumn188.VisibleIndex = 5
        Me.TreeListColumn188.Width = 178
        '
        'TreeListColumn189
        '
        Me.TreeListColumn189.Caption = StringResources.StringTable.ol99ukmDA(5466)
        Me.TreeListColumn189.FieldName = StringResources.StringTable.ol99ukmDA(5466)
        Me.TreeListColumn189.Name = StringResources.StringTable.ol99ukmDA(15390)
        '
        'TreeListColumn190
        '
        Me.TreeListColumn190.Caption = StringResources.StringTable.ol99ukmDA(5504)
        Me.TreeListColumn190.FieldName = StringResources.StringTable.ol99ukmDA(5504)
        Me.TreeListColumn190.Name = StringResources.StringTable.ol99ukmDA(15428)
        '
        'TreeListColumn191
        '
        Me.TreeListColumn191.Caption = StringResources.StringTable.ol99ukmDA(4578)
        Me.TreeListColumn191.FieldName = StringResources.StringTable.ol99ukmDA(4578)
        Me.TreeListColumn191.Name = StringResources.StringTable.ol99ukmDA(15466)
        Me.TreeListColumn191.OptionsColumn.AllowEdit = False
        Me.TreeListColumn191.OptionsColumn.AllowMove = False
        Me.TreeListColumn191.OptionsColumn.AllowSort = False
        Me.TreeListColumn191.OptionsColumn.ReadOnly = True
        Me.TreeListColumn191.Width = 177
        '
        'TreeListColumn192
        '
        Me.TreeListColumn192.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn192.FieldName = StringResources.StringTable.ol99ukmDA(4624)
        Me.TreeListColumn192.Name = StringResources.StringTable.ol99ukmDA(15504)
        Me.TreeListColumn192.OptionsColumn.AllowEdit = False
        Me.TreeListColumn192.OptionsColumn.AllowMove = False
        Me.TreeListColumn192.OptionsColumn.AllowSort = False
        Me.TreeListColumn192.OptionsColumn.ReadOnly = True
        Me.TreeListColumn192.Width = 176
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.StatusStrip5)
        Me.TabPage5.Controls.Add(Me.TreeList6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = StringResources.StringTable.ol99ukmDA(15542)
        Me.TabPage5.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = StringResources.StringTable.ol99ukmDA(5638)
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'StatusStrip5
        '
        Me.StatusStrip5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel5})
        Me.StatusStrip5.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip5.Name = StringResources.StringTable.ol99ukmDA(15562)
        Me.StatusStrip5.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip5.TabIndex = 8
        Me.StatusStrip5.Text = StringResources.StringTable.ol99ukmDA(2202)
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = StringResources.StringTable.ol99ukmDA(15590)
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList6
        '
        Me.TreeList6.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn193, Me.TreeListColumn194, Me.TreeListColumn195, Me.TreeListColumn196, Me.TreeListColumn197, Me.TreeListColumn198, Me.TreeListColumn199})
        Me.TreeList6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList6.Location = New System.Drawing.Point(0, 0)
        Me.TreeList6.Name = StringResources.StringTable.ol99ukmDA(15636)
        Me.TreeList6.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList6.TabIndex = 6
        '
        'TreeListColumn193
        '
        Me.TreeListColumn193.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn193.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn193.Name = StringResources.StringTable.ol99ukmDA(15658)
        Me.TreeListColumn193.OptionsColumn.AllowEdit = False
        Me.TreeListColumn193.OptionsColumn.AllowSort = False
        Me.TreeListColumn193.OptionsColumn.FixedWidth = True
        Me.TreeListColumn193.OptionsColumn.ReadOnly = True
        Me.TreeListColumn193.Visible = True
        Me.TreeListColumn193.VisibleIndex = 0
        Me.TreeListColumn193.Width = 60
        '
        'TreeListColumn194
        '
        Me.TreeListColumn194.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn194.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn194.Name = StringResources.StringTable.ol99ukmDA(15696)
        Me.TreeListColumn194.OptionsColumn.AllowEdit = False
        Me.TreeListColumn194.OptionsColumn.AllowSort = False
        Me.TreeListColumn194.OptionsColumn.FixedWidth = True
        Me.TreeListColumn194.OptionsColumn.ReadOnly = True
        Me.TreeListColumn194.Visible = True
        Me.TreeListColumn194.VisibleIndex = 1
        Me.TreeListColumn194.Width = 150
        '
        'TreeListColumn195
        '
        Me.TreeListColumn195.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn195.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn195.Name = StringResources.StringTable.ol99ukmDA(15734)
        Me.TreeListColumn195.OptionsColumn.AllowEdit = False
        Me.TreeListColumn195.OptionsColumn.AllowSort = False
        Me.TreeListColumn195.OptionsColumn.FixedWidth = True
        Me.TreeListColumn195.OptionsColumn.ReadOnly = True
        Me.TreeListColumn195.Visible = True
        Me.TreeListColumn195.VisibleIndex = 2
        Me.TreeListColumn195.Width = 150
        '
        'TreeListColumn196
        '
        Me.TreeListColumn196.Caption = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn196.FieldName = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn196.Name = StringResources.StringTable.ol99ukmDA(15772)
        Me.TreeListColumn196.OptionsColumn.AllowEdit = False
        Me.TreeListColumn196.OptionsColumn.AllowSort = False
        Me.TreeListColumn196.OptionsColumn.FixedWidth = True
        Me.TreeListColumn196.OptionsColumn.ReadOnly = True
        Me.TreeListColumn196.Visible = True
        Me.TreeListColumn196.VisibleIndex = 3
        Me.TreeListColumn196.Width = 50
        '
        'TreeListColumn197
        '
        Me.TreeListColumn197.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn197.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn197.Name = StringResources.StringTable.ol99ukmDA(15810)
        Me.TreeListColumn197.OptionsColumn.AllowEdit = False
        Me.TreeListColumn197.OptionsColumn.AllowSort = False
        Me.TreeListColumn197.OptionsColumn.ReadOnly = True
        Me.TreeListColumn197.Visible = True
        Me.TreeListColumn197.VisibleIndex = 4
        '
        'TreeListColumn198
        '
        Me.TreeListColumn198.Caption = StringResources.StringTable.ol99ukmDA(5916)
        Me.TreeListColumn198.FieldName = StringResources.StringTable.ol99ukmDA(5916)
        Me.TreeListColumn198.Name = StringResources.StringTable.ol99ukmDA(15848)
        '
        'TreeListColumn199
        '
        Me.TreeListColumn199.Caption = StringResources.StringTable.ol99ukmDA(5954)
        Me.TreeListColumn199.FieldName = StringResources.StringTable.ol99ukmDA(5954)
        Me.TreeListColumn199.Name = StringResources.StringTable.ol99ukmDA(15886)
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.StatusStrip6)
        Me.TabPage6.Controls.Add(Me.TreeList7)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = StringResources.StringTable.ol99ukmDA(15924)
        Me.TabPage6.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = StringResources.StringTable.ol99ukmDA(6016)
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'StatusStrip6
        '
        Me.StatusStrip6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel6})
        Me.StatusStrip6.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip6.Name = StringResources.StringTable.ol99ukmDA(15944)
        Me.StatusStrip6.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip6.TabIndex = 8
        Me.StatusStrip6.Text = StringResources.StringTable.ol99ukmDA(2202)
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = StringResources.StringTable.ol99ukmDA(15972)
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList7
        '
        Me.TreeList7.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn200, Me.TreeListColumn201, Me.TreeListColumn202, Me.TreeListColumn203, Me.TreeListColumn204, Me.TreeListColumn205, Me.TreeListColumn206})
        Me.TreeList7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList7.Location = New System.Drawing.Point(0, 0)
        Me.TreeList7.Name = StringResources.StringTable.ol99ukmDA(16018)
        Me.TreeList7.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList7.TabIndex = 7
        '
        'TreeListColumn200
        '
        Me.TreeListColumn200.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn200.FieldName = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListColumn200.Name = StringResources.StringTable.ol99ukmDA(16040)
        Me.TreeListColumn200.OptionsColumn.AllowEdit = False
        Me.TreeListColumn200.OptionsColumn.AllowSort = False
        Me.TreeListColumn200.OptionsColumn.FixedWidth = True
        Me.TreeListColumn200.OptionsColumn.ReadOnly = True
        Me.TreeListColumn200.Visible = True
        Me.TreeListColumn200.VisibleIndex = 0
        Me.TreeListColumn200.Width = 60
        '
        'TreeListColumn201
        '
        Me.TreeListColumn201.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn201.FieldName = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListColumn201.Name = StringResources.StringTable.ol99ukmDA(16078)
        Me.TreeListColumn201.OptionsColumn.AllowEdit = False
        Me.TreeListColumn201.OptionsColumn.AllowSort = False
        Me.TreeListColumn201.OptionsColumn.FixedWidth = True
        Me.TreeListColumn201.OptionsColumn.ReadOnly = True
        Me.TreeListColumn201.Visible = True
        Me.TreeListColumn201.VisibleIndex = 1
        Me.TreeListColumn201.Width = 200
        '
        'TreeListColumn202
        '
        Me.TreeListColumn202.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn202.FieldName = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListColumn202.Name = StringResources.StringTable.ol99ukmDA(16116)
        Me.TreeListColumn202.OptionsColumn.AllowEdit = False
        Me.TreeListColumn202.OptionsColumn.AllowSort = False
        Me.TreeListColumn202.OptionsColumn.FixedWidth = True
        Me.TreeListColumn202.OptionsColumn.ReadOnly = True
        Me.TreeListColumn202.Visible = True
        Me.TreeListColumn202.VisibleIndex = 2
        Me.TreeListColumn202.Width = 200
        '
        'TreeListColumn203
        '
        Me.TreeListColumn203.Caption = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn203.FieldName = StringResources.StringTable.ol99ukmDA(1692)
        Me.TreeListColumn203.Name = StringResources.StringTable.ol99ukmDA(16154)
        Me.TreeListColumn203.OptionsColumn.AllowEdit = False
        Me.TreeListColumn203.OptionsColumn.AllowSort = False
        Me.TreeListColumn203.OptionsColumn.FixedWidth = True
        Me.TreeListColumn203.OptionsColumn.ReadOnly = True
        Me.TreeListColumn203.Visible = True
        Me.TreeListColumn203.VisibleIndex = 3
        Me.TreeListColumn203.Width = 50
        '
        'TreeListColumn204
        '
        Me.TreeListColumn204.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn204.FieldName = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListColumn204.Name = StringResources.StringTable.ol99ukmDA(16192)
        Me.TreeListColumn204.OptionsColumn.AllowEdit = False
        Me.TreeListColumn204.OptionsColumn.AllowSort = False
        Me.TreeListColumn204.OptionsColumn.ReadOnly = True
        Me.TreeListColumn204.Visible = True
        Me.TreeListColumn204.VisibleIndex = 4
        '
        'TreeListColumn205
        '
        Me.TreeListColumn205.Caption = StringResources.StringTable.ol99ukmDA(6290)
        Me.TreeListColumn205.FieldName = StringResources.StringTable.ol99ukmDA(6290)
        Me.TreeListColumn205.Name = StringResources.StringTable.ol99ukmDA(16230)
        '
        'TreeListColumn206
        '
        Me.TreeListColumn206.Caption = StringResources.StringTable.ol99ukmDA(6328)
        Me.TreeListColumn206.FieldName = StringResources.StringTable.ol99ukmDA(6328)
        Me.TreeListColumn206.Name = StringResources.StringTable.ol99ukmDA(16268)
        '
        'TreeListColumn224
        '
        Me.TreeListColumn224.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn224.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn224.Caption = StringResources.StringTable.ol99ukmDA(13022)
        Me.TreeListColumn224.FieldName = StringResources.StringTable.ol99ukmDA(13022)
        Me.TreeListColumn224.Name = StringResources.StringTable.ol99ukmDA(13034)
        Me.TreeListColumn224.Visible = True
        Me.TreeListColumn224.VisibleIndex = 6
        Me.TreeListColumn224.Width = 61
        '
        'TreeListColumn223
        '
        Me.TreeListColumn223.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn223.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn223.Caption = StringResources.StringTable.ol99ukmDA(12972)
        Me.TreeListColumn223.FieldName = StringResources.StringTable.ol99ukmDA(12972)
        Me.TreeListColumn223.Name = StringResources.StringTable.ol99ukmDA(12984)
        Me.TreeListColumn223.OptionsColumn.AllowEdit = False
        Me.TreeListColumn223.OptionsColumn.AllowMove = False
        Me.TreeListColumn223.OptionsColumn.AllowSort = False
        Me.TreeListColumn223.OptionsColumn.FixedWidth = True
        Me.TreeListColumn223.Visible = True
        Me.TreeListColumn223.VisibleIndex = 6
        Me.TreeListColumn223.Width = 64
        '
        'TreeListColumn222
        '
        Me.TreeListColumn222.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn222.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn222.Caption = StringResources.StringTable.ol99ukmDA(12922)
        Me.TreeListColumn222.FieldName = StringResources.StringTable.ol99ukmDA(12922)
        Me.TreeListColumn222.Name = StringResources.StringTable.ol99ukmDA(12934)
        Me.TreeListColumn222.OptionsColumn.AllowEdit = False
        Me.TreeListColumn222.OptionsColumn.AllowMove = False
        Me.TreeListColumn222.OptionsColumn.AllowSort = False
        Me.TreeListColumn222.OptionsColumn.FixedWidth = True
        Me.TreeListColumn222.Visible = True
        Me.TreeListColumn222.VisibleIndex = 6
        Me.TreeListColumn222.Width = 69
        '
        'TreeListColumn221
        '
        Me.TreeListColumn221.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn221.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn221.Caption = StringResources.StringTable.ol99ukmDA(12872)
        Me.TreeListColumn221.FieldName = StringResources.StringTable.ol99ukmDA(12872)
        Me.TreeListColumn221.Name = StringResources.StringTable.ol99ukmDA(12884)
        Me.TreeListColumn221.OptionsColumn.AllowMove = False
        Me.TreeListColumn221.OptionsColumn.AllowSort = False
        Me.TreeListColumn221.OptionsColumn.FixedWidth = True
        Me.TreeListColumn221.Visible = True
        Me.TreeListColumn221.VisibleIndex = 6
        Me.TreeListColumn221.Width = 61
        '
        'TreeListColumn207
        '
        Me.TreeListColumn207.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn207.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn207.Caption = StringResources.StringTable.ol99ukmDA(12822)
        Me.TreeListColumn207.FieldName = StringResources.StringTable.ol99ukmDA(12822)
        Me.TreeListColumn207.Name = StringResources.StringTable.ol99ukmDA(12834)
        Me.TreeListColumn207.OptionsColumn.AllowEdit = False
        Me.TreeListColumn207.OptionsColumn.AllowMove = False
        Me.TreeListColumn207.OptionsColumn.AllowSort = False
        Me.TreeListColumn207.OptionsColumn.ReadOnly = True
        Me.TreeListColumn207.Visible = True
        Me.TreeListColumn207.VisibleIndex = 6
        Me.TreeListColumn207.Width = 61
        '
        'TreeListColumn164
        '
        Me.TreeListColumn164.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn164.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn164.Caption = StringResources.StringTable.ol99ukmDA(12768)
        Me.TreeListColumn164.FieldName = StringResources.StringTable.ol99ukmDA(12768)
        Me.TreeListColumn164.Name = StringResources.StringTable.ol99ukmDA(12784)
        Me.TreeListColumn164.OptionsColumn.AllowEdit = False
        Me.TreeListColumn164.OptionsColumn.AllowMove = False
        Me.TreeListColumn164.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn164.OptionsColumn.AllowSort = False
        Me.TreeListColumn164.OptionsColumn.ReadOnly = True
        Me.TreeListColumn164.Visible = True
        Me.TreeListColumn164.VisibleIndex = 6
        Me.TreeListColumn164.Width = 85
        '
        'TreeListColumn162
        '
        Me.TreeListColumn162.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn162.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn162.Caption = StringResources.StringTable.ol99ukmDA(12680)
        Me.TreeListColumn162.FieldName = StringResources.StringTable.ol99ukmDA(12680)
        Me.TreeListColumn162.Name = StringResources.StringTable.ol99ukmDA(12692)
        Me.TreeListColumn162.OptionsColumn.AllowEdit = False
        Me.TreeListColumn162.OptionsColumn.AllowMove = False
        Me.TreeListColumn162.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn162.OptionsColumn.AllowSort = False
        Me.TreeListColumn162.OptionsColumn.ReadOnly = True
        Me.TreeListColumn162.Visible = True
        Me.TreeListColumn162.VisibleIndex = 5
        Me.TreeListColumn162.Width = 122
        '
        'TreeListBand12
        '
        Me.TreeListBand12.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand12.Caption = StringResources.StringTable.ol99ukmDA(58)
        Me.TreeListBand12.Name = StringResources.StringTable.ol99ukmDA(39422)
        Me.TreeListBand12.Width = 67
        '
        'TreeListBand13
        '
        Me.TreeListBand13.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand13.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand13.Caption = StringResources.StringTable.ol99ukmDA(1668)
        Me.TreeListBand13.Name = StringResources.StringTable.ol99ukmDA(39454)
        Me.TreeListBand13.Width = 154
        '
        'TreeListBand14
        '
        Me.TreeListBand14.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand14.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand14.Caption = StringResources.StringTable.ol99ukmDA(1680)
        Me.TreeListBand14.Name = StringResources.StringTable.ol99ukmDA(39486)
        Me.TreeListBand14.Width = 156
        '
        'TreeListBand15
        '
        Me.TreeListBand15.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand15.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand15.Caption = StringResources.StringTable.ol99ukmDA(38636)
        Me.TreeListBand15.Name = StringResources.StringTable.ol99ukmDA(39518)
        Me.TreeListBand15.Width = 269
        '
        'TreeListBand16
        '
        Me.TreeListBand16.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand16.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand16.Caption = StringResources.StringTable.ol99ukmDA(38684)
        Me.TreeListBand16.Name = StringResources.StringTable.ol99ukmDA(39550)
        Me.TreeListBand16.Width = 97
        '
        'TreeListBand17
        '
        Me.TreeListBand17.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand17.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand17.Caption = StringResources.StringTable.ol99ukmDA(1700)
        Me.TreeListBand17.Name = StringResources.StringTable.ol99ukmDA(39582)
        Me.TreeListBand17.Width = 93
        '
        'TreeListBand18
        '
        Me.TreeListBand18.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListBand18.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListBand18.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand8, Me.treeListBand9, Me.treeListBand10})
        Me.TreeListBand18.Caption = StringResources.StringTable.ol99ukmDA(38760)
        Me.TreeListBand18.Name = StringResources.StringTable.ol99ukmDA(39614)
        Me.TreeListBand18.Width = 297
        '
        'treeListBand8
        '
        Me.treeListBand8.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand8.Caption = StringResources.StringTable.ol99ukmDA(38806)
        Me.treeListBand8.Name = StringResources.StringTable.ol99ukmDA(39646)
        Me.treeListBand8.Width = 109
        '
        'treeListBand9
        '
        Me.treeListBand9.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand9.Caption = StringResources.StringTable.ol99ukmDA(4624)
        Me.treeListBand9.Name = StringResources.StringTable.ol99ukmDA(39676)
        Me.treeListBand9.Width = 95
        '
        'treeListBand10
        '
        Me.treeListBand10.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand10.Bands.AddRange(New DevExpress.XtraTreeList.Columns.TreeListBand() {Me.treeListBand11})
        Me.treeListBand10.Caption = StringResources.StringTable.ol99ukmDA(38882)
        Me.treeListBand10.Name = StringResources.StringTable.ol99ukmDA(39706)
        Me.treeListBand10.Width = 93
        '
        'treeListBand11
        '
        Me.treeListBand11.AppearanceHeader.Options.UseTextOptions = True
        Me.treeListBand11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.treeListBand11.Caption = StringResources.StringTable.ol99ukmDA(38922)
        Me.treeListBand11.Name = StringResources.StringTable.ol99ukmDA(39738)
        Me.treeListBand11.Width = 93
        '
        'SplitContainer_csgjmx
        '
        Me.SplitContainer_csgjmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_csgjmx.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer_csgjmx.Name = StringResources.StringTable.ol99ukmDA(39770)
        Me.SplitContainer_csgjmx.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_csgjmx.Panel1
        '
        Me.SplitContainer_csgjmx.Panel1.Controls.Add(Me.SecondTreeList)
        '
        'SplitContainer_csgjmx.Panel2
        '
        Me.SplitContainer_csgjmx.Panel2.Controls.Add(Me.tlCharacter_cs)
        Me.SplitContainer_csgjmx.Panel2Collapsed = True
        Me.SplitContainer_csgjmx.Size = New System.Drawing.Size(212, 478)
        Me.SplitContainer_csgjmx.SplitterDistance = 260
        Me.SplitContainer_csgjmx.TabIndex = 0
        '
        'btnCSCharacter
        '
        Me.btnCSCharacter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCSCharacter.Location = New System.Drawing.Point(6, 1)
        Me.btnCSCharacter.Name = StringResources.StringTable.ol99ukmDA(39816)
        Me.btnCSCharacter.Size = New System.Drawing.Size(65, 24)
        Me.btnCSCharacter.TabIndex = 5
        Me.btnCSCharacter.Text = StringResources.StringTable.ol99ukmDA(38194)
        Me.btnCSCharacter.UseVisualStyleBackColor = True
        '
        'tlCharacter_cs
        '
        Me.tlCharacter_cs.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn3, Me.TreeListColumn4})
        Me.tlCharacter_cs.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCharacter_cs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCharacter_cs.Location = New System.Drawing.Point(0, 0)
        Me.tlCharacter_cs.Name = StringResources.StringTable.ol99ukmDA(39848)
        Me.tlCharacter_cs.OptionsView.ShowIndicator = False
        Me.tlCharacter_cs.Size = New System.Drawing.Size(212, 214)
        Me.tlCharacter_cs.TabIndex = 8
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.Caption = StringResources.StringTable.ol99ukmDA(22168)
        Me.TreeListColumn3.FieldName = StringResources.StringTable.ol99ukmDA(22168)
        Me.TreeListColumn3.Name = StringResources.StringTable.ol99ukmDA(10928)
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowMove = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 0
        Me.TreeListColumn3.Width = 129
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.Caption = StringResources.StringTable.ol99ukmDA(12634)
        Me.TreeListColumn4.FieldName = StringResources.StringTable.ol99ukmDA(12634)
        Me.TreeListColumn4.Name = StringResources.StringTable.ol99ukmDA(10962)
        Me.TreeListColumn4.OptionsColumn.AllowEdit = False
        Me.TreeListColumn4.OptionsColumn.AllowMove = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.ReadOnly = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 1
        Me.TreeListColumn4.Width = 135
        '
        'ChaKanReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1388, 607)
        Me.Controls.Add(Me.SplitContainer_auto_all)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject(StringResources.StringTable.ol99ukmDA(16306)), System.Drawing.Icon)
        Me.Name = StringResources.StringTable.ol99ukmDA(39880)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringResources.StringTable.ol99ukmDA(16354)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        CType(Me.cboPriceMonth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_auto_all.Panel1.ResumeLayout(False)
        Me.SplitContainer_auto_all.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_auto_all, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_auto_all.ResumeLayout(False)
        Me.GroupBox_FBName_auto.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel_ExpandOrCollapse_auto.ResumeLayout(False)
        Me.GroupBox_FBFXQD_auto.ResumeLayout(False)
        Me.tabControlFBFXQD_auto.ResumeLayout(False)
        Me.tabFBFXQD_auto.ResumeLayout(False)
        Me.tabFBFXQD_auto.PerformLayout()
        Me.SplitContainer_fbfxqdmx.Panel1.ResumeLayout(False)
        Me.SplitContainer_fbfxqdmx.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_fbfxqdmx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_fbfxqdmx.ResumeLayout(False)
        CType(Me.ItemTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.FirstGroupBox.ResumeLayout(False)
        Me.SplitContainer_fbfxgjmx.Panel1.ResumeLayout(False)
        Me.SplitContainer_fbfxgjmx.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_fbfxgjmx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_fbfxgjmx.ResumeLayout(False)
        CType(Me.FirstTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tlCharacter_fb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ssFBFXQD_auto.ResumeLayout(False)
        Me.ssFBFXQD_auto.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        CType(Me.TreeList3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCSQD_auto.ResumeLayout(False)
        Me.tabCSQD_auto.PerformLayout()
        Me.SplitContainer_csqdmx.Panel1.ResumeLayout(False)
        Me.SplitContainer_csqdmx.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_csqdmx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_csqdmx.ResumeLayout(False)
        CType(Me.tlCSQD_auto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SecondGroupBox.ResumeLayout(False)
        CType(Me.SecondTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ssCSQD_auto.ResumeLayout(False)
        Me.ssCSQD_auto.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.StatusStrip4.ResumeLayout(False)
        Me.StatusStrip4.PerformLayout()
        CType(Me.TreeList5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.StatusStrip5.ResumeLayout(False)
        Me.StatusStrip5.PerformLayout()
        CType(Me.TreeList6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.StatusStrip6.ResumeLayout(False)
        Me.StatusStrip6.PerformLayout()
        CType(Me.TreeList7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_csgjmx.Panel1.ResumeLayout(False)
        Me.SplitContainer_csgjmx.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_csgjmx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_csgjmx.ResumeLayout(False)
        CType(Me.tlCharacter_cs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
