Partial Class SomeComputeResultForm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '请勿使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnExpExcel = New System.Windows.Forms.Button()
        Me.rbtnDERule = New System.Windows.Forms.RadioButton()
        Me.rbtnQDRule = New System.Windows.Forms.RadioButton()
        Me.rbtnBmcph = New System.Windows.Forms.RadioButton()
        Me.rbtnBmcpq = New System.Windows.Forms.RadioButton()
        Me.chkGirderCombine = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnReportView = New System.Windows.Forms.Button()
        Me.btnCollapseAll = New System.Windows.Forms.Button()
        Me.btnNodeExpend = New System.Windows.Forms.Button()
        Me.btnError = New System.Windows.Forms.Button()
        Me.btnExpendAll = New System.Windows.Forms.Button()
        Me.btnNodeCollapse = New System.Windows.Forms.Button()
        Me.TabQDItem = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TreeGouJian = New System.Windows.Forms.TreeView()
        Me.TreeGJFormula = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn7 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn8 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn9 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn10 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn11 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn6 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn12 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TreeQdDeResult = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn34 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn35 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn36 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn114 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn37 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn38 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn99 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn100 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Treezdy = New System.Windows.Forms.TreeView()
        Me.TreezdyFormula = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn5 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn13 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn14 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TreegclswlResult = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn118 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn119 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn120 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn121 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn122 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn123 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn124 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn125 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabQDItem.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.TreeGJFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.TreeQdDeResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.TreezdyFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.TreegclswlResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1MinSize = 1
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabQDItem)
        Me.SplitContainer1.Panel2MinSize = 1
        Me.SplitContainer1.Size = New System.Drawing.Size(1262, 671)
        Me.SplitContainer1.SplitterDistance = 34
        Me.SplitContainer1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnExpExcel)
        Me.Panel1.Controls.Add(Me.rbtnDERule)
        Me.Panel1.Controls.Add(Me.rbtnQDRule)
        Me.Panel1.Controls.Add(Me.rbtnBmcph)
        Me.Panel1.Controls.Add(Me.rbtnBmcpq)
        Me.Panel1.Controls.Add(Me.chkGirderCombine)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.btnReportView)
        Me.Panel1.Controls.Add(Me.btnCollapseAll)
        Me.Panel1.Controls.Add(Me.btnNodeExpend)
        Me.Panel1.Controls.Add(Me.btnError)
        Me.Panel1.Controls.Add(Me.btnExpendAll)
        Me.Panel1.Controls.Add(Me.btnNodeCollapse)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1262, 34)
        Me.Panel1.TabIndex = 2
        '
        'btnExpExcel
        '
        Me.btnExpExcel.Location = New System.Drawing.Point(1150, 4)
        Me.btnExpExcel.Name = "btnExpExcel"
        Me.btnExpExcel.Size = New System.Drawing.Size(99, 28)
        Me.btnExpExcel.TabIndex = 10
        Me.btnExpExcel.Text = "报表输出Excel"
        Me.btnExpExcel.UseVisualStyleBackColor = True
        '
        'rbtnDERule
        '
        Me.rbtnDERule.AutoCheck = False
        Me.rbtnDERule.AutoSize = True
        Me.rbtnDERule.Location = New System.Drawing.Point(84, 10)
        Me.rbtnDERule.Name = "rbtnDERule"
        Me.rbtnDERule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDERule.TabIndex = 9
        Me.rbtnDERule.Text = "叠合梁计算"
        Me.rbtnDERule.UseVisualStyleBackColor = True
        '
        'rbtnQDRule
        '
        Me.rbtnQDRule.AutoCheck = False
        Me.rbtnQDRule.AutoSize = True
        Me.rbtnQDRule.Checked = True
        Me.rbtnQDRule.Location = New System.Drawing.Point(7, 10)
        Me.rbtnQDRule.Name = "rbtnQDRule"
        Me.rbtnQDRule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDRule.TabIndex = 8
        Me.rbtnQDRule.Text = "梁柱墙计算"
        Me.rbtnQDRule.UseVisualStyleBackColor = True
        '
        'rbtnBmcph
        '
        Me.rbtnBmcph.AutoCheck = False
        Me.rbtnBmcph.AutoSize = True
        Me.rbtnBmcph.Location = New System.Drawing.Point(712, 10)
        Me.rbtnBmcph.Name = "rbtnBmcph"
        Me.rbtnBmcph.Size = New System.Drawing.Size(83, 16)
        Me.rbtnBmcph.TabIndex = 7
        Me.rbtnBmcph.Text = "B+/dw+, c+/h"
        Me.rbtnBmcph.UseVisualStyleBackColor = True
        '
        'rbtnBmcpq
        '
        Me.rbtnBmcpq.AutoCheck = False
        Me.rbtnBmcpq.AutoSize = True
        Me.rbtnBmcpq.Checked = True
        Me.rbtnBmcpq.Location = New System.Drawing.Point(623, 10)
        Me.rbtnBmcpq.Name = "rbtnBmcpq"
        Me.rbtnBmcpq.Size = New System.Drawing.Size(83, 16)
        Me.rbtnBmcpq.TabIndex = 6
        Me.rbtnBmcpq.TabStop = True
        Me.rbtnBmcpq.Text = "B+/dw+, c+/q+"
        Me.rbtnBmcpq.UseVisualStyleBackColor = True
        '
        'chkGirderCombine
        '
        Me.chkGirderCombine.AutoSize = True
        Me.chkGirderCombine.Location = New System.Drawing.Point(533, 10)
        Me.chkGirderCombine.Name = "chkGirderCombine"
        Me.chkGirderCombine.Size = New System.Drawing.Size(84, 16)
        Me.chkGirderCombine.TabIndex = 5
        Me.chkGirderCombine.Text = "梁柱墙合并"
        Me.chkGirderCombine.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(799, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "注：拖动行号可进行排序"
        '
        'btnReportView
        '
        Me.btnReportView.Location = New System.Drawing.Point(1051, 4)
        Me.btnReportView.Name = "btnReportView"
        Me.btnReportView.Size = New System.Drawing.Size(87, 28)
        Me.btnReportView.TabIndex = 3
        Me.btnReportView.Text = "计算书预览"
        Me.btnReportView.UseVisualStyleBackColor = True
        '
        'btnCollapseAll
        '
        Me.btnCollapseAll.Location = New System.Drawing.Point(254, 4)
        Me.btnCollapseAll.Name = "btnCollapseAll"
        Me.btnCollapseAll.Size = New System.Drawing.Size(87, 28)
        Me.btnCollapseAll.TabIndex = 1
        Me.btnCollapseAll.Text = "全部收起"
        Me.btnCollapseAll.UseVisualStyleBackColor = True
        '
        'btnNodeExpend
        '
        Me.btnNodeExpend.Location = New System.Drawing.Point(347, 4)
        Me.btnNodeExpend.Name = "btnNodeExpend"
        Me.btnNodeExpend.Size = New System.Drawing.Size(87, 28)
        Me.btnNodeExpend.TabIndex = 2
        Me.btnNodeExpend.Text = "展开当前节点"
        Me.btnNodeExpend.UseVisualStyleBackColor = True
        '
        'btnError
        '
        Me.btnError.Location = New System.Drawing.Point(951, 4)
        Me.btnError.Name = "btnError"
        Me.btnError.Size = New System.Drawing.Size(87, 28)
        Me.btnError.TabIndex = 4
        Me.btnError.Text = "不计算项"
        Me.btnError.UseVisualStyleBackColor = True
        '
        'btnExpendAll
        '
        Me.btnExpendAll.Location = New System.Drawing.Point(161, 4)
        Me.btnExpendAll.Name = "btnExpendAll"
        Me.btnExpendAll.Size = New System.Drawing.Size(87, 28)
        Me.btnExpendAll.TabIndex = 0
        Me.btnExpendAll.Text = "全部展开"
        Me.btnExpendAll.UseVisualStyleBackColor = True
        '
        'btnNodeCollapse
        '
        Me.btnNodeCollapse.Location = New System.Drawing.Point(440, 4)
        Me.btnNodeCollapse.Name = "btnNodeCollapse"
        Me.btnNodeCollapse.Size = New System.Drawing.Size(87, 28)
        Me.btnNodeCollapse.TabIndex = 3
        Me.btnNodeCollapse.Text = "收起当前节点"
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        '
        'TabQDItem
        '
        Me.TabQDItem.Controls.Add(Me.TabPage1)
        Me.TabQDItem.Controls.Add(Me.TabPage3)
        Me.TabQDItem.Controls.Add(Me.TabPage2)
        Me.TabQDItem.Controls.Add(Me.TabPage4)
        Me.TabQDItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabQDItem.Location = New System.Drawing.Point(0, 0)
        Me.TabQDItem.Name = "TabQDItem"
        Me.TabQDItem.SelectedIndex = 0
        Me.TabQDItem.Size = New System.Drawing.Size(1262, 633)
        Me.TabQDItem.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1254, 607)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "构件计算"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TreeGouJian)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TreeGJFormula)
        Me.SplitContainer2.Size = New System.Drawing.Size(1248, 601)
        Me.SplitContainer2.SplitterDistance = 192
        Me.SplitContainer2.TabIndex = 7
        '
        'TreeGouJian
        '
        Me.TreeGouJian.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeGouJian.Location = New System.Drawing.Point(0, 0)
        Me.TreeGouJian.Name = "TreeGouJian"
        Me.TreeGouJian.Size = New System.Drawing.Size(188, 597)
        Me.TreeGouJian.TabIndex = 1
        '
        'TreeGJFormula
        '
        Me.TreeGJFormula.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreeGJFormula.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn7, Me.TreeListColumn8, Me.TreeListColumn9, Me.TreeListColumn10, Me.TreeListColumn11, Me.TreeListColumn6, Me.TreeListColumn12})
        Me.TreeGJFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeGJFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeGJFormula.Location = New System.Drawing.Point(0, 0)
        Me.TreeGJFormula.Name = "TreeGJFormula"
        Me.TreeGJFormula.OptionsView.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        Me.TreeGJFormula.Size = New System.Drawing.Size(1048, 597)
        Me.TreeGJFormula.TabIndex = 1
        Me.TreeGJFormula.TreeLevelWidth = 12
        '
        'TreeListColumn7
        '
        Me.TreeListColumn7.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn7.Caption = "序号"
        Me.TreeListColumn7.FieldName = "序号"
        Me.TreeListColumn7.Name = "TreeListColumn7"
        Me.TreeListColumn7.OptionsColumn.AllowEdit = False
        Me.TreeListColumn7.OptionsColumn.AllowSort = False
        Me.TreeListColumn7.OptionsColumn.FixedWidth = True
        Me.TreeListColumn7.OptionsColumn.ReadOnly = True
        Me.TreeListColumn7.Visible = True
        Me.TreeListColumn7.VisibleIndex = 0
        Me.TreeListColumn7.Width = 45
        '
        'TreeListColumn8
        '
        Me.TreeListColumn8.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn8.Caption = "性能检查公式"
        Me.TreeListColumn8.FieldName = "性能检查公式"
        Me.TreeListColumn8.Name = "TreeListColumn8"
        Me.TreeListColumn8.OptionsColumn.AllowEdit = False
        Me.TreeListColumn8.OptionsColumn.AllowSort = False
        Me.TreeListColumn8.OptionsColumn.FixedWidth = True
        Me.TreeListColumn8.OptionsColumn.ReadOnly = True
        Me.TreeListColumn8.Visible = True
        Me.TreeListColumn8.VisibleIndex = 1
        Me.TreeListColumn8.Width = 373
        '
        'TreeListColumn9
        '
        Me.TreeListColumn9.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn9.Caption = "符号"
        Me.TreeListColumn9.FieldName = "符号"
        Me.TreeListColumn9.Name = "TreeListColumn9"
        Me.TreeListColumn9.OptionsColumn.AllowEdit = False
        Me.TreeListColumn9.OptionsColumn.AllowSort = False
        Me.TreeListColumn9.OptionsColumn.FixedWidth = True
        Me.TreeListColumn9.OptionsColumn.ReadOnly = True
        Me.TreeListColumn9.Visible = True
        Me.TreeListColumn9.VisibleIndex = 2
        Me.TreeListColumn9.Width = 62
        '
        'TreeListColumn10
        '
        Me.TreeListColumn10.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn10.Caption = "数值"
        Me.TreeListColumn10.FieldName = "数值"
        Me.TreeListColumn10.Name = "TreeListColumn10"
        Me.TreeListColumn10.OptionsColumn.AllowEdit = False
        Me.TreeListColumn10.OptionsColumn.AllowSort = False
        Me.TreeListColumn10.OptionsColumn.FixedWidth = True
        Me.TreeListColumn10.OptionsColumn.ReadOnly = True
        Me.TreeListColumn10.Visible = True
        Me.TreeListColumn10.VisibleIndex = 3
        Me.TreeListColumn10.Width = 60
        '
        'TreeListColumn11
        '
        Me.TreeListColumn11.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn11.Caption = "公式及说明"
        Me.TreeListColumn11.FieldName = "公式及说明"
        Me.TreeListColumn11.Name = "TreeListColumn11"
        Me.TreeListColumn11.OptionsColumn.AllowEdit = False
        Me.TreeListColumn11.OptionsColumn.AllowSort = False
        Me.TreeListColumn11.OptionsColumn.ReadOnly = True
        Me.TreeListColumn11.Visible = True
        Me.TreeListColumn11.VisibleIndex = 4
        Me.TreeListColumn11.Width = 440
        '
        'TreeListColumn6
        '
        Me.TreeListColumn6.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn6.Caption = "计算结果"
        Me.TreeListColumn6.FieldName = "计算结果"
        Me.TreeListColumn6.Name = "TreeListColumn6"
        '
        'TreeListColumn12
        '
        Me.TreeListColumn12.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn12.Caption = "备注"
        Me.TreeListColumn12.FieldName = "备注"
        Me.TreeListColumn12.Name = "TreeListColumn12"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TreeQdDeResult)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1254, 607)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "梁柱墙结果表"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TreeQdDeResult
        '
        Me.TreeQdDeResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn34, Me.TreeListColumn35, Me.TreeListColumn36, Me.TreeListColumn114, Me.TreeListColumn37, Me.TreeListColumn38, Me.TreeListColumn99, Me.TreeListColumn100})
        Me.TreeQdDeResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeQdDeResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeQdDeResult.Location = New System.Drawing.Point(0, 0)
        Me.TreeQdDeResult.Name = "TreeQdDeResult"
        Me.TreeQdDeResult.Size = New System.Drawing.Size(1254, 607)
        Me.TreeQdDeResult.TabIndex = 6
        '
        'TreeListColumn34
        '
        Me.TreeListColumn34.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn34.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn34.Caption = "序号"
        Me.TreeListColumn34.FieldName = "序号"
        Me.TreeListColumn34.Name = "TreeListColumn34"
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
        Me.TreeListColumn35.Caption = "构件"
        Me.TreeListColumn35.FieldName = "构件"
        Me.TreeListColumn35.Name = "TreeListColumn35"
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
        Me.TreeListColumn36.Caption = "校核内容"
        Me.TreeListColumn36.FieldName = "校核内容"
        Me.TreeListColumn36.Name = "TreeListColumn36"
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
        Me.TreeListColumn114.Caption = "分类"
        Me.TreeListColumn114.FieldName = "分类"
        Me.TreeListColumn114.Name = "TreeListColumn114"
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
        Me.TreeListColumn37.Caption = "符号"
        Me.TreeListColumn37.FieldName = "符号"
        Me.TreeListColumn37.Name = "TreeListColumn37"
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
        Me.TreeListColumn38.Caption = "数值"
        Me.TreeListColumn38.FieldName = "数值"
        Me.TreeListColumn38.Name = "TreeListColumn38"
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
        Me.TreeListColumn99.Caption = "结果最小值"
        Me.TreeListColumn99.FieldName = "结果最小值"
        Me.TreeListColumn99.Name = "TreeListColumn99"
        '
        'TreeListColumn100
        '
        Me.TreeListColumn100.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn100.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn100.Caption = "备注"
        Me.TreeListColumn100.FieldName = "备注"
        Me.TreeListColumn100.Name = "TreeListColumn100"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1254, 607)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "砖墙计算"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.Treezdy)
        Me.SplitContainer3.Panel1MinSize = 1
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.TreezdyFormula)
        Me.SplitContainer3.Size = New System.Drawing.Size(1248, 601)
        Me.SplitContainer3.SplitterDistance = 195
        Me.SplitContainer3.TabIndex = 7
        '
        'Treezdy
        '
        Me.Treezdy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Treezdy.Location = New System.Drawing.Point(0, 0)
        Me.Treezdy.Name = "Treezdy"
        Me.Treezdy.Size = New System.Drawing.Size(191, 597)
        Me.Treezdy.TabIndex = 0
        '
        'TreezdyFormula
        '
        Me.TreezdyFormula.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreezdyFormula.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3, Me.TreeListColumn4, Me.TreeListColumn5, Me.TreeListColumn13, Me.TreeListColumn14})
        Me.TreezdyFormula.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreezdyFormula.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreezdyFormula.Location = New System.Drawing.Point(0, 0)
        Me.TreezdyFormula.Name = "TreezdyFormula"
        Me.TreezdyFormula.OptionsView.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        Me.TreezdyFormula.Size = New System.Drawing.Size(1045, 597)
        Me.TreezdyFormula.TabIndex = 0
        Me.TreezdyFormula.TreeLevelWidth = 12
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = "序号"
        Me.TreeListColumn1.FieldName = "序号"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.FixedWidth = True
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 40
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.Caption = "性能检查公式"
        Me.TreeListColumn2.FieldName = "性能检查公式"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.FixedWidth = True
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 399
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.Caption = "符号"
        Me.TreeListColumn3.FieldName = "符号"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.FixedWidth = True
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 2
        Me.TreeListColumn3.Width = 60
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.Caption = "数值"
        Me.TreeListColumn4.FieldName = "数值"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn4.OptionsColumn.AllowEdit = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.FixedWidth = True
        Me.TreeListColumn4.OptionsColumn.ReadOnly = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 3
        Me.TreeListColumn4.Width = 69
        '
        'TreeListColumn5
        '
        Me.TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.Caption = "公式及说明"
        Me.TreeListColumn5.FieldName = "公式及说明"
        Me.TreeListColumn5.Name = "TreeListColumn5"
        Me.TreeListColumn5.OptionsColumn.AllowEdit = False
        Me.TreeListColumn5.OptionsColumn.AllowSort = False
        Me.TreeListColumn5.OptionsColumn.ReadOnly = True
        Me.TreeListColumn5.Visible = True
        Me.TreeListColumn5.VisibleIndex = 4
        Me.TreeListColumn5.Width = 409
        '
        'TreeListColumn13
        '
        Me.TreeListColumn13.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn13.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn13.Caption = "计算结果"
        Me.TreeListColumn13.FieldName = "计算结果"
        Me.TreeListColumn13.Name = "TreeListColumn13"
        '
        'TreeListColumn14
        '
        Me.TreeListColumn14.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn14.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn14.Caption = "备注"
        Me.TreeListColumn14.FieldName = "备注"
        Me.TreeListColumn14.Name = "TreeListColumn14"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TreegclswlResult)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1254, 607)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "构架计算(结果表)"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TreegclswlResult
        '
        Me.TreegclswlResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn118, Me.TreeListColumn119, Me.TreeListColumn120, Me.TreeListColumn121, Me.TreeListColumn122, Me.TreeListColumn123, Me.TreeListColumn124, Me.TreeListColumn125})
        Me.TreegclswlResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreegclswlResult.Location = New System.Drawing.Point(0, 0)
        Me.TreegclswlResult.Name = "TreegclswlResult"
        Me.TreegclswlResult.Size = New System.Drawing.Size(1254, 607)
        Me.TreegclswlResult.TabIndex = 8
        '
        'TreeListColumn118
        '
        Me.TreeListColumn118.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn118.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn118.Caption = "序号"
        Me.TreeListColumn118.FieldName = "序号"
        Me.TreeListColumn118.Name = "TreeListColumn118"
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
        Me.TreeListColumn119.Caption = "构件"
        Me.TreeListColumn119.FieldName = "构件"
        Me.TreeListColumn119.Name = "TreeListColumn119"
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
        Me.TreeListColumn120.Caption = "校核内容"
        Me.TreeListColumn120.FieldName = "校核内容"
        Me.TreeListColumn120.Name = "TreeListColumn120"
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
        Me.TreeListColumn121.Caption = "分类"
        Me.TreeListColumn121.FieldName = "分类"
        Me.TreeListColumn121.Name = "TreeListColumn121"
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
        Me.TreeListColumn122.Caption = "符号"
        Me.TreeListColumn122.FieldName = "符号"
        Me.TreeListColumn122.Name = "TreeListColumn122"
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
        Me.TreeListColumn123.Caption = "数值"
        Me.TreeListColumn123.FieldName = "数值"
        Me.TreeListColumn123.Name = "TreeListColumn123"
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
        Me.TreeListColumn124.Caption = "结果最小值"
        Me.TreeListColumn124.FieldName = "结果最小值"
        Me.TreeListColumn124.Name = "TreeListColumn124"
        '
        'TreeListColumn125
        '
        Me.TreeListColumn125.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn125.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn125.Caption = "备注"
        Me.TreeListColumn125.FieldName = "备注"
        Me.TreeListColumn125.Name = "TreeListColumn125"
        '
        'SomeComputeResultForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1262, 672)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "SomeComputeResultForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "节点计算"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabQDItem.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.TreeGJFormula, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.TreeQdDeResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.TreezdyFormula, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.TreegclswlResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub


End Class
