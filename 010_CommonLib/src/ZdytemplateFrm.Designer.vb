Partial Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim GridLevelNode2 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.MemoEditXmtzContext = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BtnCheck = New System.Windows.Forms.Button()
        Me.btnImportExcel = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.BtnDel = New System.Windows.Forms.Button()
        Me.GridControlRule = New DevExpress.XtraGrid.GridControl()
        Me.GridViewRule = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCloseAll = New System.Windows.Forms.Button()
        Me.btnExpandAll = New System.Windows.Forms.Button()
        Me.treeCxTypes = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.PopMenuDel = New System.Windows.Forms.ContextMenuStrip()
        Me.PopMenuItemDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gcXmtz = New DevExpress.XtraGrid.GridControl()
        Me.gvXmtz = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcXmtzId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzOrderId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzFxno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzNr = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccFxno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzIsCheck = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riceIsCheck = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.btnDeleteXmtz = New System.Windows.Forms.Button()
        Me.btnAddXmtz = New System.Windows.Forms.Button()
        Me.WGridTzrn = New SolvoTixLib.WGridComboBox()
        Me.ContextFBFX = New System.Windows.Forms.ContextMenuStrip()
        Me.BtnFBFXAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXfbExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnFBFXCSExecl = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出excelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入样板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripqd = New System.Windows.Forms.ContextMenuStrip()
        Me.ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.移动到分部分项ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移动到措施项目ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripde = New System.Windows.Forms.ContextMenuStrip()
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
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gccQd_name = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQd_dw = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gccCountitem = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxCountItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gccFenBuName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxFenBu = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gccProperty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccAddstr = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccCalcrule = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccExpress = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccQingDan = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cbxQingdan = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.cbxAddstr = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.btnXmtzCopy = New System.Windows.Forms.Button()
        Me.btnXmtzCall = New System.Windows.Forms.Button()
        Me.btnXmtzDown = New System.Windows.Forms.Button()
        Me.btnXmtzUp = New System.Windows.Forms.Button()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MemoEdit1 = New DevExpress.XtraEditors.MemoEdit()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.BtnxmtzOk = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RepositoryItemImageComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        CType(Me.MemoEditXmtzContext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.GridControlRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.treeCxTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PopMenuDel.SuspendLayout()
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riceIsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MemoEditXmtzContext
        '
        Me.MemoEditXmtzContext.Name = "MemoEditXmtzContext"
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.Button2)
        Me.GroupBox8.Controls.Add(Me.Button1)
        Me.GroupBox8.Controls.Add(Me.BtnCheck)
        Me.GroupBox8.Controls.Add(Me.btnImportExcel)
        Me.GroupBox8.Controls.Add(Me.btnMoveDown)
        Me.GroupBox8.Controls.Add(Me.btnMoveUp)
        Me.GroupBox8.Controls.Add(Me.btnExport)
        Me.GroupBox8.Controls.Add(Me.btnImport)
        Me.GroupBox8.Controls.Add(Me.BtnDel)
        Me.GroupBox8.Controls.Add(Me.GridControlRule)
        Me.GroupBox8.Controls.Add(Me.BtnCopy)
        Me.GroupBox8.Controls.Add(Me.BtnAdd)
        Me.GroupBox8.Location = New System.Drawing.Point(7, 12)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(1121, 229)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "规则设置"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(834, 200)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(73, 23)
        Me.Button2.TabIndex = 50
        Me.Button2.Text = "恢复默认"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(658, 200)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(94, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "更新计算规则"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'BtnCheck
        '
        Me.BtnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCheck.Location = New System.Drawing.Point(912, 200)
        Me.BtnCheck.Name = "BtnCheck"
        Me.BtnCheck.Size = New System.Drawing.Size(75, 23)
        Me.BtnCheck.TabIndex = 11
        Me.BtnCheck.Text = "检查规则"
        Me.BtnCheck.UseVisualStyleBackColor = True
        '
        'btnImportExcel
        '
        Me.btnImportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportExcel.Location = New System.Drawing.Point(757, 200)
        Me.btnImportExcel.Name = "btnImportExcel"
        Me.btnImportExcel.Size = New System.Drawing.Size(72, 23)
        Me.btnImportExcel.TabIndex = 10
        Me.btnImportExcel.Text = "导入EXCEL"
        Me.btnImportExcel.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDown.Location = New System.Drawing.Point(247, 200)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(54, 23)
        Me.btnMoveDown.TabIndex = 9
        Me.btnMoveDown.Text = "下移"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMoveUp.Location = New System.Drawing.Point(187, 200)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(54, 23)
        Me.btnMoveUp.TabIndex = 8
        Me.btnMoveUp.Text = "上移"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(1051, 200)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(54, 23)
        Me.btnExport.TabIndex = 7
        Me.btnExport.Text = "导出"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(992, 200)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(54, 23)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = "导入"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'BtnDel
        '
        Me.BtnDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDel.Location = New System.Drawing.Point(127, 200)
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Size = New System.Drawing.Size(54, 23)
        Me.BtnDel.TabIndex = 5
        Me.BtnDel.Text = "删除"
        Me.BtnDel.UseVisualStyleBackColor = True
        '
        'GridControlRule
        '
        Me.GridControlRule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        GridLevelNode2.RelationName = "Level1"
        Me.GridControlRule.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode2})
        Me.GridControlRule.Location = New System.Drawing.Point(6, 20)
        Me.GridControlRule.MainView = Me.GridViewRule
        Me.GridControlRule.Name = "GridControlRule"
        Me.GridControlRule.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemButtonEdit1})
        Me.GridControlRule.Size = New System.Drawing.Size(1103, 174)
        Me.GridControlRule.TabIndex = 0
        Me.GridControlRule.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewRule})
        '
        'GridViewRule
        '
        Me.GridViewRule.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridViewRule.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.HideSelectionRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.GridViewRule.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.SelectedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.GridViewRule.Appearance.SelectedRow.Options.UseBackColor = True
        Me.GridViewRule.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5})
        Me.GridViewRule.GridControl = Me.GridControlRule
        Me.GridViewRule.IndicatorWidth = 35
        Me.GridViewRule.Name = "GridViewRule"
        Me.GridViewRule.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewRule.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "id"
        Me.GridColumn1.FieldName = "Id"
        Me.GridColumn1.Name = "GridColumn1"
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "名称"
        Me.GridColumn2.FieldName = "Name"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn2.OptionsFilter.AllowAutoFilter = False
        Me.GridColumn2.OptionsFilter.AllowFilter = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 345
        '
        'GridColumn3
        '
        Me.GridColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.Caption = "规则"
        Me.GridColumn3.ColumnEdit = Me.RepositoryItemButtonEdit1
        Me.GridColumn3.FieldName = "RuleValue"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn3.OptionsFilter.AllowAutoFilter = False
        Me.GridColumn3.OptionsFilter.AllowFilter = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 624
        '
        'RepositoryItemButtonEdit1
        '
        Me.RepositoryItemButtonEdit1.AutoHeight = False
        Me.RepositoryItemButtonEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemButtonEdit1.Name = "RepositoryItemButtonEdit1"
        Me.RepositoryItemButtonEdit1.ReadOnly = True
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "pid"
        Me.GridColumn4.FieldName = "pid"
        Me.GridColumn4.Name = "GridColumn4"
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "orderId"
        Me.GridColumn5.FieldName = "orderid"
        Me.GridColumn5.Name = "GridColumn5"
        '
        'BtnCopy
        '
        Me.BtnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnCopy.Location = New System.Drawing.Point(67, 200)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(54, 23)
        Me.BtnCopy.TabIndex = 4
        Me.BtnCopy.Text = "复制"
        Me.BtnCopy.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        Me.BtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAdd.Location = New System.Drawing.Point(7, 200)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(54, 23)
        Me.BtnAdd.TabIndex = 2
        Me.BtnAdd.Text = "增加"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.btnCloseAll)
        Me.GroupBox1.Controls.Add(Me.btnExpandAll)
        Me.GroupBox1.Controls.Add(Me.treeCxTypes)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(183, 760)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'btnCloseAll
        '
        Me.btnCloseAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseAll.Location = New System.Drawing.Point(103, 734)
        Me.btnCloseAll.Name = "btnCloseAll"
        Me.btnCloseAll.Size = New System.Drawing.Size(54, 23)
        Me.btnCloseAll.TabIndex = 11
        Me.btnCloseAll.Text = "收缩"
        Me.btnCloseAll.UseVisualStyleBackColor = True
        '
        'btnExpandAll
        '
        Me.btnExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpandAll.Location = New System.Drawing.Point(24, 734)
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.Size = New System.Drawing.Size(54, 23)
        Me.btnExpandAll.TabIndex = 10
        Me.btnExpandAll.Text = "展开"
        Me.btnExpandAll.UseVisualStyleBackColor = True
        '
        'treeCxTypes
        '
        Me.treeCxTypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeCxTypes.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        Me.treeCxTypes.Appearance.FocusedCell.Options.UseBackColor = True
        Me.treeCxTypes.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn4})
        Me.treeCxTypes.Location = New System.Drawing.Point(3, 20)
        Me.treeCxTypes.LookAndFeel.UseDefaultLookAndFeel = False
        Me.treeCxTypes.LookAndFeel.UseWindowsXPTheme = True
        Me.treeCxTypes.Name = "treeCxTypes"
        Me.treeCxTypes.OptionsView.ShowColumns = False
        Me.treeCxTypes.OptionsView.ShowFirstLines = False
        Me.treeCxTypes.OptionsView.ShowHorzLines = False
        Me.treeCxTypes.OptionsView.ShowIndicator = False
        Me.treeCxTypes.OptionsView.ShowTreeLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.treeCxTypes.Size = New System.Drawing.Size(174, 708)
        Me.treeCxTypes.TabIndex = 3
        Me.treeCxTypes.ViewStyle = DevExpress.XtraTreeList.TreeListViewStyle.TreeView
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "TreeListColumn2"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "TreeListColumn4"
        Me.TreeListColumn4.FieldName = "TreeListColumn4"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        '
        'PopMenuDel
        '
        Me.PopMenuDel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopMenuItemDel, Me.全部删除ToolStripMenuItem})
        Me.PopMenuDel.Name = "PopMenuDel"
        Me.PopMenuDel.Size = New System.Drawing.Size(125, 48)
        '
        'PopMenuItemDel
        '
        Me.PopMenuItemDel.Name = "PopMenuItemDel"
        Me.PopMenuItemDel.Size = New System.Drawing.Size(124, 22)
        Me.PopMenuItemDel.Text = "当前删除"
        '
        '全部删除ToolStripMenuItem
        '
        Me.全部删除ToolStripMenuItem.Name = "全部删除ToolStripMenuItem"
        Me.全部删除ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.全部删除ToolStripMenuItem.Text = "全部删除"
        '
        'gcXmtz
        '
        Me.gcXmtz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcXmtz.Location = New System.Drawing.Point(3, 3)
        Me.gcXmtz.MainView = Me.gvXmtz
        Me.gcXmtz.Name = "gcXmtz"
        Me.gcXmtz.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riceIsCheck})
        Me.gcXmtz.Size = New System.Drawing.Size(1110, 219)
        Me.gcXmtz.TabIndex = 10
        Me.gcXmtz.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvXmtz})
        '
        'gvXmtz
        '
        Me.gvXmtz.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.FocusedRow.Options.UseBackColor = True
        Me.gvXmtz.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.HideSelectionRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.gvXmtz.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.SelectedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvXmtz.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvXmtz.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gcXmtzId, Me.gccXmtzOrderId, Me.gccXmtzFxno, Me.gccXmtzName, Me.gccXmtzNr, Me.gccFxno, Me.gccXmtzIsCheck})
        Me.gvXmtz.GridControl = Me.gcXmtz
        Me.gvXmtz.IndicatorWidth = 35
        Me.gvXmtz.Name = "gvXmtz"
        Me.gvXmtz.OptionsCustomization.AllowColumnMoving = False
        Me.gvXmtz.OptionsView.RowAutoHeight = True
        Me.gvXmtz.OptionsView.ShowGroupPanel = False
        '
        'gcXmtzId
        '
        Me.gcXmtzId.Caption = "id"
        Me.gcXmtzId.FieldName = "Tz_id"
        Me.gcXmtzId.Name = "gcXmtzId"
        '
        'gccXmtzOrderId
        '
        Me.gccXmtzOrderId.AppearanceCell.Options.UseTextOptions = True
        Me.gccXmtzOrderId.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gccXmtzOrderId.Caption = "序号"
        Me.gccXmtzOrderId.FieldName = "Orderid"
        Me.gccXmtzOrderId.Name = "gccXmtzOrderId"
        Me.gccXmtzOrderId.OptionsColumn.AllowEdit = False
        Me.gccXmtzOrderId.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzOrderId.OptionsColumn.ReadOnly = True
        Me.gccXmtzOrderId.OptionsFilter.AllowAutoFilter = False
        Me.gccXmtzOrderId.OptionsFilter.AllowFilter = False
        Me.gccXmtzOrderId.Width = 162
        '
        'gccXmtzFxno
        '
        Me.gccXmtzFxno.Caption = "编码"
        Me.gccXmtzFxno.FieldName = "Fx_no"
        Me.gccXmtzFxno.Name = "gccXmtzFxno"
        '
        'gccXmtzName
        '
        Me.gccXmtzName.AppearanceHeader.Options.UseTextOptions = True
        Me.gccXmtzName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccXmtzName.Caption = "特征名称"
        Me.gccXmtzName.FieldName = "Tz_na"
        Me.gccXmtzName.Name = "gccXmtzName"
        Me.gccXmtzName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzName.OptionsFilter.AllowAutoFilter = False
        Me.gccXmtzName.OptionsFilter.AllowFilter = False
        Me.gccXmtzName.Visible = True
        Me.gccXmtzName.VisibleIndex = 0
        Me.gccXmtzName.Width = 225
        '
        'gccXmtzNr
        '
        Me.gccXmtzNr.AppearanceHeader.Options.UseTextOptions = True
        Me.gccXmtzNr.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccXmtzNr.Caption = "特征内容"
        Me.gccXmtzNr.ColumnEdit = Me.MemoEditXmtzContext
        Me.gccXmtzNr.FieldName = "Tz_nr"
        Me.gccXmtzNr.Name = "gccXmtzNr"
        Me.gccXmtzNr.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzNr.OptionsFilter.AllowAutoFilter = False
        Me.gccXmtzNr.OptionsFilter.AllowFilter = False
        Me.gccXmtzNr.Visible = True
        Me.gccXmtzNr.VisibleIndex = 1
        Me.gccXmtzNr.Width = 715
        '
        'gccFxno
        '
        Me.gccFxno.Caption = "编码"
        Me.gccFxno.FieldName = "Fx_no"
        Me.gccFxno.Name = "gccFxno"
        '
        'gccXmtzIsCheck
        '
        Me.gccXmtzIsCheck.Caption = "自动读取"
        Me.gccXmtzIsCheck.ColumnEdit = Me.riceIsCheck
        Me.gccXmtzIsCheck.FieldName = "isCheck"
        Me.gccXmtzIsCheck.Name = "gccXmtzIsCheck"
        Me.gccXmtzIsCheck.OptionsColumn.AllowEdit = False
        Me.gccXmtzIsCheck.Visible = True
        Me.gccXmtzIsCheck.VisibleIndex = 2
        '
        'riceIsCheck
        '
        Me.riceIsCheck.AutoHeight = False
        Me.riceIsCheck.Name = "riceIsCheck"
        '
        'btnDeleteXmtz
        '
        Me.btnDeleteXmtz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteXmtz.Location = New System.Drawing.Point(63, 227)
        Me.btnDeleteXmtz.Name = "btnDeleteXmtz"
        Me.btnDeleteXmtz.Size = New System.Drawing.Size(54, 23)
        Me.btnDeleteXmtz.TabIndex = 9
        Me.btnDeleteXmtz.Text = "删除"
        Me.btnDeleteXmtz.UseVisualStyleBackColor = True
        '
        'btnAddXmtz
        '
        Me.btnAddXmtz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddXmtz.Location = New System.Drawing.Point(3, 227)
        Me.btnAddXmtz.Name = "btnAddXmtz"
        Me.btnAddXmtz.Size = New System.Drawing.Size(54, 23)
        Me.btnAddXmtz.TabIndex = 8
        Me.btnAddXmtz.Text = "增加"
        Me.btnAddXmtz.UseVisualStyleBackColor = True
        '
        'WGridTzrn
        '
        Me.WGridTzrn.FormattingEnabled = True
        Me.WGridTzrn.Location = New System.Drawing.Point(245, 46)
        Me.WGridTzrn.Name = "WGridTzrn"
        Me.WGridTzrn.Size = New System.Drawing.Size(121, 20)
        Me.WGridTzrn.TabIndex = 1
        Me.WGridTzrn.Visible = False
        '
        'ContextFBFX
        '
        Me.ContextFBFX.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnFBFXAdd, Me.BtnFBFXDel, Me.BtnFBFXUp, Me.BtnFBFXDown, Me.BtnFBFXfbExcel, Me.BtnFBFXCSExecl, Me.导出excelToolStripMenuItem, Me.导入样板ToolStripMenuItem})
        Me.ContextFBFX.Name = "ContextMenuDel"
        Me.ContextFBFX.Size = New System.Drawing.Size(154, 180)
        '
        'BtnFBFXAdd
        '
        Me.BtnFBFXAdd.Name = "BtnFBFXAdd"
        Me.BtnFBFXAdd.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXAdd.Text = "插入"
        '
        'BtnFBFXDel
        '
        Me.BtnFBFXDel.Name = "BtnFBFXDel"
        Me.BtnFBFXDel.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXDel.Text = "删除"
        '
        'BtnFBFXUp
        '
        Me.BtnFBFXUp.Name = "BtnFBFXUp"
        Me.BtnFBFXUp.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXUp.Text = "上移"
        '
        'BtnFBFXDown
        '
        Me.BtnFBFXDown.Name = "BtnFBFXDown"
        Me.BtnFBFXDown.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXDown.Text = "下移"
        '
        'BtnFBFXfbExcel
        '
        Me.BtnFBFXfbExcel.Name = "BtnFBFXfbExcel"
        Me.BtnFBFXfbExcel.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXfbExcel.Text = "分部导入Excel"
        '
        'BtnFBFXCSExecl
        '
        Me.BtnFBFXCSExecl.Name = "BtnFBFXCSExecl"
        Me.BtnFBFXCSExecl.Size = New System.Drawing.Size(153, 22)
        Me.BtnFBFXCSExecl.Text = "措施导入Excel"
        '
        '导出excelToolStripMenuItem
        '
        Me.导出excelToolStripMenuItem.Name = "导出excelToolStripMenuItem"
        Me.导出excelToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.导出excelToolStripMenuItem.Text = "导出Excel"
        '
        '导入样板ToolStripMenuItem
        '
        Me.导入样板ToolStripMenuItem.Name = "导入样板ToolStripMenuItem"
        Me.导入样板ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.导入样板ToolStripMenuItem.Text = "导入样板"
        '
        'ContextMenuStripqd
        '
        Me.ContextMenuStripqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem4, Me.移动到分部分项ToolStripMenuItem, Me.移动到措施项目ToolStripMenuItem})
        Me.ContextMenuStripqd.Name = "ContextMenuDel"
        Me.ContextMenuStripqd.Size = New System.Drawing.Size(161, 158)
        '
        'ToolStripMenuItem
        '
        Me.ToolStripMenuItem.Name = "ToolStripMenuItem"
        Me.ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem.Text = "插入"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem3.Text = "删除"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem1.Text = "排序"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem2.Text = "上移"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem4.Text = "下移"
        '
        '移动到分部分项ToolStripMenuItem
        '
        Me.移动到分部分项ToolStripMenuItem.Name = "移动到分部分项ToolStripMenuItem"
        Me.移动到分部分项ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.移动到分部分项ToolStripMenuItem.Text = "移动到分部分项"
        '
        '移动到措施项目ToolStripMenuItem
        '
        Me.移动到措施项目ToolStripMenuItem.Name = "移动到措施项目ToolStripMenuItem"
        Me.移动到措施项目ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.移动到措施项目ToolStripMenuItem.Text = "移动到措施项目"
        '
        'ContextMenuStripde
        '
        Me.ContextMenuStripde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deInsert, Me.deDelete, Me.deOrder, Me.deup, Me.deDown})
        Me.ContextMenuStripde.Name = "ContextMenuStripde"
        Me.ContextMenuStripde.Size = New System.Drawing.Size(101, 114)
        '
        'deInsert
        '
        Me.deInsert.Name = "deInsert"
        Me.deInsert.Size = New System.Drawing.Size(100, 22)
        Me.deInsert.Text = "插入"
        '
        'deDelete
        '
        Me.deDelete.Name = "deDelete"
        Me.deDelete.Size = New System.Drawing.Size(100, 22)
        Me.deDelete.Text = "删除"
        '
        'deOrder
        '
        Me.deOrder.Name = "deOrder"
        Me.deOrder.Size = New System.Drawing.Size(100, 22)
        Me.deOrder.Text = "排序"
        '
        'deup
        '
        Me.deup.Name = "deup"
        Me.deup.Size = New System.Drawing.Size(100, 22)
        Me.deup.Text = "上移"
        '
        'deDown
        '
        Me.deDown.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.deDown.Name = "deDown"
        Me.deDown.Size = New System.Drawing.Size(100, 22)
        Me.deDown.Text = "下移"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1351, 784)
        Me.SplitContainer1.SplitterDistance = 207
        Me.SplitContainer1.TabIndex = 5
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox8)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(1140, 784)
        Me.SplitContainer2.SplitterDistance = 254
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Panel1.Controls.Add(Me.WGridTzrn)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer3.Size = New System.Drawing.Size(1140, 526)
        Me.SplitContainer3.SplitterDistance = 221
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnDeleteQd)
        Me.GroupBox2.Controls.Add(Me.btnAddQd)
        Me.GroupBox2.Controls.Add(Me.gcAccount)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1121, 195)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "项目"
        '
        'btnDeleteQd
        '
        Me.btnDeleteQd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteQd.Location = New System.Drawing.Point(67, 166)
        Me.btnDeleteQd.Name = "btnDeleteQd"
        Me.btnDeleteQd.Size = New System.Drawing.Size(54, 23)
        Me.btnDeleteQd.TabIndex = 7
        Me.btnDeleteQd.Text = "删除"
        Me.btnDeleteQd.UseVisualStyleBackColor = True
        '
        'btnAddQd
        '
        Me.btnAddQd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddQd.Location = New System.Drawing.Point(7, 166)
        Me.btnAddQd.Name = "btnAddQd"
        Me.btnAddQd.Size = New System.Drawing.Size(54, 23)
        Me.btnAddQd.TabIndex = 6
        Me.btnAddQd.Text = "增加"
        Me.btnAddQd.UseVisualStyleBackColor = True
        '
        'gcAccount
        '
        Me.gcAccount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcAccount.Location = New System.Drawing.Point(7, 20)
        Me.gcAccount.MainView = Me.gvAccount
        Me.gcAccount.Name = "gcAccount"
        Me.gcAccount.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxFenBu, Me.cbxCountItem, Me.cbxQingdan, Me.RepositoryItemComboBox1, Me.cbxAddstr, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2})
        Me.gcAccount.Size = New System.Drawing.Size(1102, 140)
        Me.gcAccount.TabIndex = 5
        Me.gcAccount.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAccount})
        '
        'gvAccount
        '
        Me.gvAccount.Appearance.FocusedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.FocusedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.FocusedRow.Options.UseBackColor = True
        Me.gvAccount.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.HideSelectionRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.gvAccount.Appearance.SelectedRow.BackColor = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.SelectedRow.BackColor2 = System.Drawing.Color.DodgerBlue
        Me.gvAccount.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvAccount.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gccId, Me.gccQd_no, Me.gccQd_name, Me.gccQd_dw, Me.gccCountitem, Me.gccFenBuName, Me.gccProperty, Me.gccAddstr, Me.gccCalcrule, Me.gccExpress, Me.gccQingDan})
        Me.gvAccount.GridControl = Me.gcAccount
        Me.gvAccount.Name = "gvAccount"
        Me.gvAccount.OptionsCustomization.AllowColumnMoving = False
        Me.gvAccount.OptionsView.ShowGroupPanel = False
        Me.gvAccount.OptionsView.ShowIndicator = False
        '
        'gccId
        '
        Me.gccId.Caption = "id"
        Me.gccId.FieldName = "id"
        Me.gccId.Name = "gccId"
        '
        'gccQd_no
        '
        Me.gccQd_no.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQd_no.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQd_no.Caption = "编码"
        Me.gccQd_no.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.gccQd_no.FieldName = "qd_no"
        Me.gccQd_no.Name = "gccQd_no"
        Me.gccQd_no.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_no.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_no.OptionsFilter.AllowFilter = False
        Me.gccQd_no.Visible = True
        Me.gccQd_no.VisibleIndex = 0
        Me.gccQd_no.Width = 153
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Mask.EditMask = "[A-Za-z0-9]+"
        Me.RepositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.RepositoryItemTextEdit1.MaxLength = 50
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'gccQd_name
        '
        Me.gccQd_name.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQd_name.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQd_name.Caption = "清单/定额名称"
        Me.gccQd_name.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.gccQd_name.FieldName = "qd_name"
        Me.gccQd_name.Name = "gccQd_name"
        Me.gccQd_name.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_name.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_name.OptionsFilter.AllowFilter = False
        Me.gccQd_name.Visible = True
        Me.gccQd_name.VisibleIndex = 1
        Me.gccQd_name.Width = 222
        '
        'gccQd_dw
        '
        Me.gccQd_dw.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQd_dw.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQd_dw.Caption = "单位"
        Me.gccQd_dw.ColumnEdit = Me.RepositoryItemComboBox1
        Me.gccQd_dw.FieldName = "qd_dw"
        Me.gccQd_dw.Name = "gccQd_dw"
        Me.gccQd_dw.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_dw.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_dw.OptionsFilter.AllowFilter = False
        Me.gccQd_dw.Visible = True
        Me.gccQd_dw.VisibleIndex = 2
        Me.gccQd_dw.Width = 88
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.MaxLength = 50
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gccCountitem
        '
        Me.gccCountitem.AppearanceHeader.Options.UseTextOptions = True
        Me.gccCountitem.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccCountitem.Caption = "计算项目"
        Me.gccCountitem.ColumnEdit = Me.cbxCountItem
        Me.gccCountitem.FieldName = "countitem"
        Me.gccCountitem.Name = "gccCountitem"
        Me.gccCountitem.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccCountitem.OptionsFilter.AllowAutoFilter = False
        Me.gccCountitem.OptionsFilter.AllowFilter = False
        Me.gccCountitem.Visible = True
        Me.gccCountitem.VisibleIndex = 3
        Me.gccCountitem.Width = 154
        '
        'cbxCountItem
        '
        Me.cbxCountItem.AutoHeight = False
        Me.cbxCountItem.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxCountItem.Name = "cbxCountItem"
        Me.cbxCountItem.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gccFenBuName
        '
        Me.gccFenBuName.AppearanceHeader.Options.UseTextOptions = True
        Me.gccFenBuName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccFenBuName.Caption = "分部名称"
        Me.gccFenBuName.ColumnEdit = Me.cbxFenBu
        Me.gccFenBuName.FieldName = "fbName"
        Me.gccFenBuName.Name = "gccFenBuName"
        Me.gccFenBuName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccFenBuName.OptionsFilter.AllowAutoFilter = False
        Me.gccFenBuName.OptionsFilter.AllowFilter = False
        Me.gccFenBuName.Visible = True
        Me.gccFenBuName.VisibleIndex = 5
        Me.gccFenBuName.Width = 150
        '
        'cbxFenBu
        '
        Me.cbxFenBu.AutoHeight = False
        Me.cbxFenBu.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxFenBu.Name = "cbxFenBu"
        '
        'gccProperty
        '
        Me.gccProperty.Caption = "属性"
        Me.gccProperty.FieldName = "property"
        Me.gccProperty.Name = "gccProperty"
        Me.gccProperty.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccProperty.OptionsFilter.AllowAutoFilter = False
        Me.gccProperty.OptionsFilter.AllowFilter = False
        Me.gccProperty.Visible = True
        Me.gccProperty.VisibleIndex = 7
        Me.gccProperty.Width = 73
        '
        'gccAddstr
        '
        Me.gccAddstr.Caption = "附加尺寸"
        Me.gccAddstr.FieldName = "addstr"
        Me.gccAddstr.Name = "gccAddstr"
        Me.gccAddstr.OptionsColumn.AllowEdit = False
        Me.gccAddstr.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccAddstr.OptionsFilter.AllowAutoFilter = False
        Me.gccAddstr.OptionsFilter.AllowFilter = False
        Me.gccAddstr.Visible = True
        Me.gccAddstr.VisibleIndex = 4
        Me.gccAddstr.Width = 129
        '
        'gccCalcrule
        '
        Me.gccCalcrule.Caption = "计算规则"
        Me.gccCalcrule.FieldName = "calcrule"
        Me.gccCalcrule.Name = "gccCalcrule"
        Me.gccCalcrule.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccCalcrule.OptionsFilter.AllowAutoFilter = False
        Me.gccCalcrule.OptionsFilter.AllowFilter = False
        Me.gccCalcrule.Width = 68
        '
        'gccExpress
        '
        Me.gccExpress.Caption = "计算条件"
        Me.gccExpress.FieldName = "express"
        Me.gccExpress.Name = "gccExpress"
        Me.gccExpress.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccExpress.OptionsFilter.AllowAutoFilter = False
        Me.gccExpress.OptionsFilter.AllowFilter = False
        Me.gccExpress.Width = 68
        '
        'gccQingDan
        '
        Me.gccQingDan.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQingDan.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQingDan.Caption = "清单"
        Me.gccQingDan.ColumnEdit = Me.cbxQingdan
        Me.gccQingDan.FieldName = "is_csText"
        Me.gccQingDan.Name = "gccQingDan"
        Me.gccQingDan.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQingDan.OptionsFilter.AllowAutoFilter = False
        Me.gccQingDan.OptionsFilter.AllowFilter = False
        Me.gccQingDan.Visible = True
        Me.gccQingDan.VisibleIndex = 6
        Me.gccQingDan.Width = 131
        '
        'cbxQingdan
        '
        Me.cbxQingdan.AutoHeight = False
        Me.cbxQingdan.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxQingdan.Name = "cbxQingdan"
        Me.cbxQingdan.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'cbxAddstr
        '
        Me.cbxAddstr.AutoHeight = False
        Me.cbxAddstr.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxAddstr.Name = "cbxAddstr"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(5, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1130, 285)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1122, 259)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "项目特征编辑"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnXmtzCopy)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnXmtzCall)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnXmtzDown)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnAddXmtz)
        Me.SplitContainer4.Panel1.Controls.Add(Me.gcXmtz)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnXmtzUp)
        Me.SplitContainer4.Panel1.Controls.Add(Me.btnDeleteXmtz)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer4.Panel2Collapsed = True
        Me.SplitContainer4.Size = New System.Drawing.Size(1116, 253)
        Me.SplitContainer4.SplitterDistance = 853
        Me.SplitContainer4.TabIndex = 0
        '
        'btnXmtzCopy
        '
        Me.btnXmtzCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzCopy.Location = New System.Drawing.Point(300, 227)
        Me.btnXmtzCopy.Name = "btnXmtzCopy"
        Me.btnXmtzCopy.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzCopy.TabIndex = 14
        Me.btnXmtzCopy.Text = "复制"
        Me.btnXmtzCopy.UseVisualStyleBackColor = True
        Me.btnXmtzCopy.Visible = False
        '
        'btnXmtzCall
        '
        Me.btnXmtzCall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzCall.Location = New System.Drawing.Point(240, 227)
        Me.btnXmtzCall.Name = "btnXmtzCall"
        Me.btnXmtzCall.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzCall.TabIndex = 13
        Me.btnXmtzCall.Text = "调用"
        Me.btnXmtzCall.UseVisualStyleBackColor = True
        Me.btnXmtzCall.Visible = False
        '
        'btnXmtzDown
        '
        Me.btnXmtzDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzDown.Location = New System.Drawing.Point(183, 227)
        Me.btnXmtzDown.Name = "btnXmtzDown"
        Me.btnXmtzDown.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzDown.TabIndex = 12
        Me.btnXmtzDown.Text = "下移"
        Me.btnXmtzDown.UseVisualStyleBackColor = True
        '
        'btnXmtzUp
        '
        Me.btnXmtzUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzUp.Location = New System.Drawing.Point(123, 227)
        Me.btnXmtzUp.Name = "btnXmtzUp"
        Me.btnXmtzUp.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzUp.TabIndex = 11
        Me.btnXmtzUp.Text = "上移"
        Me.btnXmtzUp.UseVisualStyleBackColor = True
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitContainer5.Panel2.Controls.Add(Me.BtnxmtzOk)
        Me.SplitContainer5.Size = New System.Drawing.Size(96, 100)
        Me.SplitContainer5.SplitterDistance = 39
        Me.SplitContainer5.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.MemoEdit1)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(90, 33)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "特征内容（完成编辑点击确定）"
        '
        'MemoEdit1
        '
        Me.MemoEdit1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MemoEdit1.Location = New System.Drawing.Point(4, 17)
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Size = New System.Drawing.Size(81, 10)
        Me.MemoEdit1.TabIndex = 5
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.TreeList1)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(87, 20)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "双击列表字段添加到特征内容"
        '
        'TreeList1
        '
        Me.TreeList1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn3})
        Me.TreeList1.Location = New System.Drawing.Point(1, 17)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.Size = New System.Drawing.Size(81, 0)
        Me.TreeList1.TabIndex = 0
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "TreeListColumn3"
        Me.TreeListColumn3.FieldName = "TreeListColumn3"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 0
        '
        'BtnxmtzOk
        '
        Me.BtnxmtzOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnxmtzOk.Location = New System.Drawing.Point(15, 30)
        Me.BtnxmtzOk.Name = "BtnxmtzOk"
        Me.BtnxmtzOk.Size = New System.Drawing.Size(54, 23)
        Me.BtnxmtzOk.TabIndex = 9
        Me.BtnxmtzOk.Text = "确定"
        Me.BtnxmtzOk.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1122, 259)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "计算规则"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(183, 61)
        Me.Label1.TabIndex = 0
        '
        'RepositoryItemImageComboBox1
        '
        Me.RepositoryItemImageComboBox1.AutoHeight = False
        Me.RepositoryItemImageComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageComboBox1.Name = "RepositoryItemImageComboBox1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.MaxLength = 500
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'ZdytemplateFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1351, 784)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "ZdytemplateFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "自定义特征规则套用"
        CType(Me.MemoEditXmtzContext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        CType(Me.GridControlRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.treeCxTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PopMenuDel.ResumeLayout(False)
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riceIsCheck, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.MemoEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
