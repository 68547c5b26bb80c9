Partial Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.btnRecover = New System.Windows.Forms.Button()
        Me.btnCheckRule = New System.Windows.Forms.Button()
        Me.btnImportExcel = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.gcRule = New DevExpress.XtraGrid.GridControl()
        Me.gvRule = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ribeRule = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tvwComponentList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.PopMenuDel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopMenuItemDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnXMTMoveDown = New System.Windows.Forms.Button()
        Me.btnXMTMoveUp = New System.Windows.Forms.Button()
        Me.btnTZSort = New System.Windows.Forms.Button()
        Me.btnMatcTZ = New System.Windows.Forms.Button()
        Me.btnCalcDescription = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.gcXmtz = New DevExpress.XtraGrid.GridControl()
        Me.gvXmtz = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzOrderId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzFxno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzNr = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.gcCalcDescription = New DevExpress.XtraGrid.GridControl()
        Me.gvCalcDescription = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnDeletQD_XMTZ = New System.Windows.Forms.Button()
        Me.btnAddQD_XMTZ = New System.Windows.Forms.Button()
        Me.ContextMenuXMTZ = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.proInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.proDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.proUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.proDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextFBFX = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BtnFBFXAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXfbExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXCSExecl = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出excelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入样板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripqd = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.移动到分部分项ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移动到措施项目ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripde = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.deInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.deDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.deOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.deup = New System.Windows.Forms.ToolStripMenuItem()
        Me.deDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnDeleteQd = New System.Windows.Forms.Button()
        Me.btnAddQd = New System.Windows.Forms.Button()
        Me.gcAccount = New DevExpress.XtraGrid.GridControl()
        Me.gvAccount = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gccId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQd_no = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQd_name = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQd_dw = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccCountitem = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxCountItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gccFenBuName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxFenBu = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gccProperty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccAddstr = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccCalcrule = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccExpress = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQingDan = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcXmtzId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupBox8.SuspendLayout()
        CType(Me.gcRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribeRule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.PopMenuDel.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.gcCalcDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCalcDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuXMTZ.SuspendLayout()
        Me.ContextFBFX.SuspendLayout()
        Me.ContextMenuStripqd.SuspendLayout()
        Me.ContextMenuStripde.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.btnRecover)
        Me.GroupBox8.Controls.Add(Me.btnCheckRule)
        Me.GroupBox8.Controls.Add(Me.btnImportExcel)
        Me.GroupBox8.Controls.Add(Me.btnMoveDown)
        Me.GroupBox8.Controls.Add(Me.btnMoveUp)
        Me.GroupBox8.Controls.Add(Me.btnExport)
        Me.GroupBox8.Controls.Add(Me.btnImport)
        Me.GroupBox8.Controls.Add(Me.BtnDel)
        Me.GroupBox8.Controls.Add(Me.gcRule)
        Me.GroupBox8.Controls.Add(Me.BtnCopy)
        Me.GroupBox8.Controls.Add(Me.BtnAdd)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox8.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox8.Name = ""
        Me.GroupBox8.Size = New System.Drawing.Size(850, 235)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = ""
        '
        'btnRecover
        '
        Me.btnRecover.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnRecover.Location = New System.Drawing.Point(560, 201)
        Me.btnRecover.Name = ""
        Me.btnRecover.Size = New System.Drawing.Size(76, 23)
        Me.btnRecover.TabIndex = 12
        Me.btnRecover.Text = ""
        Me.btnRecover.UseVisualStyleBackColor = True
        '
        'btnCheckRule
        '
        Me.btnCheckRule.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCheckRule.Location = New System.Drawing.Point(642, 201)
        Me.btnCheckRule.Name = ""
        Me.btnCheckRule.Size = New System.Drawing.Size(76, 23)
        Me.btnCheckRule.TabIndex = 11
        Me.btnCheckRule.Text = ""
        Me.btnCheckRule.UseVisualStyleBackColor = True
        '
        'btnImportExcel
        '
        Me.btnImportExcel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnImportExcel.Location = New System.Drawing.Point(478, 201)
        Me.btnImportExcel.Name = ""
        Me.btnImportExcel.Size = New System.Drawing.Size(76, 23)
        Me.btnImportExcel.TabIndex = 10
        Me.btnImportExcel.Text = ""
        Me.btnImportExcel.UseVisualStyleBackColor = True
        Me.btnImportExcel.Visible = False
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnMoveDown.Location = New System.Drawing.Point(252, 201)
        Me.btnMoveDown.Name = ""
        Me.btnMoveDown.Size = New System.Drawing.Size(54, 23)
        Me.btnMoveDown.TabIndex = 9
        Me.btnMoveDown.Text = ""
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnMoveUp.Location = New System.Drawing.Point(192, 201)
        Me.btnMoveUp.Name = ""
        Me.btnMoveUp.Size = New System.Drawing.Size(54, 23)
        Me.btnMoveUp.TabIndex = 8
        Me.btnMoveUp.Text = ""
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnExport.Location = New System.Drawing.Point(784, 201)
        Me.btnExport.Name = ""
        Me.btnExport.Size = New System.Drawing.Size(54, 23)
        Me.btnExport.TabIndex = 7
        Me.btnExport.Text = ""
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnImport.Location = New System.Drawing.Point(724, 201)
        Me.btnImport.Name = ""
        Me.btnImport.Size = New System.Drawing.Size(54, 23)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = ""
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnDel.Location = New System.Drawing.Point(132, 201)
        Me.BtnDel.Name = ""
        Me.BtnDel.Size = New System.Drawing.Size(54, 23)
        Me.BtnDel.TabIndex = 5
        Me.BtnDel.Text = ""
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'gcRule
        '
        Me.gcRule.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gcRule.Location = New System.Drawing.Point(3, 17)
        Me.gcRule.MainView = Me.gvRule
        Me.gcRule.Name = ""
        Me.gcRule.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribeRule})
        Me.gcRule.Size = New System.Drawing.Size(841, 172)
        Me.gcRule.TabIndex = 0
        Me.gcRule.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvRule})
        '
        'gvRule
        '
        Me.gvRule.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn5, Me.GridColumn2, Me.GridColumn3, Me.GridColumn10})
        Me.gvRule.GridControl = Me.gcRule
        Me.gvRule.Name = ""
        Me.gvRule.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = ""
        Me.GridColumn1.FieldName = ""
        Me.GridColumn1.Name = ""
        '
        'GridColumn5
        '
        Me.GridColumn5.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.Caption = ""
        Me.GridColumn5.FieldName = ""
        Me.GridColumn5.Name = ""
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 0
        Me.GridColumn5.Width = 76
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = ""
        Me.GridColumn2.FieldName = ""
        Me.GridColumn2.Name = ""
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        Me.GridColumn2.Width = 583
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = ""
        Me.GridColumn3.ColumnEdit = Me.ribeRule
        Me.GridColumn3.FieldName = ""
        Me.GridColumn3.Name = ""
        Me.GridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Width = 511
        '
        'ribeRule
        '
        Me.ribeRule.AutoHeight = False
        Me.ribeRule.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ribeRule.Name = ""
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = ""
        Me.GridColumn10.ColumnEdit = Me.ribeRule
        Me.GridColumn10.FieldName = ""
        Me.GridColumn10.Name = ""
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 2
        Me.GridColumn10.Width = 511
        '
        'BtnCopy
        '
        Me.BtnCopy.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnCopy.Location = New System.Drawing.Point(72, 201)
        Me.BtnCopy.Name = ""
        Me.BtnCopy.Size = New System.Drawing.Size(54, 23)
        Me.BtnCopy.TabIndex = 4
        Me.BtnCopy.Text = ""
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.BtnAdd.Location = New System.Drawing.Point(12, 201)
        Me.BtnAdd.Name = ""
        Me.BtnAdd.Size = New System.Drawing.Size(54, 23)
        Me.BtnAdd.TabIndex = 2
        Me.BtnAdd.Text = ""
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(0, 1, 86, 65)
        Me.GroupBox1.Controls.Add(Me.tvwComponentList)
        Me.GroupBox1.Controls.Add(Me.btnCollapse)
        Me.GroupBox1.Controls.Add(Me.btnExpand)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = ""
        Me.GroupBox1.Size = New System.Drawing.Size(228, 721)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = ""
        '
        'tvwComponentList
        '
        Me.tvwComponentList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tvwComponentList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwComponentList.HideSelection = False
        Me.tvwComponentList.Location = New System.Drawing.Point(3, 17)
        Me.tvwComponentList.Name = ""
        Me.tvwComponentList.Size = New System.Drawing.Size(222, 667)
        Me.tvwComponentList.TabIndex = 0
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnCollapse.Location = New System.Drawing.Point(125, 690)
        Me.btnCollapse.Name = ""
        Me.btnCollapse.Size = New System.Drawing.Size(54, 23)
        Me.btnCollapse.TabIndex = 6
        Me.btnCollapse.Text = ""
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnExpand.Location = New System.Drawing.Point(40, 690)
        Me.btnExpand.Name = ""
        Me.btnExpand.Size = New System.Drawing.Size(54, 23)
        Me.btnExpand.TabIndex = 6
        Me.btnExpand.Text = ""
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'PopMenuDel
        '
        Me.PopMenuDel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopMenuItemDel, Me.全部删除ToolStripMenuItem})
        Me.PopMenuDel.Name = ""
        Me.PopMenuDel.Size = New System.Drawing.Size(125, 48)
        '
        'PopMenuItemDel
        '
        Me.PopMenuItemDel.Name = ""
        Me.PopMenuItemDel.Size = New System.Drawing.Size(124, 22)
        Me.PopMenuItemDel.Text = ""
        '
        '全部删除ToolStripMenuItem
        '
        Me.全部删除ToolStripMenuItem.Name = ""
        Me.全部删除ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.全部删除ToolStripMenuItem.Text = ""
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox7.Controls.Add(Me.btnXMTMoveDown)
        Me.GroupBox7.Controls.Add(Me.btnXMTMoveUp)
        Me.GroupBox7.Controls.Add(Me.btnTZSort)
        Me.GroupBox7.Controls.Add(Me.btnMatcTZ)
        Me.GroupBox7.Controls.Add(Me.btnCalcDescription)
        Me.GroupBox7.Controls.Add(Me.TabControl1)
        Me.GroupBox7.Controls.Add(Me.btnDeletQD_XMTZ)
        Me.GroupBox7.Controls.Add(Me.btnAddQD_XMTZ)
        Me.GroupBox7.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox7.Name = ""
        Me.GroupBox7.Size = New System.Drawing.Size(850, 198)
        Me.GroupBox7.TabIndex = 3
        Me.GroupBox7.TabStop = False
        '
        'btnXMTMoveDown
        '
        Me.btnXMTMoveDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnXMTMoveDown.Location = New System.Drawing.Point(192, 167)
        Me.btnXMTMoveDown.Name = ""
        Me.btnXMTMoveDown.Size = New System.Drawing.Size(54, 23)
        Me.btnXMTMoveDown.TabIndex = 16
        Me.btnXMTMoveDown.Text = ""
        Me.btnXMTMoveDown.UseVisualStyleBackColor = True
        '
        'btnXMTMoveUp
        '
        Me.btnXMTMoveUp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnXMTMoveUp.Location = New System.Drawing.Point(132, 167)
        Me.btnXMTMoveUp.Name = ""
        Me.btnXMTMoveUp.Size = New System.Drawing.Size(54, 23)
        Me.btnXMTMoveUp.TabIndex = 15
        Me.btnXMTMoveUp.Text = ""
        Me.btnXMTMoveUp.UseVisualStyleBackColor = True
        '
        'btnTZSort
        '
        Me.btnTZSort.Location = New System.Drawing.Point(479, 164)
        Me.btnTZSort.Name = ""
        Me.btnTZSort.Size = New System.Drawing.Size(75, 23)
        Me.btnTZSort.TabIndex = 11
        Me.btnTZSort.Text = ""
        Me.btnTZSort.UseVisualStyleBackColor = True
        Me.btnTZSort.Visible = False
        '
        'btnMatcTZ
        '
        Me.btnMatcTZ.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnMatcTZ.Location = New System.Drawing.Point(560, 163)
        Me.btnMatcTZ.Name = ""
        Me.btnMatcTZ.Size = New System.Drawing.Size(76, 23)
        Me.btnMatcTZ.TabIndex = 10
        Me.btnMatcTZ.Text = ""
        Me.btnMatcTZ.UseVisualStyleBackColor = True
        Me.btnMatcTZ.Visible = False
        '
        'btnCalcDescription
        '
        Me.btnCalcDescription.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCalcDescription.Location = New System.Drawing.Point(642, 163)
        Me.btnCalcDescription.Name = ""
        Me.btnCalcDescription.Size = New System.Drawing.Size(76, 23)
        Me.btnCalcDescription.TabIndex = 10
        Me.btnCalcDescription.Text = ""
        Me.btnCalcDescription.UseVisualStyleBackColor = True
        Me.btnCalcDescription.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 4)
        Me.TabControl1.Name = ""
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(844, 158)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.gcXmtz)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = ""
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(836, 132)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = ""
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'gcXmtz
        '
        Me.gcXmtz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcXmtz.Location = New System.Drawing.Point(3, 3)
        Me.gcXmtz.MainView = Me.gvXmtz
        Me.gcXmtz.Name = ""
        Me.gcXmtz.Size = New System.Drawing.Size(830, 126)
        Me.gcXmtz.TabIndex = 10
        Me.gcXmtz.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvXmtz})
        '
        'gvXmtz
        '
        Me.gvXmtz.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ID, Me.GridColumn4, Me.gccXmtzOrderId, Me.gccXmtzFxno, Me.gccXmtzName, Me.gccXmtzNr})
        Me.gvXmtz.GridControl = Me.gcXmtz
        Me.gvXmtz.Name = ""
        Me.gvXmtz.OptionsView.ShowGroupPanel = False
        '
        'ID
        '
        Me.ID.Caption = ""
        Me.ID.FieldName = ""
        Me.ID.Name = ""
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = ""
        Me.GridColumn4.FieldName = ""
        Me.GridColumn4.Name = ""
        '
        'gccXmtzOrderId
        '
        Me.gccXmtzOrderId.AppearanceCell.Options.UseTextOptions = True
        Me.gccXmtzOrderId.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccXmtzOrderId.Caption = ""
        Me.gccXmtzOrderId.FieldName = ""
        Me.gccXmtzOrderId.Name = ""
        Me.gccXmtzOrderId.OptionsColumn.AllowEdit = False
        Me.gccXmtzOrderId.Visible = True
        Me.gccXmtzOrderId.VisibleIndex = 0
        Me.gccXmtzOrderId.Width = 35
        '
        'gccXmtzFxno
        '
        Me.gccXmtzFxno.Caption = ""
        Me.gccXmtzFxno.FieldName = ""
        Me.gccXmtzFxno.Name = ""
        '
        'gccXmtzName
        '
        Me.gccXmtzName.Caption = ""
        Me.gccXmtzName.FieldName = ""
        Me.gccXmtzName.Name = ""
        Me.gccXmtzName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzName.Visible = True
        Me.gccXmtzName.VisibleIndex = 1
        Me.gccXmtzName.Width = 131
        '
        'gccXmtzNr
        '
        Me.gccXmtzNr.Caption = ""
        Me.gccXmtzNr.FieldName = ""
        Me.gccXmtzNr.Name = ""
        Me.gccXmtzNr.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzNr.Visible = True
        Me.gccXmtzNr.VisibleIndex = 2
        Me.gccXmtzNr.Width = 647
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.gcCalcDescription)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = ""
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(836, 132)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = ""
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'gcCalcDescription
        '
        Me.gcCalcDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCalcDescription.Location = New System.Drawing.Point(3, 3)
        Me.gcCalcDescription.MainView = Me.gvCalcDescription
        Me.gcCalcDescription.Name = ""
        Me.gcCalcDescription.Size = New System.Drawing.Size(830, 126)
        Me.gcCalcDescription.TabIndex = 11
        Me.gcCalcDescription.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCalcDescription})
        '
        'gvCalcDescription
        '
        Me.gvCalcDescription.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn11})
        Me.gvCalcDescription.GridControl = Me.gcCalcDescription
        Me.gvCalcDescription.Name = ""
        Me.gvCalcDescription.OptionsView.ShowGroupPanel = False
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = ""
        Me.GridColumn6.FieldName = ""
        Me.GridColumn6.Name = ""
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = ""
        Me.GridColumn7.FieldName = ""
        Me.GridColumn7.Name = ""
        '
        'GridColumn8
        '
        Me.GridColumn8.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn8.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn8.Caption = ""
        Me.GridColumn8.FieldName = ""
        Me.GridColumn8.Name = ""
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 0
        Me.GridColumn8.Width = 35
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = ""
        Me.GridColumn9.FieldName = ""
        Me.GridColumn9.Name = ""
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = ""
        Me.GridColumn11.FieldName = ""
        Me.GridColumn11.Name = ""
        Me.GridColumn11.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 1
        Me.GridColumn11.Width = 647
        '
        'btnDeletQD_XMTZ
        '
        Me.btnDeletQD_XMTZ.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDeletQD_XMTZ.Location = New System.Drawing.Point(72, 167)
        Me.btnDeletQD_XMTZ.Name = ""
        Me.btnDeletQD_XMTZ.Size = New System.Drawing.Size(54, 23)
        Me.btnDeletQD_XMTZ.TabIndex = 9
        Me.btnDeletQD_XMTZ.Text = ""
        Me.btnDeletQD_XMTZ.UseVisualStyleBackColor = True
        '
        'btnAddQD_XMTZ
        '
        Me.btnAddQD_XMTZ.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnAddQD_XMTZ.Location = New System.Drawing.Point(12, 167)
        Me.btnAddQD_XMTZ.Name = ""
        Me.btnAddQD_XMTZ.Size = New System.Drawing.Size(54, 23)
        Me.btnAddQD_XMTZ.TabIndex = 8
        Me.btnAddQD_XMTZ.Text = ""
        Me.btnAddQD_XMTZ.UseVisualStyleBackColor = True
        '
        'ContextMenuXMTZ
        '
        Me.ContextMenuXMTZ.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.proInsert, Me.proDelete, Me.proUp, Me.proDown})
        Me.ContextMenuXMTZ.Name = ""
        Me.ContextMenuXMTZ.Size = New System.Drawing.Size(101, 92)
        '
        'proInsert
        '
        Me.proInsert.Name = ""
        Me.proInsert.Size = New System.Drawing.Size(100, 22)
        Me.proInsert.Text = ""
        '
        'proDelete
        '
        Me.proDelete.Name = ""
        Me.proDelete.Size = New System.Drawing.Size(100, 22)
        Me.proDelete.Text = ""
        '
        'proUp
        '
        Me.proUp.Name = ""
        Me.proUp.Size = New System.Drawing.Size(100, 22)
        Me.proUp.Text = ""
        '
        'proDown
        '
        Me.proDown.Name = ""
        Me.proDown.Size = New System.Drawing.Size(100, 22)
        Me.proDown.Text = ""
        '
        'ContextFBFX
        '
        Me.ContextFBFX.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnFBFXAdd, Me.BtnFBFXDel, Me.BtnFBFXUp, Me.BtnFBFXDown, Me.BtnFBFXfbExcel, Me.BtnFBFXCSExecl, Me.导出excelToolStripMenuItem, Me.导入样板ToolStripMenuItem})
        Me.ContextFBFX.Name = ""
        Me.ContextFBFX.Size = New System.Drawing.Size(154, 180)
        '
        'BtnFBFXAdd
        '
        Me.BtnFBFXAdd.Name = ""
        Me.BtnFBFXAdd.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXAdd.Text = ""
        '
        'BtnFBFXDel
        '
        Me.BtnFBFXDel.Name = ""
        Me.BtnFBFXDel.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXDel.Text = ""
        '
        'BtnFBFXUp
        '
        Me.BtnFBFXUp.Name = ""
        Me.BtnFBFXUp.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXUp.Text = ""
        '
        'BtnFBFXDown
        '
        Me.BtnFBFXDown.Name = ""
        Me.BtnFBFXDown.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXDown.Text = ""
        '
        'BtnFBFXfbExcel
        '
        Me.BtnFBFXfbExcel.Name = ""
        Me.BtnFBFXfbExcel.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXfbExcel.Text = ""
        '
        'BtnFBFXCSExecl
        '
        Me.BtnFBFXCSExecl.Name = ""
        Me.BtnFBFXCSExecl.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXCSExecl.Text = ""
        '
        '导出excelToolStripMenuItem
        '
        Me.导出excelToolStripMenuItem.Name = ""
        Me.导出excelToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.导出excelToolStripMenuItem.Text = ""
        '
        '导入样板ToolStripMenuItem
        '
        Me.导入样板ToolStripMenuItem.Name = ""
        Me.导入样板ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.导入样板ToolStripMenuItem.Text = ""
        '
        'ContextMenuStripqd
        '
        Me.ContextMenuStripqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem4, Me.移动到分部分项ToolStripMenuItem, Me.移动到措施项目ToolStripMenuItem})
        Me.ContextMenuStripqd.Name = ""
        Me.ContextMenuStripqd.Size = New System.Drawing.Size(161, 158)
        '
        'ToolStripMenuItem
        '
        Me.ToolStripMenuItem.Name = ""
        Me.ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem.Text = ""
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = ""
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem3.Text = ""
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = ""
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem1.Text = ""
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = ""
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem2.Text = ""
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = ""
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem4.Text = ""
        '
        '移动到分部分项ToolStripMenuItem
        '
        Me.移动到分部分项ToolStripMenuItem.Name = ""
        Me.移动到分部分项ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.移动到分部分项ToolStripMenuItem.Text = ""
        '
        '移动到措施项目ToolStripMenuItem
        '
        Me.移动到措施项目ToolStripMenuItem.Name = ""
        Me.移动到措施项目ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.移动到措施项目ToolStripMenuItem.Text = ""
        '
        'ContextMenuStripde
        '
        Me.ContextMenuStripde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deInsert, Me.deDelete, Me.deOrder, Me.deup, Me.deDown})
        Me.ContextMenuStripde.Name = ""
        Me.ContextMenuStripde.Size = New System.Drawing.Size(101, 114)
        '
        'deInsert
        '
        Me.deInsert.Name = ""
        Me.deInsert.Size = New System.Drawing.Size(100, 22)
        Me.deInsert.Text = ""
        '
        'deDelete
        '
        Me.deDelete.Name = ""
        Me.deDelete.Size = New System.Drawing.Size(100, 22)
        Me.deDelete.Text = ""
        '
        'deOrder
        '
        Me.deOrder.Name = ""
        Me.deOrder.Size = New System.Drawing.Size(100, 22)
        Me.deOrder.Text = ""
        '
        'deup
        '
        Me.deup.Name = ""
        Me.deup.Size = New System.Drawing.Size(100, 22)
        Me.deup.Text = ""
        '
        'deDown
        '
        Me.deDown.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.deDown.Name = ""
        Me.deDown.Size = New System.Drawing.Size(100, 22)
        Me.deDown.Text = ""
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = ""
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1082, 726)
        Me.SplitContainer1.SplitterDistance = 228
        Me.SplitContainer1.TabIndex = 5
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = ""
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox8)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(850, 726)
        Me.SplitContainer2.SplitterDistance = 235
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = ""
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.GroupBox7)
        Me.SplitContainer3.Size = New System.Drawing.Size(850, 487)
        Me.SplitContainer3.SplitterDistance = 280
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnDeleteQd)
        Me.GroupBox2.Controls.Add(Me.btnAddQd)
        Me.GroupBox2.Controls.Add(Me.gcAccount)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = ""
        Me.GroupBox2.Size = New System.Drawing.Size(850, 280)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = ""
        '
        'btnDeleteQd
        '
        Me.btnDeleteQd.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDeleteQd.Location = New System.Drawing.Point(72, 245)
        Me.btnDeleteQd.Name = ""
        Me.btnDeleteQd.Size = New System.Drawing.Size(54, 23)
        Me.btnDeleteQd.TabIndex = 7
        Me.btnDeleteQd.Text = ""
        Me.btnDeleteQd.UseVisualStyleBackColor = True
        '
        'btnAddQd
        '
        Me.btnAddQd.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnAddQd.Location = New System.Drawing.Point(12, 245)
        Me.btnAddQd.Name = ""
        Me.btnAddQd.Size = New System.Drawing.Size(54, 23)
        Me.btnAddQd.TabIndex = 6
        Me.btnAddQd.Text = ""
        Me.btnAddQd.UseVisualStyleBackColor = True
        '
        'gcAccount
        '
        Me.gcAccount.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gcAccount.Location = New System.Drawing.Point(3, 20)
        Me.gcAccount.MainView = Me.gvAccount
        Me.gcAccount.Name = ""
        Me.gcAccount.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxFenBu, Me.cbxCountItem})
        Me.gcAccount.Size = New System.Drawing.Size(841, 219)
        Me.gcAccount.TabIndex = 5
        Me.gcAccount.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAccount})
        '
        'gvAccount
        '
        Me.gvAccount.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gccId, Me.gccQd_no, Me.gccQd_name, Me.gccQd_dw, Me.gccCountitem, Me.gccFenBuName, Me.gccProperty, Me.gccAddstr, Me.gccCalcrule, Me.gccExpress, Me.gccQingDan})
        Me.gvAccount.GridControl = Me.gcAccount
        Me.gvAccount.Name = ""
        Me.gvAccount.OptionsView.ShowGroupPanel = False
        Me.gvAccount.OptionsView.ShowIndicator = False
        '
        'gccId
        '
        Me.gccId.Caption = ""
        Me.gccId.FieldName = ""
        Me.gccId.Name = ""
        '
        'gccQd_no
        '
        Me.gccQd_no.Caption = ""
        Me.gccQd_no.FieldName = ""
        Me.gccQd_no.Name = ""
        Me.gccQd_no.OptionsColumn.AllowEdit = False
        Me.gccQd_no.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_no.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_no.OptionsFilter.AllowFilter = False
        Me.gccQd_no.Visible = True
        Me.gccQd_no.VisibleIndex = 0
        Me.gccQd_no.Width = 72
        '
        'gccQd_name
        '
        Me.gccQd_name.Caption = ""
        Me.gccQd_name.FieldName = ""
        Me.gccQd_name.Name = ""
        Me.gccQd_name.OptionsColumn.AllowEdit = False
        Me.gccQd_name.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_name.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_name.OptionsFilter.AllowFilter = False
        Me.gccQd_name.Visible = True
        Me.gccQd_name.VisibleIndex = 1
        Me.gccQd_name.Width = 94
        '
        'gccQd_dw
        '
        Me.gccQd_dw.Caption = ""
        Me.gccQd_dw.FieldName = ""
        Me.gccQd_dw.Name = ""
        Me.gccQd_dw.OptionsColumn.AllowEdit = False
        Me.gccQd_dw.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_dw.OptionsColumn.ReadOnly = True
        Me.gccQd_dw.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_dw.OptionsFilter.AllowFilter = False
        Me.gccQd_dw.Visible = True
        Me.gccQd_dw.VisibleIndex = 2
        Me.gccQd_dw.Width = 68
        '
        'gccCountitem
        '
        Me.gccCountitem.Caption = ""
        Me.gccCountitem.ColumnEdit = Me.cbxCountItem
        Me.gccCountitem.FieldName = ""
        Me.gccCountitem.Name = ""
        Me.gccCountitem.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccCountitem.OptionsFilter.AllowAutoFilter = False
        Me.gccCountitem.OptionsFilter.AllowFilter = False
        Me.gccCountitem.Width = 68
        '
        'cbxCountItem
        '
        Me.cbxCountItem.AutoHeight = False
        Me.cbxCountItem.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxCountItem.Name = ""
        Me.cbxCountItem.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'gccFenBuName
        '
        Me.gccFenBuName.Caption = ""
        Me.gccFenBuName.ColumnEdit = Me.cbxFenBu
        Me.gccFenBuName.FieldName = ""
        Me.gccFenBuName.Name = ""
        Me.gccFenBuName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccFenBuName.OptionsFilter.AllowAutoFilter = False
        Me.gccFenBuName.OptionsFilter.AllowFilter = False
        Me.gccFenBuName.Visible = True
        Me.gccFenBuName.VisibleIndex = 3
        '
        'cbxFenBu
        '
        Me.cbxFenBu.AutoHeight = False
        Me.cbxFenBu.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxFenBu.Name = ""
        '
        'gccProperty
        '
        Me.gccProperty.Caption = ""
        Me.gccProperty.FieldName = ""
        Me.gccProperty.Name = ""
        Me.gccProperty.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccProperty.OptionsFilter.AllowAutoFilter = False
        Me.gccProperty.OptionsFilter.AllowFilter = False
        Me.gccProperty.Width = 68
        '
        'gccAddstr
        '
        Me.gccAddstr.Caption = ""
        Me.gccAddstr.FieldName = ""
        Me.gccAddstr.Name = ""
        Me.gccAddstr.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccAddstr.OptionsFilter.AllowAutoFilter = False
        Me.gccAddstr.OptionsFilter.AllowFilter = False
        Me.gccAddstr.Width = 68
        '
        'gccCalcrule
        '
        Me.gccCalcrule.Caption = ""
        Me.gccCalcrule.FieldName = ""
        Me.gccCalcrule.Name = ""
        Me.gccCalcrule.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccCalcrule.OptionsFilter.AllowAutoFilter = False
        Me.gccCalcrule.OptionsFilter.AllowFilter = False
        Me.gccCalcrule.Width = 68
        '
        'gccExpress
        '
        Me.gccExpress.Caption = ""
        Me.gccExpress.FieldName = ""
        Me.gccExpress.Name = ""
        Me.gccExpress.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccExpress.OptionsFilter.AllowAutoFilter = False
        Me.gccExpress.OptionsFilter.AllowFilter = False
        Me.gccExpress.Width = 68
        '
        'gccQingDan
        '
        Me.gccQingDan.Caption = ""
        Me.gccQingDan.Name = ""
        Me.gccQingDan.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQingDan.OptionsFilter.AllowAutoFilter = False
        Me.gccQingDan.OptionsFilter.AllowFilter = False
        '
        'gcXmtzId
        '
        Me.gcXmtzId.Caption = ""
        Me.gcXmtzId.FieldName = ""
        Me.gcXmtzId.Name = ""
        Me.gcXmtzId.Width = 20
        '
        'BillQuotaEditorFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1082, 726)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = ""
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ""
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.gcRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribeRule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.PopMenuDel.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.gcCalcDescription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCalcDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuXMTZ.ResumeLayout(False)
        Me.ContextFBFX.ResumeLayout(False)
        Me.ContextMenuStripqd.ResumeLayout(False)
        Me.ContextMenuStripde.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
