' The designer half of the report window (InitializeComponent), written for 034 from what its code uses: the
' controls that ChaKanForm.designer.vb to ChaKanForm.FbfxAndCsQddeTabs.Designer.vb and ChaKanForm.LoadAndZdyResultTables.vb declare, each named after its
' field (the window finds its tabs by name: "qddegj", "zdyhzb", ...), laid out as in the other version of this
' designer half that stands in 021 (ChaKanForm*.Designer.vb there: its names and texts are hidden strings, and it
' sets up the automatic bill/quota tabs, which this version lacks). The captions are not in the tree and stay empty.
' btnReportExamine (自定义清单校验) and btnExportExcel, which that version lacks, sit in the tool panel.
Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmUnion = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.合并计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.修改计算式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnBatchExport = New System.Windows.Forms.Button()
        Me.btnNodeCollapse = New System.Windows.Forms.Button()
        Me.btnNodeExpand = New System.Windows.Forms.Button()
        Me.btnDisplaySetting = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btnsg17 = New System.Windows.Forms.Button()
        Me.Btnsg = New System.Windows.Forms.Button()
        Me.Btnjj = New System.Windows.Forms.Button()
        Me.BtnSetFloor = New System.Windows.Forms.Button()
        Me.BtnFirst = New System.Windows.Forms.Button()
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.BtnColse = New System.Windows.Forms.Button()
        Me.BtnExpand = New System.Windows.Forms.Button()
        Me.BtnReadreport = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnHeader63 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader64 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader65 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader66 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader67 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader86 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader87 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.zbhz = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.BtnExcelOutPut = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextBoxJZMJ = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnYesLook = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxType = New System.Windows.Forms.ComboBox()
        Me.BtnSetType = New System.Windows.Forms.Button()
        Me.ssZbhz = New System.Windows.Forms.StatusStrip()
        Me.tlStatusZbhz = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlZbhz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn126 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn127 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn128 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn129 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn130 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn131 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn132 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.qddemcdhz = New System.Windows.Forms.TabPage()
        Me.ssMcdhz = New System.Windows.Forms.StatusStrip()
        Me.tlStatusMcdhz = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlMcdhz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn59 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn60 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn61 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn62 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn63 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn111 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn112 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.tvMcdhz = New System.Windows.Forms.TreeView()
        Me.qddezshz = New System.Windows.Forms.TabPage()
        Me.ssZshz = New System.Windows.Forms.StatusStrip()
        Me.tlStatusZshz = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlZshz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn64 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn65 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn66 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn67 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn68 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn109 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn110 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tvZshz = New System.Windows.Forms.TreeView()
        Me.qddegcl = New System.Windows.Forms.TabPage()
        Me.GRBDorletor = New System.Windows.Forms.GroupBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Btncsde = New System.Windows.Forms.Button()
        Me.Btnfbde = New System.Windows.Forms.Button()
        Me.BtnCsQdDeDORLETOR = New System.Windows.Forms.Button()
        Me.BtnCsQdDORLETOR = New System.Windows.Forms.Button()
        Me.BtnFbQdDeDORLETOR = New System.Windows.Forms.Button()
        Me.BtnFbQdDORLETOR = New System.Windows.Forms.Button()
        Me.TabDORLETOR = New System.Windows.Forms.TabControl()
        Me.FBQdResult = New System.Windows.Forms.TabPage()
        Me.ssGclqd = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclqd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlGclqd = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn39 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn40 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn41 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn113 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn42 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn43 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn97 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn98 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.FBNoDe = New System.Windows.Forms.TabPage()
        Me.ssGclqdde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclqdde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeQdDeResult = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn34 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn35 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn36 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn114 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn37 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn38 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn99 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn100 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn133 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn134 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.CSNoDe = New System.Windows.Forms.TabPage()
        Me.ssGclcsqd = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclcsqd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeCSQdResult = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn29 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn30 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn31 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn115 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn32 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn33 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn101 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn102 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.CSHaveDe = New System.Windows.Forms.TabPage()
        Me.ssGclcsqdde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclcsqdde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeCSQdDeResults = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn44 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn45 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn46 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn116 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn47 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn48 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn103 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn104 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn117 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn135 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.DEResult = New System.Windows.Forms.TabPage()
        Me.ssGclfbde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclfbde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeFBde = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn49 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn50 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn51 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn52 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn53 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn105 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn106 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.CSDeResult = New System.Windows.Forms.TabPage()
        Me.ssGclcsde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusGclcsde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeCSDe = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn54 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn55 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn56 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn57 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn58 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn107 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn108 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.zdyhzb = New System.Windows.Forms.TabPage()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.rbtnDEUserdefined = New System.Windows.Forms.RadioButton()
        Me.rbtnQDUserdefined = New System.Windows.Forms.RadioButton()
        Me.btnUserdefineSetting = New System.Windows.Forms.Button()
        Me.llblTip = New System.Windows.Forms.LinkLabel()
        Me.chkEnumerationMode = New System.Windows.Forms.CheckBox()
        Me.btnZdyhzOrder = New System.Windows.Forms.Button()
        Me.btnZdyhzFilter = New System.Windows.Forms.Button()
        Me.rbtnZdyhzStyle3 = New System.Windows.Forms.RadioButton()
        Me.rbtnZdyhzStyle2 = New System.Windows.Forms.RadioButton()
        Me.rbtnZdyhzStyle1 = New System.Windows.Forms.RadioButton()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.ssZdyhz = New System.Windows.Forms.StatusStrip()
        Me.tlStatusZdyhzb = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlZdyhzb = New DevExpress.XtraTreeList.TreeList()
        Me.tvZdyhzb = New System.Windows.Forms.TreeView()
        Me.qddecsqd = New System.Windows.Forms.TabPage()
        Me.GRBCS = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.BTnCsDeJJ1 = New System.Windows.Forms.Button()
        Me.BtnCsQdDe1 = New System.Windows.Forms.Button()
        Me.BtnCsQd1 = New System.Windows.Forms.Button()
        Me.TabControCuos = New System.Windows.Forms.TabControl()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.ssCsqd1 = New System.Windows.Forms.StatusStrip()
        Me.tlStatusCsqd1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlCsqd1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn8 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn9 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn10 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn11 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn12 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn13 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn14 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TreeCSqdde1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn15 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn16 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn17 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn18 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn19 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn20 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn21 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.TreeCSJJ1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn22 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn23 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn24 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn25 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn26 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn27 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn28 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.qddefbfx = New System.Windows.Forms.TabPage()
        Me.GRBFbqd = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelFb = New System.Windows.Forms.Panel()
        Me.btnCsdejj = New System.Windows.Forms.Button()
        Me.btnCsqdde = New System.Windows.Forms.Button()
        Me.btnCsqd = New System.Windows.Forms.Button()
        Me.BtnDeJJ = New System.Windows.Forms.Button()
        Me.BtnFbQdDe = New System.Windows.Forms.Button()
        Me.BtnFBQd = New System.Windows.Forms.Button()
        Me.TabFbFormula = New System.Windows.Forms.TabControl()
        Me.FBqd = New System.Windows.Forms.TabPage()
        Me.ssFbfxqd = New System.Windows.Forms.StatusStrip()
        Me.tlStatusFbfxqd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlFbfxqd = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn76 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn77 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn78 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn79 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn80 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn81 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn82 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.FbQdDe = New System.Windows.Forms.TabPage()
        Me.ssFbfxqdde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusFbfxqdde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeFbDeFormual = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn83 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn84 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn85 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn86 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn87 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn88 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn89 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.FBdejj = New System.Windows.Forms.TabPage()
        Me.ssFbfxdejj = New System.Windows.Forms.StatusStrip()
        Me.tlStatusFbfxdejj = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeDEJJ = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn90 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn91 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn92 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn93 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn94 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn95 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn96 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Csqd = New System.Windows.Forms.TabPage()
        Me.ssCsqd = New System.Windows.Forms.StatusStrip()
        Me.tlStatusCsqd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlCsqd = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn136 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn137 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn138 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn139 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn140 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn141 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn142 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Csqdde = New System.Windows.Forms.TabPage()
        Me.ssCsqdde = New System.Windows.Forms.StatusStrip()
        Me.tlStatusCsqdde = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeCSqdde = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn143 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn144 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn145 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn146 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn147 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn148 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn149 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Csdejj = New System.Windows.Forms.TabPage()
        Me.ssCsdejj = New System.Windows.Forms.StatusStrip()
        Me.tlStatusCsdejj = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeCSJJ = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn150 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn151 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn152 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn153 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn154 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn155 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn156 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.qddegj = New System.Windows.Forms.TabPage()
        Me.ssQddemx = New System.Windows.Forms.StatusStrip()
        Me.tlStatusQddemx = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tlQddemx = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn5 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn6 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn7 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tvQddemx = New System.Windows.Forms.TreeView()
        Me.swlgcl = New System.Windows.Forms.TabPage()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.rbtnDEHz = New System.Windows.Forms.RadioButton()
        Me.rbtnQDHz = New System.Windows.Forms.RadioButton()
        Me.ssSwlhz = New System.Windows.Forms.StatusStrip()
        Me.tlStatusSwlhz = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlSwlhz = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn118 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn119 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn120 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn121 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn122 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn123 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn124 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn125 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.swlgj = New System.Windows.Forms.TabPage()
        Me.tlSwlmx = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn69 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn70 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn71 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn72 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn73 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn74 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn75 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.rbtnDERule = New System.Windows.Forms.RadioButton()
        Me.rbtnQDRule = New System.Windows.Forms.RadioButton()
        Me.ssSwlmx = New System.Windows.Forms.StatusStrip()
        Me.tlStatusSwlmx = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tvSwlmx = New System.Windows.Forms.TreeView()
        Me.TabZong = New System.Windows.Forms.TabControl()
        Dim ColumnHeader2 As System.Windows.Forms.ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.btnReportExamine = New System.Windows.Forms.Button()
        Me.btnExportExcel = New System.Windows.Forms.Button()
        Me.cmUnion.Name = "cmUnion"
        Me.合并计算式ToolStripMenuItem.Name = "合并计算式ToolStripMenuItem"
        Me.删除计算式ToolStripMenuItem.Name = "删除计算式ToolStripMenuItem"
        Me.修改计算式ToolStripMenuItem.Name = "修改计算式ToolStripMenuItem"
        Me.Panel2.Name = "Panel2"
        Me.btnBatchExport.Name = "btnBatchExport"
        Me.btnNodeCollapse.Name = "btnNodeCollapse"
        Me.btnNodeExpand.Name = "btnNodeExpand"
        Me.btnDisplaySetting.Name = "btnDisplaySetting"
        Me.Label1.Name = "Label1"
        Me.Btnsg17.Name = "Btnsg17"
        Me.Btnsg.Name = "Btnsg"
        Me.Btnjj.Name = "Btnjj"
        Me.BtnSetFloor.Name = "BtnSetFloor"
        Me.BtnFirst.Name = "BtnFirst"
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnClose.Name = "BtnClose"
        Me.BtnColse.Name = "BtnColse"
        Me.BtnExpand.Name = "BtnExpand"
        Me.BtnReadreport.Name = "BtnReadreport"
        Me.ColumnHeader63.Name = "ColumnHeader63"
        Me.ColumnHeader64.Name = "ColumnHeader64"
        Me.ColumnHeader65.Name = "ColumnHeader65"
        Me.ColumnHeader66.Name = "ColumnHeader66"
        Me.ColumnHeader67.Name = "ColumnHeader67"
        Me.ColumnHeader4.Name = "ColumnHeader4"
        Me.ColumnHeader5.Name = "ColumnHeader5"
        Me.ColumnHeader86.Name = "ColumnHeader86"
        Me.ColumnHeader87.Name = "ColumnHeader87"
        Me.TreeList1.Name = "TreeList1"
        Me.zbhz.Name = "zbhz"
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.Panel9.Name = "Panel9"
        Me.BtnExcelOutPut.Name = "BtnExcelOutPut"
        Me.DataGridView1.Name = "DataGridView1"
        Me.Column1.Name = "Column1"
        Me.Column2.Name = "Column2"
        Me.TextBoxJZMJ.Name = "TextBoxJZMJ"
        Me.Label2.Name = "Label2"
        Me.BtnYesLook.Name = "BtnYesLook"
        Me.GroupBox1.Name = "GroupBox1"
        Me.ComboBoxType.Name = "ComboBoxType"
        Me.BtnSetType.Name = "BtnSetType"
        Me.ssZbhz.Name = "ssZbhz"
        Me.tlStatusZbhz.Name = "tlStatusZbhz"
        Me.tlZbhz.Name = "tlZbhz"
        Me.TreeListColumn126.Name = "TreeListColumn126"
        Me.TreeListColumn127.Name = "TreeListColumn127"
        Me.TreeListColumn128.Name = "TreeListColumn128"
        Me.TreeListColumn129.Name = "TreeListColumn129"
        Me.TreeListColumn130.Name = "TreeListColumn130"
        Me.TreeListColumn131.Name = "TreeListColumn131"
        Me.TreeListColumn132.Name = "TreeListColumn132"
        Me.qddemcdhz.Name = "qddemcdhz"
        Me.ssMcdhz.Name = "ssMcdhz"
        Me.tlStatusMcdhz.Name = "tlStatusMcdhz"
        Me.tlMcdhz.Name = "tlMcdhz"
        Me.TreeListColumn59.Name = "TreeListColumn59"
        Me.TreeListColumn60.Name = "TreeListColumn60"
        Me.TreeListColumn61.Name = "TreeListColumn61"
        Me.TreeListColumn62.Name = "TreeListColumn62"
        Me.TreeListColumn63.Name = "TreeListColumn63"
        Me.TreeListColumn111.Name = "TreeListColumn111"
        Me.TreeListColumn112.Name = "TreeListColumn112"
        Me.Panel8.Name = "Panel8"
        Me.tvMcdhz.Name = "tvMcdhz"
        Me.qddezshz.Name = "qddezshz"
        Me.ssZshz.Name = "ssZshz"
        Me.tlStatusZshz.Name = "tlStatusZshz"
        Me.tlZshz.Name = "tlZshz"
        Me.TreeListColumn64.Name = "TreeListColumn64"
        Me.TreeListColumn65.Name = "TreeListColumn65"
        Me.TreeListColumn66.Name = "TreeListColumn66"
        Me.TreeListColumn67.Name = "TreeListColumn67"
        Me.TreeListColumn68.Name = "TreeListColumn68"
        Me.TreeListColumn109.Name = "TreeListColumn109"
        Me.TreeListColumn110.Name = "TreeListColumn110"
        Me.tvZshz.Name = "tvZshz"
        Me.qddegcl.Name = "qddegcl"
        Me.GRBDorletor.Name = "GRBDorletor"
        Me.Panel6.Name = "Panel6"
        Me.Panel7.Name = "Panel7"
        Me.Btncsde.Name = "Btncsde"
        Me.Btnfbde.Name = "Btnfbde"
        Me.BtnCsQdDeDORLETOR.Name = "BtnCsQdDeDORLETOR"
        Me.BtnCsQdDORLETOR.Name = "BtnCsQdDORLETOR"
        Me.BtnFbQdDeDORLETOR.Name = "BtnFbQdDeDORLETOR"
        Me.BtnFbQdDORLETOR.Name = "BtnFbQdDORLETOR"
        Me.TabDORLETOR.Name = "TabDORLETOR"
        Me.FBQdResult.Name = "FBQdResult"
        Me.ssGclqd.Name = "ssGclqd"
        Me.tlStatusGclqd.Name = "tlStatusGclqd"
        Me.tlGclqd.Name = "tlGclqd"
        Me.TreeListColumn39.Name = "TreeListColumn39"
        Me.TreeListColumn40.Name = "TreeListColumn40"
        Me.TreeListColumn41.Name = "TreeListColumn41"
        Me.TreeListColumn113.Name = "TreeListColumn113"
        Me.TreeListColumn42.Name = "TreeListColumn42"
        Me.TreeListColumn43.Name = "TreeListColumn43"
        Me.TreeListColumn97.Name = "TreeListColumn97"
        Me.TreeListColumn98.Name = "TreeListColumn98"
        Me.FBNoDe.Name = "FBNoDe"
        Me.ssGclqdde.Name = "ssGclqdde"
        Me.tlStatusGclqdde.Name = "tlStatusGclqdde"
        Me.TreeQdDeResult.Name = "TreeQdDeResult"
        Me.TreeListColumn34.Name = "TreeListColumn34"
        Me.TreeListColumn35.Name = "TreeListColumn35"
        Me.TreeListColumn36.Name = "TreeListColumn36"
        Me.TreeListColumn114.Name = "TreeListColumn114"
        Me.TreeListColumn37.Name = "TreeListColumn37"
        Me.TreeListColumn38.Name = "TreeListColumn38"
        Me.TreeListColumn99.Name = "TreeListColumn99"
        Me.TreeListColumn100.Name = "TreeListColumn100"
        Me.TreeListColumn133.Name = "TreeListColumn133"
        Me.TreeListColumn134.Name = "TreeListColumn134"
        Me.CSNoDe.Name = "CSNoDe"
        Me.ssGclcsqd.Name = "ssGclcsqd"
        Me.tlStatusGclcsqd.Name = "tlStatusGclcsqd"
        Me.TreeCSQdResult.Name = "TreeCSQdResult"
        Me.TreeListColumn29.Name = "TreeListColumn29"
        Me.TreeListColumn30.Name = "TreeListColumn30"
        Me.TreeListColumn31.Name = "TreeListColumn31"
        Me.TreeListColumn115.Name = "TreeListColumn115"
        Me.TreeListColumn32.Name = "TreeListColumn32"
        Me.TreeListColumn33.Name = "TreeListColumn33"
        Me.TreeListColumn101.Name = "TreeListColumn101"
        Me.TreeListColumn102.Name = "TreeListColumn102"
        Me.CSHaveDe.Name = "CSHaveDe"
        Me.ssGclcsqdde.Name = "ssGclcsqdde"
        Me.tlStatusGclcsqdde.Name = "tlStatusGclcsqdde"
        Me.TreeCSQdDeResults.Name = "TreeCSQdDeResults"
        Me.TreeListColumn44.Name = "TreeListColumn44"
        Me.TreeListColumn45.Name = "TreeListColumn45"
        Me.TreeListColumn46.Name = "TreeListColumn46"
        Me.TreeListColumn116.Name = "TreeListColumn116"
        Me.TreeListColumn47.Name = "TreeListColumn47"
        Me.TreeListColumn48.Name = "TreeListColumn48"
        Me.TreeListColumn103.Name = "TreeListColumn103"
        Me.TreeListColumn104.Name = "TreeListColumn104"
        Me.TreeListColumn117.Name = "TreeListColumn117"
        Me.TreeListColumn135.Name = "TreeListColumn135"
        Me.DEResult.Name = "DEResult"
        Me.ssGclfbde.Name = "ssGclfbde"
        Me.tlStatusGclfbde.Name = "tlStatusGclfbde"
        Me.TreeFBde.Name = "TreeFBde"
        Me.TreeListColumn49.Name = "TreeListColumn49"
        Me.TreeListColumn50.Name = "TreeListColumn50"
        Me.TreeListColumn51.Name = "TreeListColumn51"
        Me.TreeListColumn52.Name = "TreeListColumn52"
        Me.TreeListColumn53.Name = "TreeListColumn53"
        Me.TreeListColumn105.Name = "TreeListColumn105"
        Me.TreeListColumn106.Name = "TreeListColumn106"
        Me.CSDeResult.Name = "CSDeResult"
        Me.ssGclcsde.Name = "ssGclcsde"
        Me.tlStatusGclcsde.Name = "tlStatusGclcsde"
        Me.TreeCSDe.Name = "TreeCSDe"
        Me.TreeListColumn54.Name = "TreeListColumn54"
        Me.TreeListColumn55.Name = "TreeListColumn55"
        Me.TreeListColumn56.Name = "TreeListColumn56"
        Me.TreeListColumn57.Name = "TreeListColumn57"
        Me.TreeListColumn58.Name = "TreeListColumn58"
        Me.TreeListColumn107.Name = "TreeListColumn107"
        Me.TreeListColumn108.Name = "TreeListColumn108"
        Me.zdyhzb.Name = "zdyhzb"
        Me.Panel10.Name = "Panel10"
        Me.rbtnDEUserdefined.Name = "rbtnDEUserdefined"
        Me.rbtnQDUserdefined.Name = "rbtnQDUserdefined"
        Me.btnUserdefineSetting.Name = "btnUserdefineSetting"
        Me.llblTip.Name = "llblTip"
        Me.chkEnumerationMode.Name = "chkEnumerationMode"
        Me.btnZdyhzOrder.Name = "btnZdyhzOrder"
        Me.btnZdyhzFilter.Name = "btnZdyhzFilter"
        Me.rbtnZdyhzStyle3.Name = "rbtnZdyhzStyle3"
        Me.rbtnZdyhzStyle2.Name = "rbtnZdyhzStyle2"
        Me.rbtnZdyhzStyle1.Name = "rbtnZdyhzStyle1"
        Me.lblMode.Name = "lblMode"
        Me.ssZdyhz.Name = "ssZdyhz"
        Me.tlStatusZdyhzb.Name = "tlStatusZdyhzb"
        Me.tlZdyhzb.Name = "tlZdyhzb"
        Me.tvZdyhzb.Name = "tvZdyhzb"
        Me.qddecsqd.Name = "qddecsqd"
        Me.GRBCS.Name = "GRBCS"
        Me.Panel4.Name = "Panel4"
        Me.Panel5.Name = "Panel5"
        Me.BTnCsDeJJ1.Name = "BTnCsDeJJ1"
        Me.BtnCsQdDe1.Name = "BtnCsQdDe1"
        Me.BtnCsQd1.Name = "BtnCsQd1"
        Me.TabControCuos.Name = "TabControCuos"
        Me.TabPage8.Name = "TabPage8"
        Me.ssCsqd1.Name = "ssCsqd1"
        Me.tlStatusCsqd1.Name = "tlStatusCsqd1"
        Me.tlCsqd1.Name = "tlCsqd1"
        Me.TreeListColumn8.Name = "TreeListColumn8"
        Me.TreeListColumn9.Name = "TreeListColumn9"
        Me.TreeListColumn10.Name = "TreeListColumn10"
        Me.TreeListColumn11.Name = "TreeListColumn11"
        Me.TreeListColumn12.Name = "TreeListColumn12"
        Me.TreeListColumn13.Name = "TreeListColumn13"
        Me.TreeListColumn14.Name = "TreeListColumn14"
        Me.TabPage9.Name = "TabPage9"
        Me.TreeCSqdde1.Name = "TreeCSqdde1"
        Me.TreeListColumn15.Name = "TreeListColumn15"
        Me.TreeListColumn16.Name = "TreeListColumn16"
        Me.TreeListColumn17.Name = "TreeListColumn17"
        Me.TreeListColumn18.Name = "TreeListColumn18"
        Me.TreeListColumn19.Name = "TreeListColumn19"
        Me.TreeListColumn20.Name = "TreeListColumn20"
        Me.TreeListColumn21.Name = "TreeListColumn21"
        Me.TabPage10.Name = "TabPage10"
        Me.TreeCSJJ1.Name = "TreeCSJJ1"
        Me.TreeListColumn22.Name = "TreeListColumn22"
        Me.TreeListColumn23.Name = "TreeListColumn23"
        Me.TreeListColumn24.Name = "TreeListColumn24"
        Me.TreeListColumn25.Name = "TreeListColumn25"
        Me.TreeListColumn26.Name = "TreeListColumn26"
        Me.TreeListColumn27.Name = "TreeListColumn27"
        Me.TreeListColumn28.Name = "TreeListColumn28"
        Me.qddefbfx.Name = "qddefbfx"
        Me.GRBFbqd.Name = "GRBFbqd"
        Me.Panel3.Name = "Panel3"
        Me.PanelFb.Name = "PanelFb"
        Me.btnCsdejj.Name = "btnCsdejj"
        Me.btnCsqdde.Name = "btnCsqdde"
        Me.btnCsqd.Name = "btnCsqd"
        Me.BtnDeJJ.Name = "BtnDeJJ"
        Me.BtnFbQdDe.Name = "BtnFbQdDe"
        Me.BtnFBQd.Name = "BtnFBQd"
        Me.TabFbFormula.Name = "TabFbFormula"
        Me.FBqd.Name = "FBqd"
        Me.ssFbfxqd.Name = "ssFbfxqd"
        Me.tlStatusFbfxqd.Name = "tlStatusFbfxqd"
        Me.tlFbfxqd.Name = "tlFbfxqd"
        Me.TreeListColumn76.Name = "TreeListColumn76"
        Me.TreeListColumn77.Name = "TreeListColumn77"
        Me.TreeListColumn78.Name = "TreeListColumn78"
        Me.TreeListColumn79.Name = "TreeListColumn79"
        Me.TreeListColumn80.Name = "TreeListColumn80"
        Me.TreeListColumn81.Name = "TreeListColumn81"
        Me.TreeListColumn82.Name = "TreeListColumn82"
        Me.FbQdDe.Name = "FbQdDe"
        Me.ssFbfxqdde.Name = "ssFbfxqdde"
        Me.tlStatusFbfxqdde.Name = "tlStatusFbfxqdde"
        Me.TreeFbDeFormual.Name = "TreeFbDeFormual"
        Me.TreeListColumn83.Name = "TreeListColumn83"
        Me.TreeListColumn84.Name = "TreeListColumn84"
        Me.TreeListColumn85.Name = "TreeListColumn85"
        Me.TreeListColumn86.Name = "TreeListColumn86"
        Me.TreeListColumn87.Name = "TreeListColumn87"
        Me.TreeListColumn88.Name = "TreeListColumn88"
        Me.TreeListColumn89.Name = "TreeListColumn89"
        Me.FBdejj.Name = "FBdejj"
        Me.ssFbfxdejj.Name = "ssFbfxdejj"
        Me.tlStatusFbfxdejj.Name = "tlStatusFbfxdejj"
        Me.TreeDEJJ.Name = "TreeDEJJ"
        Me.TreeListColumn90.Name = "TreeListColumn90"
        Me.TreeListColumn91.Name = "TreeListColumn91"
        Me.TreeListColumn92.Name = "TreeListColumn92"
        Me.TreeListColumn93.Name = "TreeListColumn93"
        Me.TreeListColumn94.Name = "TreeListColumn94"
        Me.TreeListColumn95.Name = "TreeListColumn95"
        Me.TreeListColumn96.Name = "TreeListColumn96"
        Me.Csqd.Name = "Csqd"
        Me.ssCsqd.Name = "ssCsqd"
        Me.tlStatusCsqd.Name = "tlStatusCsqd"
        Me.tlCsqd.Name = "tlCsqd"
        Me.TreeListColumn136.Name = "TreeListColumn136"
        Me.TreeListColumn137.Name = "TreeListColumn137"
        Me.TreeListColumn138.Name = "TreeListColumn138"
        Me.TreeListColumn139.Name = "TreeListColumn139"
        Me.TreeListColumn140.Name = "TreeListColumn140"
        Me.TreeListColumn141.Name = "TreeListColumn141"
        Me.TreeListColumn142.Name = "TreeListColumn142"
        Me.Csqdde.Name = "Csqdde"
        Me.ssCsqdde.Name = "ssCsqdde"
        Me.tlStatusCsqdde.Name = "tlStatusCsqdde"
        Me.TreeCSqdde.Name = "TreeCSqdde"
        Me.TreeListColumn143.Name = "TreeListColumn143"
        Me.TreeListColumn144.Name = "TreeListColumn144"
        Me.TreeListColumn145.Name = "TreeListColumn145"
        Me.TreeListColumn146.Name = "TreeListColumn146"
        Me.TreeListColumn147.Name = "TreeListColumn147"
        Me.TreeListColumn148.Name = "TreeListColumn148"
        Me.TreeListColumn149.Name = "TreeListColumn149"
        Me.Csdejj.Name = "Csdejj"
        Me.ssCsdejj.Name = "ssCsdejj"
        Me.tlStatusCsdejj.Name = "tlStatusCsdejj"
        Me.TreeCSJJ.Name = "TreeCSJJ"
        Me.TreeListColumn150.Name = "TreeListColumn150"
        Me.TreeListColumn151.Name = "TreeListColumn151"
        Me.TreeListColumn152.Name = "TreeListColumn152"
        Me.TreeListColumn153.Name = "TreeListColumn153"
        Me.TreeListColumn154.Name = "TreeListColumn154"
        Me.TreeListColumn155.Name = "TreeListColumn155"
        Me.TreeListColumn156.Name = "TreeListColumn156"
        Me.qddegj.Name = "qddegj"
        Me.ssQddemx.Name = "ssQddemx"
        Me.tlStatusQddemx.Name = "tlStatusQddemx"
        Me.Panel1.Name = "Panel1"
        Me.tlQddemx.Name = "tlQddemx"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn5.Name = "TreeListColumn5"
        Me.TreeListColumn6.Name = "TreeListColumn6"
        Me.TreeListColumn7.Name = "TreeListColumn7"
        Me.tvQddemx.Name = "tvQddemx"
        Me.swlgcl.Name = "swlgcl"
        Me.Panel12.Name = "Panel12"
        Me.rbtnDEHz.Name = "rbtnDEHz"
        Me.rbtnQDHz.Name = "rbtnQDHz"
        Me.ssSwlhz.Name = "ssSwlhz"
        Me.tlStatusSwlhz.Name = "tlStatusSwlhz"
        Me.tlSwlhz.Name = "tlSwlhz"
        Me.TreeListColumn118.Name = "TreeListColumn118"
        Me.TreeListColumn119.Name = "TreeListColumn119"
        Me.TreeListColumn120.Name = "TreeListColumn120"
        Me.TreeListColumn121.Name = "TreeListColumn121"
        Me.TreeListColumn122.Name = "TreeListColumn122"
        Me.TreeListColumn123.Name = "TreeListColumn123"
        Me.TreeListColumn124.Name = "TreeListColumn124"
        Me.TreeListColumn125.Name = "TreeListColumn125"
        Me.swlgj.Name = "swlgj"
        Me.tlSwlmx.Name = "tlSwlmx"
        Me.TreeListColumn69.Name = "TreeListColumn69"
        Me.TreeListColumn70.Name = "TreeListColumn70"
        Me.TreeListColumn71.Name = "TreeListColumn71"
        Me.TreeListColumn72.Name = "TreeListColumn72"
        Me.TreeListColumn73.Name = "TreeListColumn73"
        Me.TreeListColumn74.Name = "TreeListColumn74"
        Me.TreeListColumn75.Name = "TreeListColumn75"
        Me.Panel11.Name = "Panel11"
        Me.rbtnDERule.Name = "rbtnDERule"
        Me.rbtnQDRule.Name = "rbtnQDRule"
        Me.ssSwlmx.Name = "ssSwlmx"
        Me.tlStatusSwlmx.Name = "tlStatusSwlmx"
        Me.tvSwlmx.Name = "tvSwlmx"
        Me.TabZong.Name = "TabZong"
        Me.btnReportExamine.Name = "btnReportExamine"
        Me.btnExportExcel.Name = "btnExportExcel"
        Me.cmUnion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.zbhz.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ssZbhz.SuspendLayout()
        CType(Me.tlZbhz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qddemcdhz.SuspendLayout()
        Me.ssMcdhz.SuspendLayout()
        CType(Me.tlMcdhz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.qddezshz.SuspendLayout()
        Me.ssZshz.SuspendLayout()
        CType(Me.tlZshz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qddegcl.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.TabDORLETOR.SuspendLayout()
        Me.FBQdResult.SuspendLayout()
        Me.ssGclqd.SuspendLayout()
        CType(Me.tlGclqd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FBNoDe.SuspendLayout()
        Me.ssGclqdde.SuspendLayout()
        CType(Me.TreeQdDeResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CSNoDe.SuspendLayout()
        Me.ssGclcsqd.SuspendLayout()
        CType(Me.TreeCSQdResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CSHaveDe.SuspendLayout()
        Me.ssGclcsqdde.SuspendLayout()
        CType(Me.TreeCSQdDeResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DEResult.SuspendLayout()
        Me.ssGclfbde.SuspendLayout()
        CType(Me.TreeFBde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CSDeResult.SuspendLayout()
        Me.ssGclcsde.SuspendLayout()
        CType(Me.TreeCSDe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.zdyhzb.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.ssZdyhz.SuspendLayout()
        CType(Me.tlZdyhzb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qddecsqd.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TabControCuos.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.ssCsqd1.SuspendLayout()
        CType(Me.tlCsqd1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage9.SuspendLayout()
        CType(Me.TreeCSqdde1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage10.SuspendLayout()
        CType(Me.TreeCSJJ1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qddefbfx.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelFb.SuspendLayout()
        Me.TabFbFormula.SuspendLayout()
        Me.FBqd.SuspendLayout()
        Me.ssFbfxqd.SuspendLayout()
        CType(Me.tlFbfxqd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FbQdDe.SuspendLayout()
        Me.ssFbfxqdde.SuspendLayout()
        CType(Me.TreeFbDeFormual, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FBdejj.SuspendLayout()
        Me.ssFbfxdejj.SuspendLayout()
        CType(Me.TreeDEJJ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Csqd.SuspendLayout()
        Me.ssCsqd.SuspendLayout()
        CType(Me.tlCsqd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Csqdde.SuspendLayout()
        Me.ssCsqdde.SuspendLayout()
        CType(Me.TreeCSqdde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Csdejj.SuspendLayout()
        Me.ssCsdejj.SuspendLayout()
        CType(Me.TreeCSJJ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qddegj.SuspendLayout()
        Me.ssQddemx.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.tlQddemx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.swlgcl.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.ssSwlhz.SuspendLayout()
        CType(Me.tlSwlhz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.swlgj.SuspendLayout()
        CType(Me.tlSwlmx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel11.SuspendLayout()
        Me.ssSwlmx.SuspendLayout()
        Me.TabZong.SuspendLayout()
        Me.SuspendLayout()
        Me.cmUnion.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.合并计算式ToolStripMenuItem, Me.删除计算式ToolStripMenuItem, Me.修改计算式ToolStripMenuItem})
        Me.cmUnion.Size = New System.Drawing.Size(154, 70)
        Me.合并计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.删除计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.修改计算式ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnBatchExport)
        Me.Panel2.Controls.Add(Me.btnNodeCollapse)
        Me.Panel2.Controls.Add(Me.btnNodeExpand)
        Me.Panel2.Controls.Add(Me.btnDisplaySetting)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Btnsg17)
        Me.Panel2.Controls.Add(Me.Btnsg)
        Me.Panel2.Controls.Add(Me.Btnjj)
        Me.Panel2.Controls.Add(Me.BtnSetFloor)
        Me.Panel2.Controls.Add(Me.BtnFirst)
        Me.Panel2.Controls.Add(Me.BtnOpen)
        Me.Panel2.Controls.Add(Me.BtnClose)
        Me.Panel2.Controls.Add(Me.BtnColse)
        Me.Panel2.Controls.Add(Me.BtnExpand)
        Me.Panel2.Controls.Add(Me.BtnReadreport)
        Me.Panel2.Location = New System.Drawing.Point(0, 1)
        Me.Panel2.Size = New System.Drawing.Size(1387, 31)
        Me.Panel2.TabIndex = 5
        Me.btnBatchExport.Location = New System.Drawing.Point(702, 4)
        Me.btnBatchExport.Size = New System.Drawing.Size(95, 23)
        Me.btnBatchExport.TabIndex = 36
        Me.btnBatchExport.UseVisualStyleBackColor = True
        Me.btnNodeCollapse.Location = New System.Drawing.Point(423, 3)
        Me.btnNodeCollapse.Size = New System.Drawing.Size(63, 25)
        Me.btnNodeCollapse.TabIndex = 35
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        Me.btnNodeExpand.Location = New System.Drawing.Point(357, 3)
        Me.btnNodeExpand.Size = New System.Drawing.Size(62, 25)
        Me.btnNodeExpand.TabIndex = 34
        Me.btnNodeExpand.UseVisualStyleBackColor = True
        Me.btnDisplaySetting.Location = New System.Drawing.Point(800, 4)
        Me.btnDisplaySetting.Size = New System.Drawing.Size(69, 23)
        Me.btnDisplaySetting.TabIndex = 31
        Me.btnDisplaySetting.UseVisualStyleBackColor = True
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(1213, 10)
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 7
        Me.Btnsg17.Location = New System.Drawing.Point(1039, 3)
        Me.Btnsg17.Size = New System.Drawing.Size(78, 23)
        Me.Btnsg17.TabIndex = 26
        Me.Btnsg17.UseVisualStyleBackColor = True
        Me.Btnsg.Location = New System.Drawing.Point(875, 4)
        Me.Btnsg.Size = New System.Drawing.Size(83, 23)
        Me.Btnsg.TabIndex = 26
        Me.Btnsg.UseVisualStyleBackColor = True
        Me.Btnjj.Location = New System.Drawing.Point(627, 4)
        Me.Btnjj.Size = New System.Drawing.Size(69, 23)
        Me.Btnjj.TabIndex = 26
        Me.Btnjj.UseVisualStyleBackColor = True
        Me.BtnSetFloor.Location = New System.Drawing.Point(559, 4)
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.UseVisualStyleBackColor = True
        Me.BtnFirst.Location = New System.Drawing.Point(490, 3)
        Me.BtnFirst.Size = New System.Drawing.Size(65, 25)
        Me.BtnFirst.TabIndex = 22
        Me.BtnFirst.UseVisualStyleBackColor = True
        Me.BtnOpen.Location = New System.Drawing.Point(89, 3)
        Me.BtnOpen.Size = New System.Drawing.Size(129, 25)
        Me.BtnOpen.TabIndex = 6
        Me.BtnOpen.UseVisualStyleBackColor = True
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1320, 3)
        Me.BtnClose.Size = New System.Drawing.Size(64, 23)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.UseVisualStyleBackColor = True
        Me.BtnColse.Location = New System.Drawing.Point(288, 3)
        Me.BtnColse.Size = New System.Drawing.Size(63, 25)
        Me.BtnColse.TabIndex = 2
        Me.BtnColse.UseVisualStyleBackColor = True
        Me.BtnExpand.Location = New System.Drawing.Point(222, 3)
        Me.BtnExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnExpand.TabIndex = 1
        Me.BtnExpand.UseVisualStyleBackColor = True
        Me.BtnReadreport.Location = New System.Drawing.Point(7, 3)
        Me.BtnReadreport.Size = New System.Drawing.Size(78, 25)
        Me.BtnReadreport.TabIndex = 0
        Me.BtnReadreport.UseVisualStyleBackColor = True
        Me.ColumnHeader63.Width = 100
        Me.ColumnHeader64.Width = 150
        Me.ColumnHeader65.Width = 150
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        Me.ColumnHeader4.Width = 100
        Me.ColumnHeader5.Width = 100
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        Me.ColumnHeader87.Width = 300
        Me.TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Size = New System.Drawing.Size(1050, 499)
        Me.TreeList1.TabIndex = 2
        Me.TreeList1.TreeLevelWidth = 12
        Me.zbhz.Controls.Add(Me.SplitContainer1)
        Me.zbhz.Location = New System.Drawing.Point(4, 184)
        Me.zbhz.Size = New System.Drawing.Size(110, 0)
        Me.zbhz.TabIndex = 8
        Me.zbhz.UseVisualStyleBackColor = True
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel9)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ssZbhz)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tlZbhz)
        Me.SplitContainer1.Size = New System.Drawing.Size(110, 0)
        Me.SplitContainer1.SplitterDistance = 81
        Me.SplitContainer1.TabIndex = 1
        Me.Panel9.BackColor = System.Drawing.SystemColors.Control
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel9.Controls.Add(Me.BtnExcelOutPut)
        Me.Panel9.Controls.Add(Me.DataGridView1)
        Me.Panel9.Controls.Add(Me.TextBoxJZMJ)
        Me.Panel9.Controls.Add(Me.Label2)
        Me.Panel9.Controls.Add(Me.BtnYesLook)
        Me.Panel9.Controls.Add(Me.GroupBox1)
        Me.Panel9.Controls.Add(Me.BtnSetType)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Size = New System.Drawing.Size(81, 0)
        Me.Panel9.TabIndex = 1
        Me.BtnExcelOutPut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutPut.Location = New System.Drawing.Point(2, 142)
        Me.BtnExcelOutPut.Size = New System.Drawing.Size(337, 23)
        Me.BtnExcelOutPut.TabIndex = 32
        Me.BtnExcelOutPut.UseVisualStyleBackColor = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridView1.Location = New System.Drawing.Point(8, 171)
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(330, 260)
        Me.DataGridView1.TabIndex = 31
        Me.TextBoxJZMJ.Location = New System.Drawing.Point(89, 11)
        Me.TextBoxJZMJ.Size = New System.Drawing.Size(97, 21)
        Me.TextBoxJZMJ.TabIndex = 30
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 14)
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 29
        Me.BtnYesLook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesLook.Location = New System.Drawing.Point(2, 90)
        Me.BtnYesLook.Size = New System.Drawing.Size(339, 23)
        Me.BtnYesLook.TabIndex = 1
        Me.BtnYesLook.UseVisualStyleBackColor = True
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboBoxType)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 38)
        Me.GroupBox1.Size = New System.Drawing.Size(339, 49)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.ComboBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.FormattingEnabled = True
        Me.ComboBoxType.Location = New System.Drawing.Point(6, 20)
        Me.ComboBoxType.MaxDropDownItems = 9
        Me.ComboBoxType.Size = New System.Drawing.Size(331, 20)
        Me.ComboBoxType.TabIndex = 20
        Me.BtnSetType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSetType.Location = New System.Drawing.Point(2, 118)
        Me.BtnSetType.Size = New System.Drawing.Size(337, 23)
        Me.BtnSetType.TabIndex = 1
        Me.BtnSetType.UseVisualStyleBackColor = True
        Me.ssZbhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZbhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZbhz})
        Me.ssZbhz.Location = New System.Drawing.Point(0, 527)
        Me.ssZbhz.Size = New System.Drawing.Size(1137, 22)
        Me.ssZbhz.TabIndex = 6
        Me.ssZbhz.Visible = False
        Me.tlStatusZbhz.Size = New System.Drawing.Size(0, 17)
        Me.tlZbhz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZbhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn126, Me.TreeListColumn127, Me.TreeListColumn128, Me.TreeListColumn129, Me.TreeListColumn130, Me.TreeListColumn131, Me.TreeListColumn132})
        Me.tlZbhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZbhz.Location = New System.Drawing.Point(3, 0)
        Me.tlZbhz.OptionsView.ShowIndicator = False
        Me.tlZbhz.Size = New System.Drawing.Size(1134, 0)
        Me.tlZbhz.TabIndex = 0
        Me.TreeListColumn126.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn126.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn126.OptionsColumn.AllowEdit = False
        Me.TreeListColumn126.OptionsColumn.AllowMove = False
        Me.TreeListColumn126.Visible = True
        Me.TreeListColumn126.VisibleIndex = 0
        Me.TreeListColumn126.Width = 95
        Me.TreeListColumn127.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn127.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn127.OptionsColumn.AllowEdit = False
        Me.TreeListColumn127.OptionsColumn.AllowMove = False
        Me.TreeListColumn127.Visible = True
        Me.TreeListColumn127.VisibleIndex = 1
        Me.TreeListColumn127.Width = 120
        Me.TreeListColumn128.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn128.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn128.OptionsColumn.AllowEdit = False
        Me.TreeListColumn128.OptionsColumn.AllowMove = False
        Me.TreeListColumn128.Visible = True
        Me.TreeListColumn128.VisibleIndex = 2
        Me.TreeListColumn128.Width = 60
        Me.TreeListColumn129.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn129.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn129.OptionsColumn.AllowEdit = False
        Me.TreeListColumn129.OptionsColumn.AllowMove = False
        Me.TreeListColumn129.Visible = True
        Me.TreeListColumn129.VisibleIndex = 3
        Me.TreeListColumn129.Width = 60
        Me.TreeListColumn130.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn130.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn130.OptionsColumn.AllowEdit = False
        Me.TreeListColumn130.OptionsColumn.AllowMove = False
        Me.TreeListColumn130.Visible = True
        Me.TreeListColumn130.VisibleIndex = 4
        Me.TreeListColumn130.Width = 120
        Me.TreeListColumn131.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn131.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn131.OptionsColumn.AllowEdit = False
        Me.TreeListColumn131.OptionsColumn.AllowMove = False
        Me.TreeListColumn131.Visible = True
        Me.TreeListColumn131.VisibleIndex = 5
        Me.TreeListColumn131.Width = 120
        Me.TreeListColumn132.OptionsColumn.AllowEdit = False
        Me.TreeListColumn132.OptionsColumn.AllowMove = False
        Me.TreeListColumn132.Visible = True
        Me.TreeListColumn132.VisibleIndex = 6
        Me.TreeListColumn132.Width = 557
        Me.qddemcdhz.Controls.Add(Me.ssMcdhz)
        Me.qddemcdhz.Controls.Add(Me.tlMcdhz)
        Me.qddemcdhz.Controls.Add(Me.Panel8)
        Me.qddemcdhz.Location = New System.Drawing.Point(4, 184)
        Me.qddemcdhz.Size = New System.Drawing.Size(110, 0)
        Me.qddemcdhz.TabIndex = 5
        Me.qddemcdhz.UseVisualStyleBackColor = True
        Me.ssMcdhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssMcdhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusMcdhz})
        Me.ssMcdhz.Location = New System.Drawing.Point(0, 527)
        Me.ssMcdhz.Size = New System.Drawing.Size(1379, 22)
        Me.ssMcdhz.TabIndex = 8
        Me.ssMcdhz.Visible = False
        Me.tlStatusMcdhz.Size = New System.Drawing.Size(0, 17)
        Me.tlMcdhz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlMcdhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn59, Me.TreeListColumn60, Me.TreeListColumn61, Me.TreeListColumn62, Me.TreeListColumn63, Me.TreeListColumn111, Me.TreeListColumn112})
        Me.tlMcdhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlMcdhz.Location = New System.Drawing.Point(149, 0)
        Me.tlMcdhz.Size = New System.Drawing.Size(1234, 546)
        Me.tlMcdhz.TabIndex = 7
        Me.TreeListColumn59.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn59.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn59.OptionsColumn.AllowEdit = False
        Me.TreeListColumn59.OptionsColumn.AllowMove = False
        Me.TreeListColumn59.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn59.OptionsColumn.AllowSort = False
        Me.TreeListColumn59.OptionsColumn.FixedWidth = True
        Me.TreeListColumn59.OptionsColumn.ReadOnly = True
        Me.TreeListColumn59.Visible = True
        Me.TreeListColumn59.VisibleIndex = 0
        Me.TreeListColumn59.Width = 60
        Me.TreeListColumn60.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn60.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn60.OptionsColumn.AllowEdit = False
        Me.TreeListColumn60.OptionsColumn.AllowMove = False
        Me.TreeListColumn60.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn60.OptionsColumn.AllowSort = False
        Me.TreeListColumn60.OptionsColumn.FixedWidth = True
        Me.TreeListColumn60.OptionsColumn.ReadOnly = True
        Me.TreeListColumn60.Visible = True
        Me.TreeListColumn60.VisibleIndex = 1
        Me.TreeListColumn60.Width = 200
        Me.TreeListColumn61.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn61.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn61.OptionsColumn.AllowEdit = False
        Me.TreeListColumn61.OptionsColumn.AllowMove = False
        Me.TreeListColumn61.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn61.OptionsColumn.AllowSort = False
        Me.TreeListColumn61.OptionsColumn.FixedWidth = True
        Me.TreeListColumn61.OptionsColumn.ReadOnly = True
        Me.TreeListColumn61.Visible = True
        Me.TreeListColumn61.VisibleIndex = 2
        Me.TreeListColumn61.Width = 200
        Me.TreeListColumn62.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn62.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn62.OptionsColumn.AllowEdit = False
        Me.TreeListColumn62.OptionsColumn.AllowMove = False
        Me.TreeListColumn62.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn62.OptionsColumn.AllowSort = False
        Me.TreeListColumn62.OptionsColumn.FixedWidth = True
        Me.TreeListColumn62.OptionsColumn.ReadOnly = True
        Me.TreeListColumn62.Visible = True
        Me.TreeListColumn62.VisibleIndex = 3
        Me.TreeListColumn63.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn63.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn63.OptionsColumn.AllowEdit = False
        Me.TreeListColumn63.OptionsColumn.AllowMove = False
        Me.TreeListColumn63.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn63.OptionsColumn.AllowSort = False
        Me.TreeListColumn63.OptionsColumn.ReadOnly = True
        Me.TreeListColumn63.Visible = True
        Me.TreeListColumn63.VisibleIndex = 4
        Me.TreeListColumn111.OptionsColumn.AllowMove = False
        Me.TreeListColumn111.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn112.OptionsColumn.AllowMove = False
        Me.TreeListColumn112.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel8.Controls.Add(Me.tvMcdhz)
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Size = New System.Drawing.Size(140, 543)
        Me.Panel8.TabIndex = 5
        Me.tvMcdhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvMcdhz.Location = New System.Drawing.Point(-3, 3)
        Me.tvMcdhz.Size = New System.Drawing.Size(143, 537)
        Me.tvMcdhz.TabIndex = 0
        Me.qddezshz.Controls.Add(Me.ssZshz)
        Me.qddezshz.Controls.Add(Me.tlZshz)
        Me.qddezshz.Controls.Add(Me.tvZshz)
        Me.qddezshz.Location = New System.Drawing.Point(4, 184)
        Me.qddezshz.Size = New System.Drawing.Size(110, 0)
        Me.qddezshz.TabIndex = 4
        Me.qddezshz.UseVisualStyleBackColor = True
        Me.ssZshz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZshz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZshz})
        Me.ssZshz.Location = New System.Drawing.Point(0, 527)
        Me.ssZshz.Size = New System.Drawing.Size(1379, 22)
        Me.ssZshz.TabIndex = 9
        Me.ssZshz.Visible = False
        Me.tlStatusZshz.Size = New System.Drawing.Size(0, 17)
        Me.tlZshz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZshz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn64, Me.TreeListColumn65, Me.TreeListColumn66, Me.TreeListColumn67, Me.TreeListColumn68, Me.TreeListColumn109, Me.TreeListColumn110})
        Me.tlZshz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZshz.Location = New System.Drawing.Point(189, 3)
        Me.tlZshz.Size = New System.Drawing.Size(1188, 543)
        Me.tlZshz.TabIndex = 8
        Me.TreeListColumn64.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn64.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn64.OptionsColumn.AllowEdit = False
        Me.TreeListColumn64.OptionsColumn.AllowMove = False
        Me.TreeListColumn64.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn64.OptionsColumn.AllowSort = False
        Me.TreeListColumn64.OptionsColumn.FixedWidth = True
        Me.TreeListColumn64.OptionsColumn.ReadOnly = True
        Me.TreeListColumn64.Visible = True
        Me.TreeListColumn64.VisibleIndex = 0
        Me.TreeListColumn64.Width = 60
        Me.TreeListColumn65.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn65.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn65.OptionsColumn.AllowEdit = False
        Me.TreeListColumn65.OptionsColumn.AllowMove = False
        Me.TreeListColumn65.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn65.OptionsColumn.AllowSort = False
        Me.TreeListColumn65.OptionsColumn.FixedWidth = True
        Me.TreeListColumn65.OptionsColumn.ReadOnly = True
        Me.TreeListColumn65.Visible = True
        Me.TreeListColumn65.VisibleIndex = 1
        Me.TreeListColumn65.Width = 200
        Me.TreeListColumn66.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn66.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn66.OptionsColumn.AllowEdit = False
        Me.TreeListColumn66.OptionsColumn.AllowMove = False
        Me.TreeListColumn66.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn66.OptionsColumn.AllowSort = False
        Me.TreeListColumn66.OptionsColumn.FixedWidth = True
        Me.TreeListColumn66.OptionsColumn.ReadOnly = True
        Me.TreeListColumn66.Visible = True
        Me.TreeListColumn66.VisibleIndex = 2
        Me.TreeListColumn66.Width = 150
        Me.TreeListColumn67.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn67.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn67.OptionsColumn.AllowEdit = False
        Me.TreeListColumn67.OptionsColumn.AllowMove = False
        Me.TreeListColumn67.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn67.OptionsColumn.AllowSort = False
        Me.TreeListColumn67.OptionsColumn.FixedWidth = True
        Me.TreeListColumn67.OptionsColumn.ReadOnly = True
        Me.TreeListColumn67.Visible = True
        Me.TreeListColumn67.VisibleIndex = 3
        Me.TreeListColumn67.Width = 50
        Me.TreeListColumn68.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn68.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn68.OptionsColumn.AllowEdit = False
        Me.TreeListColumn68.OptionsColumn.AllowMove = False
        Me.TreeListColumn68.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn68.OptionsColumn.AllowSort = False
        Me.TreeListColumn68.OptionsColumn.ReadOnly = True
        Me.TreeListColumn68.Visible = True
        Me.TreeListColumn68.VisibleIndex = 4
        Me.TreeListColumn109.OptionsColumn.AllowMove = False
        Me.TreeListColumn109.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn110.OptionsColumn.AllowMove = False
        Me.TreeListColumn110.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.tvZshz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvZshz.Location = New System.Drawing.Point(5, 5)
        Me.tvZshz.Size = New System.Drawing.Size(178, 541)
        Me.tvZshz.TabIndex = 0
        Me.qddegcl.Controls.Add(Me.GRBDorletor)
        Me.qddegcl.Controls.Add(Me.Panel6)
        Me.qddegcl.Controls.Add(Me.TabDORLETOR)
        Me.qddegcl.Location = New System.Drawing.Point(4, 184)
        Me.qddegcl.Size = New System.Drawing.Size(110, 0)
        Me.qddegcl.TabIndex = 3
        Me.qddegcl.UseVisualStyleBackColor = True
        Me.GRBDorletor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBDorletor.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBDorletor.Location = New System.Drawing.Point(137, 2)
        Me.GRBDorletor.Size = New System.Drawing.Size(1239, 22)
        Me.GRBDorletor.TabIndex = 6
        Me.GRBDorletor.TabStop = False
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Size = New System.Drawing.Size(135, 542)
        Me.Panel6.TabIndex = 5
        Me.Panel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel7.Controls.Add(Me.Btncsde)
        Me.Panel7.Controls.Add(Me.Btnfbde)
        Me.Panel7.Controls.Add(Me.BtnCsQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnCsQdDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDORLETOR)
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Size = New System.Drawing.Size(132, 536)
        Me.Panel7.TabIndex = 3
        Me.Btncsde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btncsde.Location = New System.Drawing.Point(0, 115)
        Me.Btncsde.Size = New System.Drawing.Size(132, 23)
        Me.Btncsde.TabIndex = 8
        Me.Btncsde.UseVisualStyleBackColor = True
        Me.Btnfbde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btnfbde.Location = New System.Drawing.Point(0, 92)
        Me.Btnfbde.Size = New System.Drawing.Size(132, 23)
        Me.Btnfbde.TabIndex = 7
        Me.Btnfbde.UseVisualStyleBackColor = True
        Me.BtnCsQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDeDORLETOR.Location = New System.Drawing.Point(0, 69)
        Me.BtnCsQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDeDORLETOR.TabIndex = 6
        Me.BtnCsQdDeDORLETOR.UseVisualStyleBackColor = True
        Me.BtnCsQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDORLETOR.Location = New System.Drawing.Point(0, 46)
        Me.BtnCsQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDORLETOR.TabIndex = 5
        Me.BtnCsQdDORLETOR.UseVisualStyleBackColor = True
        Me.BtnFbQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDeDORLETOR.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDeDORLETOR.TabIndex = 4
        Me.BtnFbQdDeDORLETOR.UseVisualStyleBackColor = True
        Me.BtnFbQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDORLETOR.Location = New System.Drawing.Point(0, 0)
        Me.BtnFbQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDORLETOR.TabIndex = 3
        Me.BtnFbQdDORLETOR.UseVisualStyleBackColor = True
        Me.TabDORLETOR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabDORLETOR.Controls.Add(Me.FBQdResult)
        Me.TabDORLETOR.Controls.Add(Me.FBNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSHaveDe)
        Me.TabDORLETOR.Controls.Add(Me.DEResult)
        Me.TabDORLETOR.Controls.Add(Me.CSDeResult)
        Me.TabDORLETOR.Location = New System.Drawing.Point(137, 0)
        Me.TabDORLETOR.SelectedIndex = 0
        Me.TabDORLETOR.Size = New System.Drawing.Size(1246, 546)
        Me.TabDORLETOR.TabIndex = 1
        Me.FBQdResult.Controls.Add(Me.ssGclqd)
        Me.FBQdResult.Controls.Add(Me.tlGclqd)
        Me.FBQdResult.Location = New System.Drawing.Point(4, 22)
        Me.FBQdResult.Padding = New System.Windows.Forms.Padding(3)
        Me.FBQdResult.Size = New System.Drawing.Size(1238, 520)
        Me.FBQdResult.TabIndex = 0
        Me.FBQdResult.UseVisualStyleBackColor = True
        Me.ssGclqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclqd})
        Me.ssGclqd.Location = New System.Drawing.Point(3, 495)
        Me.ssGclqd.Size = New System.Drawing.Size(1232, 22)
        Me.ssGclqd.TabIndex = 7
        Me.tlStatusGclqd.Size = New System.Drawing.Size(0, 17)
        Me.tlGclqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlGclqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn39, Me.TreeListColumn40, Me.TreeListColumn41, Me.TreeListColumn113, Me.TreeListColumn42, Me.TreeListColumn43, Me.TreeListColumn97, Me.TreeListColumn98})
        Me.tlGclqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlGclqd.Location = New System.Drawing.Point(-4, 3)
        Me.tlGclqd.Size = New System.Drawing.Size(1242, 489)
        Me.tlGclqd.TabIndex = 6
        Me.TreeListColumn39.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn39.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn39.OptionsColumn.AllowEdit = False
        Me.TreeListColumn39.OptionsColumn.AllowMove = False
        Me.TreeListColumn39.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn39.OptionsColumn.AllowSort = False
        Me.TreeListColumn39.OptionsColumn.FixedWidth = True
        Me.TreeListColumn39.OptionsColumn.ReadOnly = True
        Me.TreeListColumn39.Visible = True
        Me.TreeListColumn39.VisibleIndex = 0
        Me.TreeListColumn39.Width = 60
        Me.TreeListColumn40.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn40.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn40.OptionsColumn.AllowEdit = False
        Me.TreeListColumn40.OptionsColumn.AllowMove = False
        Me.TreeListColumn40.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn40.OptionsColumn.AllowSort = False
        Me.TreeListColumn40.OptionsColumn.FixedWidth = True
        Me.TreeListColumn40.OptionsColumn.ReadOnly = True
        Me.TreeListColumn40.Visible = True
        Me.TreeListColumn40.VisibleIndex = 1
        Me.TreeListColumn40.Width = 150
        Me.TreeListColumn41.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn41.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn41.OptionsColumn.AllowEdit = False
        Me.TreeListColumn41.OptionsColumn.AllowMove = False
        Me.TreeListColumn41.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn41.OptionsColumn.AllowSort = False
        Me.TreeListColumn41.OptionsColumn.FixedWidth = True
        Me.TreeListColumn41.OptionsColumn.ReadOnly = True
        Me.TreeListColumn41.Visible = True
        Me.TreeListColumn41.VisibleIndex = 2
        Me.TreeListColumn41.Width = 150
        Me.TreeListColumn113.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn113.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn113.OptionsColumn.AllowEdit = False
        Me.TreeListColumn113.OptionsColumn.AllowMove = False
        Me.TreeListColumn113.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn113.OptionsColumn.AllowSort = False
        Me.TreeListColumn113.OptionsColumn.FixedWidth = True
        Me.TreeListColumn113.OptionsColumn.ReadOnly = True
        Me.TreeListColumn113.Visible = True
        Me.TreeListColumn113.VisibleIndex = 3
        Me.TreeListColumn113.Width = 150
        Me.TreeListColumn42.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn42.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn42.OptionsColumn.AllowEdit = False
        Me.TreeListColumn42.OptionsColumn.AllowMove = False
        Me.TreeListColumn42.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn42.OptionsColumn.AllowSort = False
        Me.TreeListColumn42.OptionsColumn.FixedWidth = True
        Me.TreeListColumn42.OptionsColumn.ReadOnly = True
        Me.TreeListColumn42.Visible = True
        Me.TreeListColumn42.VisibleIndex = 4
        Me.TreeListColumn42.Width = 50
        Me.TreeListColumn43.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn43.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn43.OptionsColumn.AllowEdit = False
        Me.TreeListColumn43.OptionsColumn.AllowMove = False
        Me.TreeListColumn43.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn43.OptionsColumn.AllowSort = False
        Me.TreeListColumn43.OptionsColumn.ReadOnly = True
        Me.TreeListColumn43.Visible = True
        Me.TreeListColumn43.VisibleIndex = 5
        Me.TreeListColumn43.Width = 527
        Me.TreeListColumn97.OptionsColumn.AllowMove = False
        Me.TreeListColumn97.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn98.OptionsColumn.AllowMove = False
        Me.TreeListColumn98.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.FBNoDe.Controls.Add(Me.ssGclqdde)
        Me.FBNoDe.Controls.Add(Me.TreeQdDeResult)
        Me.FBNoDe.Location = New System.Drawing.Point(4, 22)
        Me.FBNoDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FBNoDe.Size = New System.Drawing.Size(1238, 520)
        Me.FBNoDe.TabIndex = 1
        Me.FBNoDe.UseVisualStyleBackColor = True
        Me.ssGclqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclqdde})
        Me.ssGclqdde.Location = New System.Drawing.Point(3, 495)
        Me.ssGclqdde.Size = New System.Drawing.Size(1232, 22)
        Me.ssGclqdde.TabIndex = 8
        Me.tlStatusGclqdde.Size = New System.Drawing.Size(0, 17)
        Me.TreeQdDeResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn34, Me.TreeListColumn35, Me.TreeListColumn36, Me.TreeListColumn114, Me.TreeListColumn37, Me.TreeListColumn38, Me.TreeListColumn99, Me.TreeListColumn100, Me.TreeListColumn133, Me.TreeListColumn134})
        Me.TreeQdDeResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeQdDeResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeQdDeResult.Location = New System.Drawing.Point(3, 3)
        Me.TreeQdDeResult.Size = New System.Drawing.Size(1232, 514)
        Me.TreeQdDeResult.TabIndex = 5
        Me.TreeListColumn34.OptionsColumn.AllowEdit = False
        Me.TreeListColumn34.OptionsColumn.AllowSort = False
        Me.TreeListColumn34.OptionsColumn.FixedWidth = True
        Me.TreeListColumn34.OptionsColumn.ReadOnly = True
        Me.TreeListColumn34.Visible = True
        Me.TreeListColumn34.VisibleIndex = 0
        Me.TreeListColumn34.Width = 60
        Me.TreeListColumn35.OptionsColumn.AllowEdit = False
        Me.TreeListColumn35.OptionsColumn.AllowSort = False
        Me.TreeListColumn35.OptionsColumn.FixedWidth = True
        Me.TreeListColumn35.OptionsColumn.ReadOnly = True
        Me.TreeListColumn35.Visible = True
        Me.TreeListColumn35.VisibleIndex = 1
        Me.TreeListColumn35.Width = 150
        Me.TreeListColumn36.OptionsColumn.AllowEdit = False
        Me.TreeListColumn36.OptionsColumn.AllowSort = False
        Me.TreeListColumn36.OptionsColumn.FixedWidth = True
        Me.TreeListColumn36.OptionsColumn.ReadOnly = True
        Me.TreeListColumn36.Visible = True
        Me.TreeListColumn36.VisibleIndex = 2
        Me.TreeListColumn36.Width = 150
        Me.TreeListColumn114.OptionsColumn.AllowEdit = False
        Me.TreeListColumn114.OptionsColumn.AllowSort = False
        Me.TreeListColumn114.OptionsColumn.FixedWidth = True
        Me.TreeListColumn114.OptionsColumn.ReadOnly = True
        Me.TreeListColumn114.Visible = True
        Me.TreeListColumn114.VisibleIndex = 3
        Me.TreeListColumn114.Width = 546
        Me.TreeListColumn37.OptionsColumn.AllowEdit = False
        Me.TreeListColumn37.OptionsColumn.AllowSort = False
        Me.TreeListColumn37.OptionsColumn.FixedWidth = True
        Me.TreeListColumn37.OptionsColumn.ReadOnly = True
        Me.TreeListColumn37.Visible = True
        Me.TreeListColumn37.VisibleIndex = 4
        Me.TreeListColumn37.Width = 93
        Me.TreeListColumn38.OptionsColumn.AllowEdit = False
        Me.TreeListColumn38.OptionsColumn.AllowSort = False
        Me.TreeListColumn38.OptionsColumn.ReadOnly = True
        Me.TreeListColumn38.Visible = True
        Me.TreeListColumn38.VisibleIndex = 5
        Me.TreeListColumn38.Width = 163
        Me.TreeListColumn133.OptionsColumn.AllowEdit = False
        Me.TreeListColumn133.OptionsColumn.AllowMove = False
        Me.TreeListColumn133.OptionsColumn.AllowSort = False
        Me.TreeListColumn133.OptionsColumn.ReadOnly = True
        Me.TreeListColumn133.Width = 162
        Me.TreeListColumn134.OptionsColumn.AllowEdit = False
        Me.TreeListColumn134.OptionsColumn.AllowMove = False
        Me.TreeListColumn134.OptionsColumn.AllowSort = False
        Me.TreeListColumn134.OptionsColumn.ReadOnly = True
        Me.TreeListColumn134.Width = 162
        Me.CSNoDe.Controls.Add(Me.ssGclcsqd)
        Me.CSNoDe.Controls.Add(Me.TreeCSQdResult)
        Me.CSNoDe.Location = New System.Drawing.Point(4, 22)
        Me.CSNoDe.Size = New System.Drawing.Size(1238, 520)
        Me.CSNoDe.TabIndex = 2
        Me.CSNoDe.UseVisualStyleBackColor = True
        Me.ssGclcsqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsqd})
        Me.ssGclcsqd.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsqd.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsqd.TabIndex = 8
        Me.tlStatusGclcsqd.Size = New System.Drawing.Size(0, 17)
        Me.TreeCSQdResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn29, Me.TreeListColumn30, Me.TreeListColumn31, Me.TreeListColumn115, Me.TreeListColumn32, Me.TreeListColumn33, Me.TreeListColumn101, Me.TreeListColumn102})
        Me.TreeCSQdResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSQdResult.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSQdResult.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSQdResult.TabIndex = 4
        Me.TreeListColumn29.OptionsColumn.AllowEdit = False
        Me.TreeListColumn29.OptionsColumn.AllowSort = False
        Me.TreeListColumn29.OptionsColumn.FixedWidth = True
        Me.TreeListColumn29.OptionsColumn.ReadOnly = True
        Me.TreeListColumn29.Visible = True
        Me.TreeListColumn29.VisibleIndex = 0
        Me.TreeListColumn29.Width = 60
        Me.TreeListColumn30.OptionsColumn.AllowEdit = False
        Me.TreeListColumn30.OptionsColumn.AllowSort = False
        Me.TreeListColumn30.OptionsColumn.FixedWidth = True
        Me.TreeListColumn30.OptionsColumn.ReadOnly = True
        Me.TreeListColumn30.Visible = True
        Me.TreeListColumn30.VisibleIndex = 1
        Me.TreeListColumn30.Width = 150
        Me.TreeListColumn31.OptionsColumn.AllowEdit = False
        Me.TreeListColumn31.OptionsColumn.AllowSort = False
        Me.TreeListColumn31.OptionsColumn.FixedWidth = True
        Me.TreeListColumn31.OptionsColumn.ReadOnly = True
        Me.TreeListColumn31.Visible = True
        Me.TreeListColumn31.VisibleIndex = 2
        Me.TreeListColumn31.Width = 150
        Me.TreeListColumn115.OptionsColumn.AllowEdit = False
        Me.TreeListColumn115.OptionsColumn.AllowSort = False
        Me.TreeListColumn115.OptionsColumn.FixedWidth = True
        Me.TreeListColumn115.OptionsColumn.ReadOnly = True
        Me.TreeListColumn115.Visible = True
        Me.TreeListColumn115.VisibleIndex = 3
        Me.TreeListColumn115.Width = 150
        Me.TreeListColumn32.OptionsColumn.AllowEdit = False
        Me.TreeListColumn32.OptionsColumn.AllowSort = False
        Me.TreeListColumn32.OptionsColumn.FixedWidth = True
        Me.TreeListColumn32.OptionsColumn.ReadOnly = True
        Me.TreeListColumn32.Visible = True
        Me.TreeListColumn32.VisibleIndex = 4
        Me.TreeListColumn32.Width = 50
        Me.TreeListColumn33.OptionsColumn.AllowEdit = False
        Me.TreeListColumn33.OptionsColumn.AllowSort = False
        Me.TreeListColumn33.OptionsColumn.ReadOnly = True
        Me.TreeListColumn33.Visible = True
        Me.TreeListColumn33.VisibleIndex = 5
        Me.CSHaveDe.Controls.Add(Me.ssGclcsqdde)
        Me.CSHaveDe.Controls.Add(Me.TreeCSQdDeResults)
        Me.CSHaveDe.Location = New System.Drawing.Point(4, 22)
        Me.CSHaveDe.Size = New System.Drawing.Size(1238, 520)
        Me.CSHaveDe.TabIndex = 3
        Me.CSHaveDe.UseVisualStyleBackColor = True
        Me.ssGclcsqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsqdde})
        Me.ssGclcsqdde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsqdde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsqdde.TabIndex = 8
        Me.tlStatusGclcsqdde.Size = New System.Drawing.Size(0, 17)
        Me.TreeCSQdDeResults.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn44, Me.TreeListColumn45, Me.TreeListColumn46, Me.TreeListColumn116, Me.TreeListColumn47, Me.TreeListColumn48, Me.TreeListColumn103, Me.TreeListColumn104, Me.TreeListColumn117, Me.TreeListColumn135})
        Me.TreeCSQdDeResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSQdDeResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSQdDeResults.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSQdDeResults.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSQdDeResults.TabIndex = 5
        Me.TreeListColumn44.OptionsColumn.AllowEdit = False
        Me.TreeListColumn44.OptionsColumn.AllowSort = False
        Me.TreeListColumn44.OptionsColumn.FixedWidth = True
        Me.TreeListColumn44.OptionsColumn.ReadOnly = True
        Me.TreeListColumn44.Visible = True
        Me.TreeListColumn44.VisibleIndex = 0
        Me.TreeListColumn44.Width = 60
        Me.TreeListColumn45.OptionsColumn.AllowEdit = False
        Me.TreeListColumn45.OptionsColumn.AllowSort = False
        Me.TreeListColumn45.OptionsColumn.FixedWidth = True
        Me.TreeListColumn45.OptionsColumn.ReadOnly = True
        Me.TreeListColumn45.Visible = True
        Me.TreeListColumn45.VisibleIndex = 1
        Me.TreeListColumn45.Width = 150
        Me.TreeListColumn46.OptionsColumn.AllowEdit = False
        Me.TreeListColumn46.OptionsColumn.AllowSort = False
        Me.TreeListColumn46.OptionsColumn.FixedWidth = True
        Me.TreeListColumn46.OptionsColumn.ReadOnly = True
        Me.TreeListColumn46.Visible = True
        Me.TreeListColumn46.VisibleIndex = 2
        Me.TreeListColumn46.Width = 197
        Me.TreeListColumn116.OptionsColumn.AllowEdit = False
        Me.TreeListColumn116.OptionsColumn.AllowSort = False
        Me.TreeListColumn116.OptionsColumn.FixedWidth = True
        Me.TreeListColumn116.OptionsColumn.ReadOnly = True
        Me.TreeListColumn116.Visible = True
        Me.TreeListColumn116.VisibleIndex = 3
        Me.TreeListColumn116.Width = 431
        Me.TreeListColumn47.OptionsColumn.AllowEdit = False
        Me.TreeListColumn47.OptionsColumn.AllowSort = False
        Me.TreeListColumn47.OptionsColumn.FixedWidth = True
        Me.TreeListColumn47.OptionsColumn.ReadOnly = True
        Me.TreeListColumn47.Visible = True
        Me.TreeListColumn47.VisibleIndex = 4
        Me.TreeListColumn47.Width = 123
        Me.TreeListColumn48.OptionsColumn.AllowEdit = False
        Me.TreeListColumn48.OptionsColumn.AllowSort = False
        Me.TreeListColumn48.OptionsColumn.ReadOnly = True
        Me.TreeListColumn48.Visible = True
        Me.TreeListColumn48.VisibleIndex = 5
        Me.TreeListColumn48.Width = 178
        Me.TreeListColumn117.OptionsColumn.AllowEdit = False
        Me.TreeListColumn117.OptionsColumn.AllowMove = False
        Me.TreeListColumn117.OptionsColumn.AllowSort = False
        Me.TreeListColumn117.OptionsColumn.ReadOnly = True
        Me.TreeListColumn117.Width = 177
        Me.TreeListColumn135.OptionsColumn.AllowEdit = False
        Me.TreeListColumn135.OptionsColumn.AllowMove = False
        Me.TreeListColumn135.OptionsColumn.AllowSort = False
        Me.TreeListColumn135.OptionsColumn.ReadOnly = True
        Me.TreeListColumn135.Width = 176
        Me.DEResult.Controls.Add(Me.ssGclfbde)
        Me.DEResult.Controls.Add(Me.TreeFBde)
        Me.DEResult.Location = New System.Drawing.Point(4, 22)
        Me.DEResult.Size = New System.Drawing.Size(1238, 520)
        Me.DEResult.TabIndex = 4
        Me.DEResult.UseVisualStyleBackColor = True
        Me.ssGclfbde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclfbde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclfbde})
        Me.ssGclfbde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclfbde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclfbde.TabIndex = 8
        Me.tlStatusGclfbde.Size = New System.Drawing.Size(0, 17)
        Me.TreeFBde.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn49, Me.TreeListColumn50, Me.TreeListColumn51, Me.TreeListColumn52, Me.TreeListColumn53, Me.TreeListColumn105, Me.TreeListColumn106})
        Me.TreeFBde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFBde.Location = New System.Drawing.Point(0, 0)
        Me.TreeFBde.Size = New System.Drawing.Size(1238, 520)
        Me.TreeFBde.TabIndex = 6
        Me.TreeListColumn49.OptionsColumn.AllowEdit = False
        Me.TreeListColumn49.OptionsColumn.AllowSort = False
        Me.TreeListColumn49.OptionsColumn.FixedWidth = True
        Me.TreeListColumn49.OptionsColumn.ReadOnly = True
        Me.TreeListColumn49.Visible = True
        Me.TreeListColumn49.VisibleIndex = 0
        Me.TreeListColumn49.Width = 60
        Me.TreeListColumn50.OptionsColumn.AllowEdit = False
        Me.TreeListColumn50.OptionsColumn.AllowSort = False
        Me.TreeListColumn50.OptionsColumn.FixedWidth = True
        Me.TreeListColumn50.OptionsColumn.ReadOnly = True
        Me.TreeListColumn50.Visible = True
        Me.TreeListColumn50.VisibleIndex = 1
        Me.TreeListColumn50.Width = 150
        Me.TreeListColumn51.OptionsColumn.AllowEdit = False
        Me.TreeListColumn51.OptionsColumn.AllowSort = False
        Me.TreeListColumn51.OptionsColumn.FixedWidth = True
        Me.TreeListColumn51.OptionsColumn.ReadOnly = True
        Me.TreeListColumn51.Visible = True
        Me.TreeListColumn51.VisibleIndex = 2
        Me.TreeListColumn51.Width = 150
        Me.TreeListColumn52.OptionsColumn.AllowEdit = False
        Me.TreeListColumn52.OptionsColumn.AllowSort = False
        Me.TreeListColumn52.OptionsColumn.FixedWidth = True
        Me.TreeListColumn52.OptionsColumn.ReadOnly = True
        Me.TreeListColumn52.Visible = True
        Me.TreeListColumn52.VisibleIndex = 3
        Me.TreeListColumn52.Width = 50
        Me.TreeListColumn53.OptionsColumn.AllowEdit = False
        Me.TreeListColumn53.OptionsColumn.AllowSort = False
        Me.TreeListColumn53.OptionsColumn.ReadOnly = True
        Me.TreeListColumn53.Visible = True
        Me.TreeListColumn53.VisibleIndex = 4
        Me.CSDeResult.Controls.Add(Me.ssGclcsde)
        Me.CSDeResult.Controls.Add(Me.TreeCSDe)
        Me.CSDeResult.Location = New System.Drawing.Point(4, 22)
        Me.CSDeResult.Size = New System.Drawing.Size(1238, 520)
        Me.CSDeResult.TabIndex = 5
        Me.CSDeResult.UseVisualStyleBackColor = True
        Me.ssGclcsde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsde})
        Me.ssGclcsde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsde.TabIndex = 8
        Me.tlStatusGclcsde.Size = New System.Drawing.Size(0, 17)
        Me.TreeCSDe.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn54, Me.TreeListColumn55, Me.TreeListColumn56, Me.TreeListColumn57, Me.TreeListColumn58, Me.TreeListColumn107, Me.TreeListColumn108})
        Me.TreeCSDe.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.TreeCSDe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSDe.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSDe.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSDe.TabIndex = 7
        Me.TreeListColumn54.OptionsColumn.AllowEdit = False
        Me.TreeListColumn54.OptionsColumn.AllowSort = False
        Me.TreeListColumn54.OptionsColumn.FixedWidth = True
        Me.TreeListColumn54.OptionsColumn.ReadOnly = True
        Me.TreeListColumn54.Visible = True
        Me.TreeListColumn54.VisibleIndex = 0
        Me.TreeListColumn54.Width = 60
        Me.TreeListColumn55.OptionsColumn.AllowEdit = False
        Me.TreeListColumn55.OptionsColumn.AllowSort = False
        Me.TreeListColumn55.OptionsColumn.FixedWidth = True
        Me.TreeListColumn55.OptionsColumn.ReadOnly = True
        Me.TreeListColumn55.Visible = True
        Me.TreeListColumn55.VisibleIndex = 1
        Me.TreeListColumn55.Width = 200
        Me.TreeListColumn56.OptionsColumn.AllowEdit = False
        Me.TreeListColumn56.OptionsColumn.AllowSort = False
        Me.TreeListColumn56.OptionsColumn.FixedWidth = True
        Me.TreeListColumn56.OptionsColumn.ReadOnly = True
        Me.TreeListColumn56.Visible = True
        Me.TreeListColumn56.VisibleIndex = 2
        Me.TreeListColumn56.Width = 200
        Me.TreeListColumn57.OptionsColumn.AllowEdit = False
        Me.TreeListColumn57.OptionsColumn.AllowSort = False
        Me.TreeListColumn57.OptionsColumn.FixedWidth = True
        Me.TreeListColumn57.OptionsColumn.ReadOnly = True
        Me.TreeListColumn57.Visible = True
        Me.TreeListColumn57.VisibleIndex = 3
        Me.TreeListColumn57.Width = 50
        Me.TreeListColumn58.OptionsColumn.AllowEdit = False
        Me.TreeListColumn58.OptionsColumn.AllowSort = False
        Me.TreeListColumn58.OptionsColumn.ReadOnly = True
        Me.TreeListColumn58.Visible = True
        Me.TreeListColumn58.VisibleIndex = 4
        Me.zdyhzb.Controls.Add(Me.Panel10)
        Me.zdyhzb.Controls.Add(Me.ssZdyhz)
        Me.zdyhzb.Controls.Add(Me.tlZdyhzb)
        Me.zdyhzb.Controls.Add(Me.tvZdyhzb)
        Me.zdyhzb.Location = New System.Drawing.Point(4, 184)
        Me.zdyhzb.Size = New System.Drawing.Size(110, 0)
        Me.zdyhzb.TabIndex = 9
        Me.zdyhzb.UseVisualStyleBackColor = True
        Me.Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.rbtnDEUserdefined)
        Me.Panel10.Controls.Add(Me.rbtnQDUserdefined)
        Me.Panel10.Controls.Add(Me.btnUserdefineSetting)
        Me.Panel10.Controls.Add(Me.llblTip)
        Me.Panel10.Controls.Add(Me.chkEnumerationMode)
        Me.Panel10.Controls.Add(Me.btnZdyhzOrder)
        Me.Panel10.Controls.Add(Me.btnZdyhzFilter)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle3)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle2)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle1)
        Me.Panel10.Controls.Add(Me.lblMode)
        Me.Panel10.Location = New System.Drawing.Point(201, 1)
        Me.Panel10.Size = New System.Drawing.Size(1175, 29)
        Me.Panel10.TabIndex = 7
        Me.rbtnDEUserdefined.AutoSize = True
        Me.rbtnDEUserdefined.Location = New System.Drawing.Point(81, 6)
        Me.rbtnDEUserdefined.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDEUserdefined.TabIndex = 38
        Me.rbtnDEUserdefined.UseVisualStyleBackColor = True
        Me.rbtnQDUserdefined.AutoSize = True
        Me.rbtnQDUserdefined.Checked = True
        Me.rbtnQDUserdefined.Location = New System.Drawing.Point(4, 6)
        Me.rbtnQDUserdefined.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDUserdefined.TabIndex = 37
        Me.rbtnQDUserdefined.TabStop = True
        Me.rbtnQDUserdefined.UseVisualStyleBackColor = True
        Me.btnUserdefineSetting.Enabled = False
        Me.btnUserdefineSetting.Location = New System.Drawing.Point(159, 3)
        Me.btnUserdefineSetting.Size = New System.Drawing.Size(103, 23)
        Me.btnUserdefineSetting.TabIndex = 36
        Me.btnUserdefineSetting.UseVisualStyleBackColor = True
        Me.llblTip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblTip.AutoSize = True
        Me.llblTip.Location = New System.Drawing.Point(1021, 7)
        Me.llblTip.Size = New System.Drawing.Size(149, 12)
        Me.llblTip.TabIndex = 7
        Me.llblTip.TabStop = True
        Me.llblTip.Visible = False
        Me.chkEnumerationMode.AutoSize = True
        Me.chkEnumerationMode.Location = New System.Drawing.Point(443, 6)
        Me.chkEnumerationMode.Size = New System.Drawing.Size(96, 16)
        Me.chkEnumerationMode.TabIndex = 6
        Me.chkEnumerationMode.UseVisualStyleBackColor = True
        Me.btnZdyhzOrder.Location = New System.Drawing.Point(352, 3)
        Me.btnZdyhzOrder.Size = New System.Drawing.Size(75, 23)
        Me.btnZdyhzOrder.TabIndex = 5
        Me.btnZdyhzOrder.UseVisualStyleBackColor = True
        Me.btnZdyhzFilter.Location = New System.Drawing.Point(269, 3)
        Me.btnZdyhzFilter.Size = New System.Drawing.Size(75, 23)
        Me.btnZdyhzFilter.TabIndex = 4
        Me.btnZdyhzFilter.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle3.AutoSize = True
        Me.rbtnZdyhzStyle3.Location = New System.Drawing.Point(831, 6)
        Me.rbtnZdyhzStyle3.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle3.TabIndex = 3
        Me.rbtnZdyhzStyle3.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle3.Visible = False
        Me.rbtnZdyhzStyle2.AutoSize = True
        Me.rbtnZdyhzStyle2.Location = New System.Drawing.Point(772, 6)
        Me.rbtnZdyhzStyle2.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle2.TabIndex = 2
        Me.rbtnZdyhzStyle2.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle2.Visible = False
        Me.rbtnZdyhzStyle1.AutoSize = True
        Me.rbtnZdyhzStyle1.Location = New System.Drawing.Point(713, 5)
        Me.rbtnZdyhzStyle1.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle1.TabIndex = 1
        Me.rbtnZdyhzStyle1.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle1.Visible = False
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(630, 8)
        Me.lblMode.Size = New System.Drawing.Size(77, 12)
        Me.lblMode.TabIndex = 0
        Me.lblMode.Visible = False
        Me.ssZdyhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZdyhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZdyhzb})
        Me.ssZdyhz.Location = New System.Drawing.Point(0, -22)
        Me.ssZdyhz.Size = New System.Drawing.Size(110, 22)
        Me.ssZdyhz.TabIndex = 6
        Me.tlStatusZdyhzb.Size = New System.Drawing.Size(95, 17)
        Me.tlStatusZdyhzb.Spring = True
        Me.tlStatusZdyhzb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tlZdyhzb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZdyhzb.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.tlZdyhzb.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZdyhzb.Location = New System.Drawing.Point(201, 32)
        Me.tlZdyhzb.OptionsMenu.EnableColumnMenu = False
        Me.tlZdyhzb.OptionsSelection.MultiSelect = True
        Me.tlZdyhzb.OptionsView.ShowIndicator = False
        Me.tlZdyhzb.Size = New System.Drawing.Size(1176, 492)
        Me.tlZdyhzb.TabIndex = 5
        Me.tlZdyhzb.TreeLevelWidth = 12
        Me.tvZdyhzb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvZdyhzb.Location = New System.Drawing.Point(2, 0)
        Me.tvZdyhzb.Size = New System.Drawing.Size(193, 524)
        Me.tvZdyhzb.TabIndex = 4
        Me.qddecsqd.Controls.Add(Me.GRBCS)
        Me.qddecsqd.Controls.Add(Me.Panel4)
        Me.qddecsqd.Controls.Add(Me.TabControCuos)
        Me.qddecsqd.Location = New System.Drawing.Point(4, 184)
        Me.qddecsqd.Size = New System.Drawing.Size(110, 0)
        Me.qddecsqd.TabIndex = 2
        Me.qddecsqd.UseVisualStyleBackColor = True
        Me.GRBCS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBCS.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBCS.Location = New System.Drawing.Point(137, 6)
        Me.GRBCS.Size = New System.Drawing.Size(1239, 23)
        Me.GRBCS.TabIndex = 6
        Me.GRBCS.TabStop = False
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Size = New System.Drawing.Size(131, 544)
        Me.Panel4.TabIndex = 5
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.BTnCsDeJJ1)
        Me.Panel5.Controls.Add(Me.BtnCsQdDe1)
        Me.Panel5.Controls.Add(Me.BtnCsQd1)
        Me.Panel5.Location = New System.Drawing.Point(0, 3)
        Me.Panel5.Size = New System.Drawing.Size(128, 538)
        Me.Panel5.TabIndex = 3
        Me.BTnCsDeJJ1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BTnCsDeJJ1.Location = New System.Drawing.Point(0, 46)
        Me.BTnCsDeJJ1.Size = New System.Drawing.Size(128, 23)
        Me.BTnCsDeJJ1.TabIndex = 5
        Me.BTnCsDeJJ1.UseVisualStyleBackColor = True
        Me.BtnCsQdDe1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDe1.Location = New System.Drawing.Point(0, 23)
        Me.BtnCsQdDe1.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQdDe1.TabIndex = 4
        Me.BtnCsQdDe1.UseVisualStyleBackColor = True
        Me.BtnCsQd1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQd1.Location = New System.Drawing.Point(0, 0)
        Me.BtnCsQd1.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQd1.TabIndex = 3
        Me.BtnCsQd1.UseVisualStyleBackColor = True
        Me.TabControCuos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControCuos.Controls.Add(Me.TabPage8)
        Me.TabControCuos.Controls.Add(Me.TabPage9)
        Me.TabControCuos.Controls.Add(Me.TabPage10)
        Me.TabControCuos.Location = New System.Drawing.Point(137, 6)
        Me.TabControCuos.SelectedIndex = 0
        Me.TabControCuos.Size = New System.Drawing.Size(1243, 541)
        Me.TabControCuos.TabIndex = 4
        Me.TabPage8.Controls.Add(Me.ssCsqd1)
        Me.TabPage8.Controls.Add(Me.tlCsqd1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage8.TabIndex = 0
        Me.TabPage8.UseVisualStyleBackColor = True
        Me.ssCsqd1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqd1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqd1})
        Me.ssCsqd1.Location = New System.Drawing.Point(3, 490)
        Me.ssCsqd1.Size = New System.Drawing.Size(1229, 22)
        Me.ssCsqd1.TabIndex = 6
        Me.tlStatusCsqd1.Size = New System.Drawing.Size(0, 17)
        Me.tlCsqd1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlCsqd1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn8, Me.TreeListColumn9, Me.TreeListColumn10, Me.TreeListColumn11, Me.TreeListColumn12, Me.TreeListColumn13, Me.TreeListColumn14})
        Me.tlCsqd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCsqd1.Location = New System.Drawing.Point(0, 3)
        Me.tlCsqd1.Size = New System.Drawing.Size(1232, 484)
        Me.tlCsqd1.TabIndex = 3
        Me.TreeListColumn8.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn8.MinWidth = 16
        Me.TreeListColumn8.OptionsColumn.AllowEdit = False
        Me.TreeListColumn8.OptionsColumn.AllowMove = False
        Me.TreeListColumn8.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn8.OptionsColumn.AllowSort = False
        Me.TreeListColumn8.OptionsColumn.FixedWidth = True
        Me.TreeListColumn8.OptionsColumn.ReadOnly = True
        Me.TreeListColumn8.Visible = True
        Me.TreeListColumn8.VisibleIndex = 0
        Me.TreeListColumn8.Width = 60
        Me.TreeListColumn9.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn9.OptionsColumn.AllowEdit = False
        Me.TreeListColumn9.OptionsColumn.AllowMove = False
        Me.TreeListColumn9.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn9.OptionsColumn.AllowSort = False
        Me.TreeListColumn9.OptionsColumn.FixedWidth = True
        Me.TreeListColumn9.OptionsColumn.ReadOnly = True
        Me.TreeListColumn9.Visible = True
        Me.TreeListColumn9.VisibleIndex = 1
        Me.TreeListColumn9.Width = 200
        Me.TreeListColumn10.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn10.OptionsColumn.AllowEdit = False
        Me.TreeListColumn10.OptionsColumn.AllowMove = False
        Me.TreeListColumn10.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn10.OptionsColumn.AllowSort = False
        Me.TreeListColumn10.OptionsColumn.FixedWidth = True
        Me.TreeListColumn10.OptionsColumn.ReadOnly = True
        Me.TreeListColumn10.Visible = True
        Me.TreeListColumn10.VisibleIndex = 2
        Me.TreeListColumn10.Width = 50
        Me.TreeListColumn11.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn11.OptionsColumn.AllowEdit = False
        Me.TreeListColumn11.OptionsColumn.AllowMove = False
        Me.TreeListColumn11.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn11.OptionsColumn.AllowSort = False
        Me.TreeListColumn11.OptionsColumn.FixedWidth = True
        Me.TreeListColumn11.OptionsColumn.ReadOnly = True
        Me.TreeListColumn11.Visible = True
        Me.TreeListColumn11.VisibleIndex = 3
        Me.TreeListColumn11.Width = 100
        Me.TreeListColumn12.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn12.OptionsColumn.AllowEdit = False
        Me.TreeListColumn12.OptionsColumn.AllowMove = False
        Me.TreeListColumn12.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn12.OptionsColumn.AllowSort = False
        Me.TreeListColumn12.OptionsColumn.ReadOnly = True
        Me.TreeListColumn12.Visible = True
        Me.TreeListColumn12.VisibleIndex = 4
        Me.TreeListColumn13.OptionsColumn.AllowMove = False
        Me.TreeListColumn13.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn14.OptionsColumn.AllowMove = False
        Me.TreeListColumn14.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TabPage9.Controls.Add(Me.TreeCSqdde1)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage9.TabIndex = 1
        Me.TabPage9.UseVisualStyleBackColor = True
        Me.TreeCSqdde1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn15, Me.TreeListColumn16, Me.TreeListColumn17, Me.TreeListColumn18, Me.TreeListColumn19, Me.TreeListColumn20, Me.TreeListColumn21})
        Me.TreeCSqdde1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSqdde1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSqdde1.Location = New System.Drawing.Point(3, 3)
        Me.TreeCSqdde1.Size = New System.Drawing.Size(1229, 509)
        Me.TreeCSqdde1.TabIndex = 4
        Me.TreeListColumn15.MinWidth = 16
        Me.TreeListColumn15.OptionsColumn.AllowEdit = False
        Me.TreeListColumn15.OptionsColumn.AllowSort = False
        Me.TreeListColumn15.OptionsColumn.FixedWidth = True
        Me.TreeListColumn15.OptionsColumn.ReadOnly = True
        Me.TreeListColumn15.Visible = True
        Me.TreeListColumn15.VisibleIndex = 0
        Me.TreeListColumn15.Width = 50
        Me.TreeListColumn16.OptionsColumn.AllowEdit = False
        Me.TreeListColumn16.OptionsColumn.AllowSort = False
        Me.TreeListColumn16.OptionsColumn.FixedWidth = True
        Me.TreeListColumn16.OptionsColumn.ReadOnly = True
        Me.TreeListColumn16.Visible = True
        Me.TreeListColumn16.VisibleIndex = 1
        Me.TreeListColumn16.Width = 200
        Me.TreeListColumn17.OptionsColumn.AllowEdit = False
        Me.TreeListColumn17.OptionsColumn.AllowSort = False
        Me.TreeListColumn17.OptionsColumn.FixedWidth = True
        Me.TreeListColumn17.OptionsColumn.ReadOnly = True
        Me.TreeListColumn17.Visible = True
        Me.TreeListColumn17.VisibleIndex = 2
        Me.TreeListColumn17.Width = 50
        Me.TreeListColumn18.OptionsColumn.AllowEdit = False
        Me.TreeListColumn18.OptionsColumn.AllowSort = False
        Me.TreeListColumn18.OptionsColumn.FixedWidth = True
        Me.TreeListColumn18.OptionsColumn.ReadOnly = True
        Me.TreeListColumn18.Visible = True
        Me.TreeListColumn18.VisibleIndex = 3
        Me.TreeListColumn18.Width = 100
        Me.TreeListColumn19.OptionsColumn.AllowEdit = False
        Me.TreeListColumn19.OptionsColumn.AllowSort = False
        Me.TreeListColumn19.OptionsColumn.ReadOnly = True
        Me.TreeListColumn19.Visible = True
        Me.TreeListColumn19.VisibleIndex = 4
        Me.TabPage10.Controls.Add(Me.TreeCSJJ1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage10.TabIndex = 2
        Me.TabPage10.UseVisualStyleBackColor = True
        Me.TreeCSJJ1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn22, Me.TreeListColumn23, Me.TreeListColumn24, Me.TreeListColumn25, Me.TreeListColumn26, Me.TreeListColumn27, Me.TreeListColumn28})
        Me.TreeCSJJ1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSJJ1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSJJ1.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSJJ1.Size = New System.Drawing.Size(1235, 515)
        Me.TreeCSJJ1.TabIndex = 4
        Me.TreeListColumn22.MinWidth = 16
        Me.TreeListColumn22.OptionsColumn.AllowEdit = False
        Me.TreeListColumn22.OptionsColumn.AllowSort = False
        Me.TreeListColumn22.OptionsColumn.FixedWidth = True
        Me.TreeListColumn22.OptionsColumn.ReadOnly = True
        Me.TreeListColumn22.Visible = True
        Me.TreeListColumn22.VisibleIndex = 0
        Me.TreeListColumn22.Width = 60
        Me.TreeListColumn23.OptionsColumn.AllowEdit = False
        Me.TreeListColumn23.OptionsColumn.AllowSort = False
        Me.TreeListColumn23.OptionsColumn.FixedWidth = True
        Me.TreeListColumn23.OptionsColumn.ReadOnly = True
        Me.TreeListColumn23.Visible = True
        Me.TreeListColumn23.VisibleIndex = 1
        Me.TreeListColumn23.Width = 200
        Me.TreeListColumn24.OptionsColumn.AllowEdit = False
        Me.TreeListColumn24.OptionsColumn.AllowSort = False
        Me.TreeListColumn24.OptionsColumn.FixedWidth = True
        Me.TreeListColumn24.OptionsColumn.ReadOnly = True
        Me.TreeListColumn24.Visible = True
        Me.TreeListColumn24.VisibleIndex = 2
        Me.TreeListColumn24.Width = 50
        Me.TreeListColumn25.OptionsColumn.AllowEdit = False
        Me.TreeListColumn25.OptionsColumn.AllowSort = False
        Me.TreeListColumn25.OptionsColumn.FixedWidth = True
        Me.TreeListColumn25.OptionsColumn.ReadOnly = True
        Me.TreeListColumn25.Visible = True
        Me.TreeListColumn25.VisibleIndex = 3
        Me.TreeListColumn26.OptionsColumn.AllowEdit = False
        Me.TreeListColumn26.OptionsColumn.AllowSort = False
        Me.TreeListColumn26.OptionsColumn.ReadOnly = True
        Me.TreeListColumn26.Visible = True
        Me.TreeListColumn26.VisibleIndex = 4
        Me.TreeListColumn26.Width = 100
        Me.qddefbfx.Controls.Add(Me.GRBFbqd)
        Me.qddefbfx.Controls.Add(Me.Panel3)
        Me.qddefbfx.Controls.Add(Me.TabFbFormula)
        Me.qddefbfx.Location = New System.Drawing.Point(4, 184)
        Me.qddefbfx.Padding = New System.Windows.Forms.Padding(3)
        Me.qddefbfx.Size = New System.Drawing.Size(110, 0)
        Me.qddefbfx.TabIndex = 1
        Me.qddefbfx.UseVisualStyleBackColor = True
        Me.GRBFbqd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBFbqd.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBFbqd.Location = New System.Drawing.Point(134, 1)
        Me.GRBFbqd.Size = New System.Drawing.Size(1246, 23)
        Me.GRBFbqd.TabIndex = 3
        Me.GRBFbqd.TabStop = False
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.PanelFb)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Size = New System.Drawing.Size(131, 544)
        Me.Panel3.TabIndex = 4
        Me.PanelFb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelFb.Controls.Add(Me.btnCsdejj)
        Me.PanelFb.Controls.Add(Me.btnCsqdde)
        Me.PanelFb.Controls.Add(Me.btnCsqd)
        Me.PanelFb.Controls.Add(Me.BtnDeJJ)
        Me.PanelFb.Controls.Add(Me.BtnFbQdDe)
        Me.PanelFb.Controls.Add(Me.BtnFBQd)
        Me.PanelFb.Location = New System.Drawing.Point(0, 3)
        Me.PanelFb.Size = New System.Drawing.Size(128, 541)
        Me.PanelFb.TabIndex = 3
        Me.btnCsdejj.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsdejj.Location = New System.Drawing.Point(0, 115)
        Me.btnCsdejj.Size = New System.Drawing.Size(128, 23)
        Me.btnCsdejj.TabIndex = 8
        Me.btnCsdejj.UseVisualStyleBackColor = True
        Me.btnCsqdde.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsqdde.Location = New System.Drawing.Point(0, 92)
        Me.btnCsqdde.Size = New System.Drawing.Size(128, 23)
        Me.btnCsqdde.TabIndex = 7
        Me.btnCsqdde.UseVisualStyleBackColor = True
        Me.btnCsqd.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsqd.Location = New System.Drawing.Point(0, 69)
        Me.btnCsqd.Size = New System.Drawing.Size(128, 23)
        Me.btnCsqd.TabIndex = 6
        Me.btnCsqd.UseVisualStyleBackColor = True
        Me.BtnDeJJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnDeJJ.Location = New System.Drawing.Point(0, 46)
        Me.BtnDeJJ.Size = New System.Drawing.Size(128, 23)
        Me.BtnDeJJ.TabIndex = 5
        Me.BtnDeJJ.UseVisualStyleBackColor = True
        Me.BtnFbQdDe.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDe.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDe.Size = New System.Drawing.Size(128, 23)
        Me.BtnFbQdDe.TabIndex = 4
        Me.BtnFbQdDe.UseVisualStyleBackColor = True
        Me.BtnFBQd.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFBQd.Location = New System.Drawing.Point(0, 0)
        Me.BtnFBQd.Size = New System.Drawing.Size(128, 23)
        Me.BtnFBQd.TabIndex = 3
        Me.BtnFBQd.UseVisualStyleBackColor = True
        Me.TabFbFormula.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabFbFormula.Controls.Add(Me.FBqd)
        Me.TabFbFormula.Controls.Add(Me.FbQdDe)
        Me.TabFbFormula.Controls.Add(Me.FBdejj)
        Me.TabFbFormula.Controls.Add(Me.Csqd)
        Me.TabFbFormula.Controls.Add(Me.Csqdde)
        Me.TabFbFormula.Controls.Add(Me.Csdejj)
        Me.TabFbFormula.Location = New System.Drawing.Point(137, 3)
        Me.TabFbFormula.SelectedIndex = 0
        Me.TabFbFormula.Size = New System.Drawing.Size(1246, 546)
        Me.TabFbFormula.TabIndex = 0
        Me.FBqd.Controls.Add(Me.ssFbfxqd)
        Me.FBqd.Controls.Add(Me.tlFbfxqd)
        Me.FBqd.Location = New System.Drawing.Point(4, 22)
        Me.FBqd.Padding = New System.Windows.Forms.Padding(3)
        Me.FBqd.Size = New System.Drawing.Size(1238, 520)
        Me.FBqd.TabIndex = 0
        Me.FBqd.UseVisualStyleBackColor = True
        Me.ssFbfxqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxqd})
        Me.ssFbfxqd.Location = New System.Drawing.Point(3, 495)
        Me.ssFbfxqd.Size = New System.Drawing.Size(1232, 22)
        Me.ssFbfxqd.TabIndex = 6
        Me.tlStatusFbfxqd.Size = New System.Drawing.Size(0, 17)
        Me.tlFbfxqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlFbfxqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn76, Me.TreeListColumn77, Me.TreeListColumn78, Me.TreeListColumn79, Me.TreeListColumn80, Me.TreeListColumn81, Me.TreeListColumn82})
        Me.tlFbfxqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlFbfxqd.Location = New System.Drawing.Point(-1, 3)
        Me.tlFbfxqd.Size = New System.Drawing.Size(1236, 489)
        Me.tlFbfxqd.TabIndex = 3
        Me.TreeListColumn76.OptionsColumn.AllowEdit = False
        Me.TreeListColumn76.OptionsColumn.AllowMove = False
        Me.TreeListColumn76.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn76.OptionsColumn.AllowSort = False
        Me.TreeListColumn76.OptionsColumn.FixedWidth = True
        Me.TreeListColumn76.OptionsColumn.ReadOnly = True
        Me.TreeListColumn76.Visible = True
        Me.TreeListColumn76.VisibleIndex = 0
        Me.TreeListColumn76.Width = 60
        Me.TreeListColumn77.OptionsColumn.AllowEdit = False
        Me.TreeListColumn77.OptionsColumn.AllowMove = False
        Me.TreeListColumn77.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn77.OptionsColumn.AllowSort = False
        Me.TreeListColumn77.OptionsColumn.FixedWidth = True
        Me.TreeListColumn77.OptionsColumn.ReadOnly = True
        Me.TreeListColumn77.Visible = True
        Me.TreeListColumn77.VisibleIndex = 1
        Me.TreeListColumn77.Width = 200
        Me.TreeListColumn78.OptionsColumn.AllowEdit = False
        Me.TreeListColumn78.OptionsColumn.AllowMove = False
        Me.TreeListColumn78.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn78.OptionsColumn.AllowSort = False
        Me.TreeListColumn78.OptionsColumn.FixedWidth = True
        Me.TreeListColumn78.OptionsColumn.ReadOnly = True
        Me.TreeListColumn78.Visible = True
        Me.TreeListColumn78.VisibleIndex = 2
        Me.TreeListColumn78.Width = 50
        Me.TreeListColumn79.OptionsColumn.AllowEdit = False
        Me.TreeListColumn79.OptionsColumn.AllowMove = False
        Me.TreeListColumn79.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn79.OptionsColumn.AllowSort = False
        Me.TreeListColumn79.OptionsColumn.FixedWidth = True
        Me.TreeListColumn79.OptionsColumn.ReadOnly = True
        Me.TreeListColumn79.Visible = True
        Me.TreeListColumn79.VisibleIndex = 3
        Me.TreeListColumn79.Width = 100
        Me.TreeListColumn80.OptionsColumn.AllowEdit = False
        Me.TreeListColumn80.OptionsColumn.AllowMove = False
        Me.TreeListColumn80.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn80.OptionsColumn.AllowSort = False
        Me.TreeListColumn80.OptionsColumn.ReadOnly = True
        Me.TreeListColumn80.Visible = True
        Me.TreeListColumn80.VisibleIndex = 4
        Me.TreeListColumn80.Width = 270
        Me.TreeListColumn81.Width = 269
        Me.TreeListColumn82.Width = 269
        Me.FbQdDe.Controls.Add(Me.ssFbfxqdde)
        Me.FbQdDe.Controls.Add(Me.TreeFbDeFormual)
        Me.FbQdDe.Location = New System.Drawing.Point(4, 22)
        Me.FbQdDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FbQdDe.Size = New System.Drawing.Size(1238, 520)
        Me.FbQdDe.TabIndex = 1
        Me.FbQdDe.UseVisualStyleBackColor = True
        Me.ssFbfxqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxqdde})
        Me.ssFbfxqdde.Location = New System.Drawing.Point(3, 495)
        Me.ssFbfxqdde.Size = New System.Drawing.Size(1232, 22)
        Me.ssFbfxqdde.TabIndex = 7
        Me.tlStatusFbfxqdde.Size = New System.Drawing.Size(0, 17)
        Me.TreeFbDeFormual.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn83, Me.TreeListColumn84, Me.TreeListColumn85, Me.TreeListColumn86, Me.TreeListColumn87, Me.TreeListColumn88, Me.TreeListColumn89})
        Me.TreeFbDeFormual.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeFbDeFormual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFbDeFormual.Location = New System.Drawing.Point(3, 3)
        Me.TreeFbDeFormual.Size = New System.Drawing.Size(1232, 514)
        Me.TreeFbDeFormual.TabIndex = 4
        Me.TreeListColumn83.OptionsColumn.AllowEdit = False
        Me.TreeListColumn83.OptionsColumn.AllowSort = False
        Me.TreeListColumn83.OptionsColumn.FixedWidth = True
        Me.TreeListColumn83.OptionsColumn.ReadOnly = True
        Me.TreeListColumn83.Visible = True
        Me.TreeListColumn83.VisibleIndex = 0
        Me.TreeListColumn83.Width = 60
        Me.TreeListColumn84.OptionsColumn.AllowEdit = False
        Me.TreeListColumn84.OptionsColumn.AllowSort = False
        Me.TreeListColumn84.OptionsColumn.FixedWidth = True
        Me.TreeListColumn84.OptionsColumn.ReadOnly = True
        Me.TreeListColumn84.Visible = True
        Me.TreeListColumn84.VisibleIndex = 1
        Me.TreeListColumn84.Width = 200
        Me.TreeListColumn85.OptionsColumn.AllowEdit = False
        Me.TreeListColumn85.OptionsColumn.AllowSort = False
        Me.TreeListColumn85.OptionsColumn.FixedWidth = True
        Me.TreeListColumn85.OptionsColumn.ReadOnly = True
        Me.TreeListColumn85.Visible = True
        Me.TreeListColumn85.VisibleIndex = 2
        Me.TreeListColumn85.Width = 50
        Me.TreeListColumn86.OptionsColumn.AllowEdit = False
        Me.TreeListColumn86.OptionsColumn.AllowSort = False
        Me.TreeListColumn86.OptionsColumn.FixedWidth = True
        Me.TreeListColumn86.OptionsColumn.ReadOnly = True
        Me.TreeListColumn86.Visible = True
        Me.TreeListColumn86.VisibleIndex = 3
        Me.TreeListColumn86.Width = 100
        Me.TreeListColumn87.OptionsColumn.AllowEdit = False
        Me.TreeListColumn87.OptionsColumn.AllowSort = False
        Me.TreeListColumn87.OptionsColumn.ReadOnly = True
        Me.TreeListColumn87.Visible = True
        Me.TreeListColumn87.VisibleIndex = 4
        Me.FBdejj.Controls.Add(Me.ssFbfxdejj)
        Me.FBdejj.Controls.Add(Me.TreeDEJJ)
        Me.FBdejj.Location = New System.Drawing.Point(4, 22)
        Me.FBdejj.Size = New System.Drawing.Size(1238, 520)
        Me.FBdejj.TabIndex = 2
        Me.FBdejj.UseVisualStyleBackColor = True
        Me.ssFbfxdejj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxdejj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxdejj})
        Me.ssFbfxdejj.Location = New System.Drawing.Point(0, 498)
        Me.ssFbfxdejj.Size = New System.Drawing.Size(1238, 22)
        Me.ssFbfxdejj.TabIndex = 8
        Me.tlStatusFbfxdejj.Size = New System.Drawing.Size(0, 17)
        Me.TreeDEJJ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn90, Me.TreeListColumn91, Me.TreeListColumn92, Me.TreeListColumn93, Me.TreeListColumn94, Me.TreeListColumn95, Me.TreeListColumn96})
        Me.TreeDEJJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeDEJJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeDEJJ.Location = New System.Drawing.Point(0, 0)
        Me.TreeDEJJ.Size = New System.Drawing.Size(1238, 520)
        Me.TreeDEJJ.TabIndex = 4
        Me.TreeListColumn90.OptionsColumn.AllowEdit = False
        Me.TreeListColumn90.OptionsColumn.AllowSort = False
        Me.TreeListColumn90.OptionsColumn.FixedWidth = True
        Me.TreeListColumn90.OptionsColumn.ReadOnly = True
        Me.TreeListColumn90.Visible = True
        Me.TreeListColumn90.VisibleIndex = 0
        Me.TreeListColumn90.Width = 60
        Me.TreeListColumn91.OptionsColumn.AllowEdit = False
        Me.TreeListColumn91.OptionsColumn.AllowSort = False
        Me.TreeListColumn91.OptionsColumn.FixedWidth = True
        Me.TreeListColumn91.OptionsColumn.ReadOnly = True
        Me.TreeListColumn91.Visible = True
        Me.TreeListColumn91.VisibleIndex = 1
        Me.TreeListColumn91.Width = 200
        Me.TreeListColumn92.OptionsColumn.AllowEdit = False
        Me.TreeListColumn92.OptionsColumn.AllowSort = False
        Me.TreeListColumn92.OptionsColumn.FixedWidth = True
        Me.TreeListColumn92.OptionsColumn.ReadOnly = True
        Me.TreeListColumn92.Visible = True
        Me.TreeListColumn92.VisibleIndex = 2
        Me.TreeListColumn92.Width = 50
        Me.TreeListColumn93.OptionsColumn.AllowEdit = False
        Me.TreeListColumn93.OptionsColumn.AllowSort = False
        Me.TreeListColumn93.OptionsColumn.FixedWidth = True
        Me.TreeListColumn93.OptionsColumn.ReadOnly = True
        Me.TreeListColumn93.Visible = True
        Me.TreeListColumn93.VisibleIndex = 3
        Me.TreeListColumn93.Width = 100
        Me.TreeListColumn94.OptionsColumn.AllowEdit = False
        Me.TreeListColumn94.OptionsColumn.AllowSort = False
        Me.TreeListColumn94.OptionsColumn.ReadOnly = True
        Me.TreeListColumn94.Visible = True
        Me.TreeListColumn94.VisibleIndex = 4
        Me.Csqd.Controls.Add(Me.ssCsqd)
        Me.Csqd.Controls.Add(Me.tlCsqd)
        Me.Csqd.Location = New System.Drawing.Point(4, 22)
        Me.Csqd.Size = New System.Drawing.Size(1238, 520)
        Me.Csqd.TabIndex = 3
        Me.Csqd.UseVisualStyleBackColor = True
        Me.ssCsqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqd})
        Me.ssCsqd.Location = New System.Drawing.Point(0, 498)
        Me.ssCsqd.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsqd.TabIndex = 8
        Me.tlStatusCsqd.Size = New System.Drawing.Size(0, 17)
        Me.tlCsqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlCsqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn136, Me.TreeListColumn137, Me.TreeListColumn138, Me.TreeListColumn139, Me.TreeListColumn140, Me.TreeListColumn141, Me.TreeListColumn142})
        Me.tlCsqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCsqd.Location = New System.Drawing.Point(3, 4)
        Me.tlCsqd.Size = New System.Drawing.Size(1232, 516)
        Me.tlCsqd.TabIndex = 4
        Me.TreeListColumn136.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn136.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn136.MinWidth = 16
        Me.TreeListColumn136.OptionsColumn.AllowEdit = False
        Me.TreeListColumn136.OptionsColumn.AllowMove = False
        Me.TreeListColumn136.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn136.OptionsColumn.AllowSort = False
        Me.TreeListColumn136.OptionsColumn.FixedWidth = True
        Me.TreeListColumn136.OptionsColumn.ReadOnly = True
        Me.TreeListColumn136.Visible = True
        Me.TreeListColumn136.VisibleIndex = 0
        Me.TreeListColumn136.Width = 60
        Me.TreeListColumn137.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn137.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn137.OptionsColumn.AllowEdit = False
        Me.TreeListColumn137.OptionsColumn.AllowMove = False
        Me.TreeListColumn137.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn137.OptionsColumn.AllowSort = False
        Me.TreeListColumn137.OptionsColumn.FixedWidth = True
        Me.TreeListColumn137.OptionsColumn.ReadOnly = True
        Me.TreeListColumn137.Visible = True
        Me.TreeListColumn137.VisibleIndex = 1
        Me.TreeListColumn137.Width = 200
        Me.TreeListColumn138.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn138.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn138.OptionsColumn.AllowEdit = False
        Me.TreeListColumn138.OptionsColumn.AllowMove = False
        Me.TreeListColumn138.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn138.OptionsColumn.AllowSort = False
        Me.TreeListColumn138.OptionsColumn.FixedWidth = True
        Me.TreeListColumn138.OptionsColumn.ReadOnly = True
        Me.TreeListColumn138.Visible = True
        Me.TreeListColumn138.VisibleIndex = 2
        Me.TreeListColumn138.Width = 50
        Me.TreeListColumn139.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn139.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn139.OptionsColumn.AllowEdit = False
        Me.TreeListColumn139.OptionsColumn.AllowMove = False
        Me.TreeListColumn139.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn139.OptionsColumn.AllowSort = False
        Me.TreeListColumn139.OptionsColumn.FixedWidth = True
        Me.TreeListColumn139.OptionsColumn.ReadOnly = True
        Me.TreeListColumn139.Visible = True
        Me.TreeListColumn139.VisibleIndex = 3
        Me.TreeListColumn139.Width = 100
        Me.TreeListColumn140.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn140.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn140.OptionsColumn.AllowEdit = False
        Me.TreeListColumn140.OptionsColumn.AllowMove = False
        Me.TreeListColumn140.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn140.OptionsColumn.AllowSort = False
        Me.TreeListColumn140.OptionsColumn.ReadOnly = True
        Me.TreeListColumn140.Visible = True
        Me.TreeListColumn140.VisibleIndex = 4
        Me.TreeListColumn141.OptionsColumn.AllowMove = False
        Me.TreeListColumn141.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn142.OptionsColumn.AllowMove = False
        Me.TreeListColumn142.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.Csqdde.Controls.Add(Me.ssCsqdde)
        Me.Csqdde.Controls.Add(Me.TreeCSqdde)
        Me.Csqdde.Location = New System.Drawing.Point(4, 22)
        Me.Csqdde.Size = New System.Drawing.Size(1238, 520)
        Me.Csqdde.TabIndex = 4
        Me.Csqdde.UseVisualStyleBackColor = True
        Me.ssCsqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqdde})
        Me.ssCsqdde.Location = New System.Drawing.Point(0, 498)
        Me.ssCsqdde.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsqdde.TabIndex = 8
        Me.tlStatusCsqdde.Size = New System.Drawing.Size(0, 17)
        Me.TreeCSqdde.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn143, Me.TreeListColumn144, Me.TreeListColumn145, Me.TreeListColumn146, Me.TreeListColumn147, Me.TreeListColumn148, Me.TreeListColumn149})
        Me.TreeCSqdde.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSqdde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSqdde.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSqdde.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSqdde.TabIndex = 5
        Me.TreeListColumn143.MinWidth = 16
        Me.TreeListColumn143.OptionsColumn.AllowEdit = False
        Me.TreeListColumn143.OptionsColumn.AllowSort = False
        Me.TreeListColumn143.OptionsColumn.FixedWidth = True
        Me.TreeListColumn143.OptionsColumn.ReadOnly = True
        Me.TreeListColumn143.Visible = True
        Me.TreeListColumn143.VisibleIndex = 0
        Me.TreeListColumn143.Width = 50
        Me.TreeListColumn144.OptionsColumn.AllowEdit = False
        Me.TreeListColumn144.OptionsColumn.AllowSort = False
        Me.TreeListColumn144.OptionsColumn.FixedWidth = True
        Me.TreeListColumn144.OptionsColumn.ReadOnly = True
        Me.TreeListColumn144.Visible = True
        Me.TreeListColumn144.VisibleIndex = 1
        Me.TreeListColumn144.Width = 200
        Me.TreeListColumn145.OptionsColumn.AllowEdit = False
        Me.TreeListColumn145.OptionsColumn.AllowSort = False
        Me.TreeListColumn145.OptionsColumn.FixedWidth = True
        Me.TreeListColumn145.OptionsColumn.ReadOnly = True
        Me.TreeListColumn145.Visible = True
        Me.TreeListColumn145.VisibleIndex = 2
        Me.TreeListColumn145.Width = 50
        Me.TreeListColumn146.OptionsColumn.AllowEdit = False
        Me.TreeListColumn146.OptionsColumn.AllowSort = False
        Me.TreeListColumn146.OptionsColumn.FixedWidth = True
        Me.TreeListColumn146.OptionsColumn.ReadOnly = True
        Me.TreeListColumn146.Visible = True
        Me.TreeListColumn146.VisibleIndex = 3
        Me.TreeListColumn146.Width = 100
        Me.TreeListColumn147.OptionsColumn.AllowEdit = False
        Me.TreeListColumn147.OptionsColumn.AllowSort = False
        Me.TreeListColumn147.OptionsColumn.ReadOnly = True
        Me.TreeListColumn147.Visible = True
        Me.TreeListColumn147.VisibleIndex = 4
        Me.Csdejj.Controls.Add(Me.ssCsdejj)
        Me.Csdejj.Controls.Add(Me.TreeCSJJ)
        Me.Csdejj.Location = New System.Drawing.Point(4, 22)
        Me.Csdejj.Size = New System.Drawing.Size(1238, 520)
        Me.Csdejj.TabIndex = 5
        Me.Csdejj.UseVisualStyleBackColor = True
        Me.ssCsdejj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsdejj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsdejj})
        Me.ssCsdejj.Location = New System.Drawing.Point(0, 498)
        Me.ssCsdejj.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsdejj.TabIndex = 8
        Me.tlStatusCsdejj.Size = New System.Drawing.Size(0, 17)
        Me.TreeCSJJ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn150, Me.TreeListColumn151, Me.TreeListColumn152, Me.TreeListColumn153, Me.TreeListColumn154, Me.TreeListColumn155, Me.TreeListColumn156})
        Me.TreeCSJJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSJJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSJJ.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSJJ.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSJJ.TabIndex = 5
        Me.TreeListColumn150.MinWidth = 16
        Me.TreeListColumn150.OptionsColumn.AllowEdit = False
        Me.TreeListColumn150.OptionsColumn.AllowSort = False
        Me.TreeListColumn150.OptionsColumn.FixedWidth = True
        Me.TreeListColumn150.OptionsColumn.ReadOnly = True
        Me.TreeListColumn150.Visible = True
        Me.TreeListColumn150.VisibleIndex = 0
        Me.TreeListColumn150.Width = 60
        Me.TreeListColumn151.OptionsColumn.AllowEdit = False
        Me.TreeListColumn151.OptionsColumn.AllowSort = False
        Me.TreeListColumn151.OptionsColumn.FixedWidth = True
        Me.TreeListColumn151.OptionsColumn.ReadOnly = True
        Me.TreeListColumn151.Visible = True
        Me.TreeListColumn151.VisibleIndex = 1
        Me.TreeListColumn151.Width = 200
        Me.TreeListColumn152.OptionsColumn.AllowEdit = False
        Me.TreeListColumn152.OptionsColumn.AllowSort = False
        Me.TreeListColumn152.OptionsColumn.FixedWidth = True
        Me.TreeListColumn152.OptionsColumn.ReadOnly = True
        Me.TreeListColumn152.Visible = True
        Me.TreeListColumn152.VisibleIndex = 2
        Me.TreeListColumn152.Width = 50
        Me.TreeListColumn153.OptionsColumn.AllowEdit = False
        Me.TreeListColumn153.OptionsColumn.AllowSort = False
        Me.TreeListColumn153.OptionsColumn.FixedWidth = True
        Me.TreeListColumn153.OptionsColumn.ReadOnly = True
        Me.TreeListColumn153.Visible = True
        Me.TreeListColumn153.VisibleIndex = 3
        Me.TreeListColumn154.OptionsColumn.AllowEdit = False
        Me.TreeListColumn154.OptionsColumn.AllowSort = False
        Me.TreeListColumn154.OptionsColumn.ReadOnly = True
        Me.TreeListColumn154.Visible = True
        Me.TreeListColumn154.VisibleIndex = 4
        Me.TreeListColumn154.Width = 100
        Me.qddegj.Controls.Add(Me.ssQddemx)
        Me.qddegj.Controls.Add(Me.Panel1)
        Me.qddegj.Controls.Add(Me.tvQddemx)
        Me.qddegj.Location = New System.Drawing.Point(4, 184)
        Me.qddegj.Padding = New System.Windows.Forms.Padding(3)
        Me.qddegj.Size = New System.Drawing.Size(110, 0)
        Me.qddegj.TabIndex = 0
        Me.qddegj.UseVisualStyleBackColor = True
        Me.ssQddemx.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssQddemx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusQddemx})
        Me.ssQddemx.Location = New System.Drawing.Point(3, -25)
        Me.ssQddemx.Size = New System.Drawing.Size(104, 22)
        Me.ssQddemx.TabIndex = 6
        Me.tlStatusQddemx.Size = New System.Drawing.Size(0, 17)
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.tlQddemx)
        Me.Panel1.Location = New System.Drawing.Point(199, 0)
        Me.Panel1.Size = New System.Drawing.Size(1181, 549)
        Me.Panel1.TabIndex = 1
        Me.tlQddemx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlQddemx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlQddemx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3, Me.TreeListColumn4, Me.TreeListColumn5, Me.TreeListColumn6, Me.TreeListColumn7})
        Me.tlQddemx.ContextMenuStrip = Me.cmUnion
        Me.tlQddemx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlQddemx.Location = New System.Drawing.Point(0, 0)
        Me.tlQddemx.OptionsSelection.MultiSelect = True
        Me.tlQddemx.Size = New System.Drawing.Size(1181, 521)
        Me.tlQddemx.TabIndex = 2
        Me.tlQddemx.TreeLevelWidth = 12
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.MinWidth = 16
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.FixedWidth = True
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 60
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.FixedWidth = True
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 200
        Me.TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.MinWidth = 16
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowMove = False
        Me.TreeListColumn3.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.FixedWidth = True
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 2
        Me.TreeListColumn3.Width = 50
        Me.TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.MinWidth = 16
        Me.TreeListColumn4.OptionsColumn.AllowEdit = False
        Me.TreeListColumn4.OptionsColumn.AllowMove = False
        Me.TreeListColumn4.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.FixedWidth = True
        Me.TreeListColumn4.OptionsColumn.ReadOnly = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 3
        Me.TreeListColumn4.Width = 100
        Me.TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.OptionsColumn.AllowEdit = False
        Me.TreeListColumn5.OptionsColumn.AllowMove = False
        Me.TreeListColumn5.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn5.OptionsColumn.AllowSort = False
        Me.TreeListColumn5.OptionsColumn.ReadOnly = True
        Me.TreeListColumn5.Visible = True
        Me.TreeListColumn5.VisibleIndex = 4
        Me.TreeListColumn6.OptionsColumn.AllowMove = False
        Me.TreeListColumn6.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn7.OptionsColumn.AllowMove = False
        Me.TreeListColumn7.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.tvQddemx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvQddemx.Location = New System.Drawing.Point(0, 0)
        Me.tvQddemx.Size = New System.Drawing.Size(193, 521)
        Me.tvQddemx.TabIndex = 0
        Me.swlgcl.Controls.Add(Me.Panel12)
        Me.swlgcl.Controls.Add(Me.ssSwlhz)
        Me.swlgcl.Controls.Add(Me.tlSwlhz)
        Me.swlgcl.Location = New System.Drawing.Point(4, 184)
        Me.swlgcl.Size = New System.Drawing.Size(110, 0)
        Me.swlgcl.TabIndex = 7
        Me.swlgcl.UseVisualStyleBackColor = True
        Me.Panel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel12.BackColor = System.Drawing.Color.Transparent
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.rbtnDEHz)
        Me.Panel12.Controls.Add(Me.rbtnQDHz)
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Size = New System.Drawing.Size(1379, 29)
        Me.Panel12.TabIndex = 9
        Me.rbtnDEHz.AutoSize = True
        Me.rbtnDEHz.Location = New System.Drawing.Point(85, 5)
        Me.rbtnDEHz.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDEHz.TabIndex = 33
        Me.rbtnDEHz.UseVisualStyleBackColor = True
        Me.rbtnQDHz.AutoSize = True
        Me.rbtnQDHz.Checked = True
        Me.rbtnQDHz.Location = New System.Drawing.Point(8, 5)
        Me.rbtnQDHz.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDHz.TabIndex = 32
        Me.rbtnQDHz.TabStop = True
        Me.rbtnQDHz.UseVisualStyleBackColor = True
        Me.ssSwlhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssSwlhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusSwlhz})
        Me.ssSwlhz.Location = New System.Drawing.Point(0, -22)
        Me.ssSwlhz.Size = New System.Drawing.Size(110, 22)
        Me.ssSwlhz.TabIndex = 8
        Me.tlStatusSwlhz.Size = New System.Drawing.Size(0, 17)
        Me.tlSwlhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlSwlhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn118, Me.TreeListColumn119, Me.TreeListColumn120, Me.TreeListColumn121, Me.TreeListColumn122, Me.TreeListColumn123, Me.TreeListColumn124, Me.TreeListColumn125})
        Me.tlSwlhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlhz.Location = New System.Drawing.Point(0, 28)
        Me.tlSwlhz.Size = New System.Drawing.Size(1379, 496)
        Me.tlSwlhz.TabIndex = 7
        Me.TreeListColumn118.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn118.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn118.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn118.OptionsColumn.AllowEdit = False
        Me.TreeListColumn118.OptionsColumn.AllowMove = False
        Me.TreeListColumn118.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn118.OptionsColumn.AllowSort = False
        Me.TreeListColumn118.OptionsColumn.FixedWidth = True
        Me.TreeListColumn118.OptionsColumn.ReadOnly = True
        Me.TreeListColumn118.Visible = True
        Me.TreeListColumn118.VisibleIndex = 0
        Me.TreeListColumn118.Width = 60
        Me.TreeListColumn119.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn119.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn119.OptionsColumn.AllowEdit = False
        Me.TreeListColumn119.OptionsColumn.AllowMove = False
        Me.TreeListColumn119.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn119.OptionsColumn.AllowSort = False
        Me.TreeListColumn119.OptionsColumn.FixedWidth = True
        Me.TreeListColumn119.OptionsColumn.ReadOnly = True
        Me.TreeListColumn119.Visible = True
        Me.TreeListColumn119.VisibleIndex = 1
        Me.TreeListColumn119.Width = 150
        Me.TreeListColumn120.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn120.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn120.OptionsColumn.AllowEdit = False
        Me.TreeListColumn120.OptionsColumn.AllowMove = False
        Me.TreeListColumn120.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn120.OptionsColumn.AllowSort = False
        Me.TreeListColumn120.OptionsColumn.FixedWidth = True
        Me.TreeListColumn120.OptionsColumn.ReadOnly = True
        Me.TreeListColumn120.Visible = True
        Me.TreeListColumn120.VisibleIndex = 2
        Me.TreeListColumn120.Width = 150
        Me.TreeListColumn121.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn121.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn121.OptionsColumn.AllowEdit = False
        Me.TreeListColumn121.OptionsColumn.AllowMove = False
        Me.TreeListColumn121.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn121.OptionsColumn.AllowSort = False
        Me.TreeListColumn121.OptionsColumn.FixedWidth = True
        Me.TreeListColumn121.OptionsColumn.ReadOnly = True
        Me.TreeListColumn121.Visible = True
        Me.TreeListColumn121.VisibleIndex = 3
        Me.TreeListColumn121.Width = 150
        Me.TreeListColumn122.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn122.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn122.OptionsColumn.AllowEdit = False
        Me.TreeListColumn122.OptionsColumn.AllowMove = False
        Me.TreeListColumn122.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn122.OptionsColumn.AllowSort = False
        Me.TreeListColumn122.OptionsColumn.FixedWidth = True
        Me.TreeListColumn122.OptionsColumn.ReadOnly = True
        Me.TreeListColumn122.Visible = True
        Me.TreeListColumn122.VisibleIndex = 4
        Me.TreeListColumn122.Width = 50
        Me.TreeListColumn123.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn123.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn123.OptionsColumn.AllowEdit = False
        Me.TreeListColumn123.OptionsColumn.AllowMove = False
        Me.TreeListColumn123.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn123.OptionsColumn.AllowSort = False
        Me.TreeListColumn123.OptionsColumn.ReadOnly = True
        Me.TreeListColumn123.Visible = True
        Me.TreeListColumn123.VisibleIndex = 5
        Me.TreeListColumn123.Width = 527
        Me.TreeListColumn124.OptionsColumn.AllowMove = False
        Me.TreeListColumn124.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn125.OptionsColumn.AllowMove = False
        Me.TreeListColumn125.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.swlgj.Controls.Add(Me.tlSwlmx)
        Me.swlgj.Controls.Add(Me.Panel11)
        Me.swlgj.Controls.Add(Me.ssSwlmx)
        Me.swlgj.Controls.Add(Me.tvSwlmx)
        Me.swlgj.Location = New System.Drawing.Point(4, 184)
        Me.swlgj.Size = New System.Drawing.Size(110, 0)
        Me.swlgj.TabIndex = 6
        Me.swlgj.UseVisualStyleBackColor = True
        Me.tlSwlmx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlSwlmx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlSwlmx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn69, Me.TreeListColumn70, Me.TreeListColumn71, Me.TreeListColumn72, Me.TreeListColumn73, Me.TreeListColumn74, Me.TreeListColumn75})
        Me.tlSwlmx.ContextMenuStrip = Me.cmUnion
        Me.tlSwlmx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlmx.Location = New System.Drawing.Point(199, 31)
        Me.tlSwlmx.OptionsSelection.MultiSelect = True
        Me.tlSwlmx.OptionsView.ShowIndicator = False
        Me.tlSwlmx.Size = New System.Drawing.Size(0, 0)
        Me.tlSwlmx.TabIndex = 4
        Me.tlSwlmx.TreeLevelWidth = 12
        Me.TreeListColumn69.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn69.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn69.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn69.MinWidth = 16
        Me.TreeListColumn69.OptionsColumn.AllowEdit = False
        Me.TreeListColumn69.OptionsColumn.AllowMove = False
        Me.TreeListColumn69.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn69.OptionsColumn.AllowSort = False
        Me.TreeListColumn69.OptionsColumn.FixedWidth = True
        Me.TreeListColumn69.OptionsColumn.ReadOnly = True
        Me.TreeListColumn69.Visible = True
        Me.TreeListColumn69.VisibleIndex = 0
        Me.TreeListColumn69.Width = 60
        Me.TreeListColumn70.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn70.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn70.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn70.OptionsColumn.AllowEdit = False
        Me.TreeListColumn70.OptionsColumn.AllowMove = False
        Me.TreeListColumn70.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn70.OptionsColumn.AllowSort = False
        Me.TreeListColumn70.OptionsColumn.FixedWidth = True
        Me.TreeListColumn70.OptionsColumn.ReadOnly = True
        Me.TreeListColumn70.Visible = True
        Me.TreeListColumn70.VisibleIndex = 1
        Me.TreeListColumn70.Width = 200
        Me.TreeListColumn71.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn71.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn71.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn71.MinWidth = 16
        Me.TreeListColumn71.OptionsColumn.AllowEdit = False
        Me.TreeListColumn71.OptionsColumn.AllowMove = False
        Me.TreeListColumn71.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn71.OptionsColumn.AllowSort = False
        Me.TreeListColumn71.OptionsColumn.FixedWidth = True
        Me.TreeListColumn71.OptionsColumn.ReadOnly = True
        Me.TreeListColumn71.Visible = True
        Me.TreeListColumn71.VisibleIndex = 2
        Me.TreeListColumn71.Width = 50
        Me.TreeListColumn72.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn72.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn72.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn72.MinWidth = 16
        Me.TreeListColumn72.OptionsColumn.AllowEdit = False
        Me.TreeListColumn72.OptionsColumn.AllowMove = False
        Me.TreeListColumn72.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn72.OptionsColumn.AllowSort = False
        Me.TreeListColumn72.OptionsColumn.FixedWidth = True
        Me.TreeListColumn72.OptionsColumn.ReadOnly = True
        Me.TreeListColumn72.Visible = True
        Me.TreeListColumn72.VisibleIndex = 3
        Me.TreeListColumn72.Width = 100
        Me.TreeListColumn73.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn73.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn73.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn73.OptionsColumn.AllowEdit = False
        Me.TreeListColumn73.OptionsColumn.AllowMove = False
        Me.TreeListColumn73.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn73.OptionsColumn.AllowSort = False
        Me.TreeListColumn73.OptionsColumn.ReadOnly = True
        Me.TreeListColumn73.Visible = True
        Me.TreeListColumn73.VisibleIndex = 4
        Me.TreeListColumn74.OptionsColumn.AllowMove = False
        Me.TreeListColumn74.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn75.OptionsColumn.AllowMove = False
        Me.TreeListColumn75.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.BackColor = System.Drawing.Color.Transparent
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.rbtnDERule)
        Me.Panel11.Controls.Add(Me.rbtnQDRule)
        Me.Panel11.Location = New System.Drawing.Point(199, 3)
        Me.Panel11.Size = New System.Drawing.Size(0, 29)
        Me.Panel11.TabIndex = 8
        Me.rbtnDERule.AutoSize = True
        Me.rbtnDERule.Location = New System.Drawing.Point(85, 5)
        Me.rbtnDERule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDERule.TabIndex = 33
        Me.rbtnDERule.UseVisualStyleBackColor = True
        Me.rbtnQDRule.AutoSize = True
        Me.rbtnQDRule.Checked = True
        Me.rbtnQDRule.Location = New System.Drawing.Point(8, 5)
        Me.rbtnQDRule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDRule.TabIndex = 32
        Me.rbtnQDRule.TabStop = True
        Me.rbtnQDRule.UseVisualStyleBackColor = True
        Me.ssSwlmx.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssSwlmx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusSwlmx})
        Me.ssSwlmx.Location = New System.Drawing.Point(0, -22)
        Me.ssSwlmx.Size = New System.Drawing.Size(110, 22)
        Me.ssSwlmx.TabIndex = 5
        Me.tlStatusSwlmx.Size = New System.Drawing.Size(0, 17)
        Me.tvSwlmx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvSwlmx.Location = New System.Drawing.Point(0, 0)
        Me.tvSwlmx.Size = New System.Drawing.Size(193, 0)
        Me.tvSwlmx.TabIndex = 3
        Me.TabZong.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  Or System.Windows.Forms.AnchorStyles.Left)  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabZong.Controls.Add(Me.swlgj)
        Me.TabZong.Controls.Add(Me.swlgcl)
        Me.TabZong.Controls.Add(Me.qddegj)
        Me.TabZong.Controls.Add(Me.qddefbfx)
        Me.TabZong.Controls.Add(Me.qddecsqd)
        Me.TabZong.Controls.Add(Me.zdyhzb)
        Me.TabZong.Controls.Add(Me.qddegcl)
        Me.TabZong.Controls.Add(Me.qddezshz)
        Me.TabZong.Controls.Add(Me.qddemcdhz)
        Me.TabZong.Controls.Add(Me.zbhz)
        Me.TabZong.Location = New System.Drawing.Point(0, 32)
        Me.TabZong.Multiline = True
        Me.TabZong.SelectedIndex = 0
        Me.TabZong.Size = New System.Drawing.Size(1388, 575)
        Me.TabZong.TabIndex = 4
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TabZong)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.cmUnion.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.zbhz.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ssZbhz.ResumeLayout(False)
        Me.ssZbhz.PerformLayout()
        CType(Me.tlZbhz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qddemcdhz.ResumeLayout(False)
        Me.qddemcdhz.PerformLayout()
        Me.ssMcdhz.ResumeLayout(False)
        Me.ssMcdhz.PerformLayout()
        CType(Me.tlMcdhz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.qddezshz.ResumeLayout(False)
        Me.qddezshz.PerformLayout()
        Me.ssZshz.ResumeLayout(False)
        Me.ssZshz.PerformLayout()
        CType(Me.tlZshz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qddegcl.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.TabDORLETOR.ResumeLayout(False)
        Me.FBQdResult.ResumeLayout(False)
        Me.FBQdResult.PerformLayout()
        Me.ssGclqd.ResumeLayout(False)
        Me.ssGclqd.PerformLayout()
        CType(Me.tlGclqd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FBNoDe.ResumeLayout(False)
        Me.FBNoDe.PerformLayout()
        Me.ssGclqdde.ResumeLayout(False)
        Me.ssGclqdde.PerformLayout()
        CType(Me.TreeQdDeResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CSNoDe.ResumeLayout(False)
        Me.CSNoDe.PerformLayout()
        Me.ssGclcsqd.ResumeLayout(False)
        Me.ssGclcsqd.PerformLayout()
        CType(Me.TreeCSQdResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CSHaveDe.ResumeLayout(False)
        Me.CSHaveDe.PerformLayout()
        Me.ssGclcsqdde.ResumeLayout(False)
        Me.ssGclcsqdde.PerformLayout()
        CType(Me.TreeCSQdDeResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DEResult.ResumeLayout(False)
        Me.DEResult.PerformLayout()
        Me.ssGclfbde.ResumeLayout(False)
        Me.ssGclfbde.PerformLayout()
        CType(Me.TreeFBde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CSDeResult.ResumeLayout(False)
        Me.CSDeResult.PerformLayout()
        Me.ssGclcsde.ResumeLayout(False)
        Me.ssGclcsde.PerformLayout()
        CType(Me.TreeCSDe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.zdyhzb.ResumeLayout(False)
        Me.zdyhzb.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.ssZdyhz.ResumeLayout(False)
        Me.ssZdyhz.PerformLayout()
        CType(Me.tlZdyhzb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qddecsqd.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TabControCuos.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.ssCsqd1.ResumeLayout(False)
        Me.ssCsqd1.PerformLayout()
        CType(Me.tlCsqd1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        CType(Me.TreeCSqdde1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage10.ResumeLayout(False)
        CType(Me.TreeCSJJ1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qddefbfx.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelFb.ResumeLayout(False)
        Me.TabFbFormula.ResumeLayout(False)
        Me.FBqd.ResumeLayout(False)
        Me.FBqd.PerformLayout()
        Me.ssFbfxqd.ResumeLayout(False)
        Me.ssFbfxqd.PerformLayout()
        CType(Me.tlFbfxqd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FbQdDe.ResumeLayout(False)
        Me.FbQdDe.PerformLayout()
        Me.ssFbfxqdde.ResumeLayout(False)
        Me.ssFbfxqdde.PerformLayout()
        CType(Me.TreeFbDeFormual, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FBdejj.ResumeLayout(False)
        Me.FBdejj.PerformLayout()
        Me.ssFbfxdejj.ResumeLayout(False)
        Me.ssFbfxdejj.PerformLayout()
        CType(Me.TreeDEJJ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Csqd.ResumeLayout(False)
        Me.Csqd.PerformLayout()
        Me.ssCsqd.ResumeLayout(False)
        Me.ssCsqd.PerformLayout()
        CType(Me.tlCsqd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Csqdde.ResumeLayout(False)
        Me.Csqdde.PerformLayout()
        Me.ssCsqdde.ResumeLayout(False)
        Me.ssCsqdde.PerformLayout()
        CType(Me.TreeCSqdde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Csdejj.ResumeLayout(False)
        Me.Csdejj.PerformLayout()
        Me.ssCsdejj.ResumeLayout(False)
        Me.ssCsdejj.PerformLayout()
        CType(Me.TreeCSJJ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qddegj.ResumeLayout(False)
        Me.qddegj.PerformLayout()
        Me.ssQddemx.ResumeLayout(False)
        Me.ssQddemx.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.tlQddemx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.swlgcl.ResumeLayout(False)
        Me.swlgcl.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.ssSwlhz.ResumeLayout(False)
        Me.ssSwlhz.PerformLayout()
        CType(Me.tlSwlhz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.swlgj.ResumeLayout(False)
        Me.swlgj.PerformLayout()
        CType(Me.tlSwlmx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.ssSwlmx.ResumeLayout(False)
        Me.ssSwlmx.PerformLayout()
        Me.TabZong.ResumeLayout(False)
        Me.btnReportExamine.Size = New System.Drawing.Size(75, 23)
        Me.btnReportExamine.Location = New System.Drawing.Point(1230, 3)
        Me.btnExportExcel.Size = New System.Drawing.Size(75, 23)
        Me.btnExportExcel.Location = New System.Drawing.Point(1309, 3)
        Me.Panel2.Controls.Add(Me.btnReportExamine)
        Me.Panel2.Controls.Add(Me.btnExportExcel)
        Me.Name = "ChaKanForm"
        Me.ResumeLayout(False)
    End Sub

End Class
