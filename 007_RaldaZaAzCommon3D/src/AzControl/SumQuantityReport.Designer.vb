Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SumQuantityReport
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gcSumQuantity = New DevExpress.XtraGrid.GridControl()
        Me.cmsSumQuantity = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsrMnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuLocatePhysical = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuRefreshSort = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuExpandGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsrMnuCollapseGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsrMnuDynamicTip = New System.Windows.Forms.ToolStripMenuItem()
        Me.gvwSumQuantity = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcComponentName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcComputeItemName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcQuantity = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcUnit = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcComponentType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcSystemType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcFormula = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.rimeFormula = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.gdcCategory = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tipRow = New DevExpress.Utils.ToolTipController(Me.components)
        Me.tsSumReport = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtSumSearch = New System.Windows.Forms.ToolStripTextBox()
        Me.tsrLblTip = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSumRowCount = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        CType(Me.gcSumQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsSumQuantity.SuspendLayout()
        CType(Me.gvwSumQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rimeFormula, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsSumReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'gcSumQuantity
        '
        Me.gcSumQuantity.ContextMenuStrip = Me.cmsSumQuantity
        Me.gcSumQuantity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcSumQuantity.Location = New System.Drawing.Point(0, 0)
        Me.gcSumQuantity.MainView = Me.gvwSumQuantity
        Me.gcSumQuantity.Margin = New System.Windows.Forms.Padding(0)
        Me.gcSumQuantity.Name = "gcSumQuantity"
        Me.gcSumQuantity.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.rimeFormula})
        Me.gcSumQuantity.Size = New System.Drawing.Size(1039, 424)
        Me.gcSumQuantity.TabIndex = 0
        Me.gcSumQuantity.ToolTipController = Me.tipRow
        Me.gcSumQuantity.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwSumQuantity})
        '
        'cmsSumQuantity
        '
        Me.cmsSumQuantity.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cmsSumQuantity.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsrMnuCopy, Me.ToolStripSeparator3, Me.tsrMnuLocatePhysical, Me.ToolStripSeparator1, Me.tsrMnuRefreshSort, Me.ToolStripSeparator2, Me.tsrMnuExpandGroup, Me.tsrMnuCollapseGroup, Me.ToolStripMenuItem1, Me.tsrMnuDynamicTip})
        Me.cmsSumQuantity.Name = "cmsSumQuantity"
        Me.cmsSumQuantity.Size = New System.Drawing.Size(142, 160)
        '
        'tsrMnuCopy
        '
        Me.tsrMnuCopy.Name = "tsrMnuCopy"
        Me.tsrMnuCopy.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuCopy.Text = "复制至Excel"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(138, 6)
        '
        'tsrMnuLocatePhysical
        '
        Me.tsrMnuLocatePhysical.Name = "tsrMnuLocatePhysical"
        Me.tsrMnuLocatePhysical.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuLocatePhysical.Text = "反查实物量"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'tsrMnuRefreshSort
        '
        Me.tsrMnuRefreshSort.Name = "tsrMnuRefreshSort"
        Me.tsrMnuRefreshSort.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuRefreshSort.Text = "刷新排序"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(138, 6)
        '
        'tsrMnuExpandGroup
        '
        Me.tsrMnuExpandGroup.Name = "tsrMnuExpandGroup"
        Me.tsrMnuExpandGroup.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuExpandGroup.Text = "展开分组"
        '
        'tsrMnuCollapseGroup
        '
        Me.tsrMnuCollapseGroup.Name = "tsrMnuCollapseGroup"
        Me.tsrMnuCollapseGroup.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuCollapseGroup.Text = "收缩分组"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(138, 6)
        '
        'tsrMnuDynamicTip
        '
        Me.tsrMnuDynamicTip.Checked = True
        Me.tsrMnuDynamicTip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsrMnuDynamicTip.Name = "tsrMnuDynamicTip"
        Me.tsrMnuDynamicTip.Size = New System.Drawing.Size(141, 22)
        Me.tsrMnuDynamicTip.Text = "构件属性"
        '
        'gvwSumQuantity
        '
        Me.gvwSumQuantity.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcComponentName, Me.gdcComputeItemName, Me.gdcQuantity, Me.gdcUnit, Me.gdcComponentType, Me.gdcSystemType, Me.gdcFormula, Me.gdcCategory})
        Me.gvwSumQuantity.GridControl = Me.gcSumQuantity
        Me.gvwSumQuantity.GroupCount = 1
        Me.gvwSumQuantity.GroupPanelText = "拖动""单位""、""类型""、""类别""列至此，可进行分组"
        Me.gvwSumQuantity.IndicatorWidth = 45
        Me.gvwSumQuantity.Name = "gvwSumQuantity"
        Me.gvwSumQuantity.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        Me.gvwSumQuantity.OptionsClipboard.CopyColumnHeaders = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvwSumQuantity.OptionsMenu.EnableColumnMenu = False
        Me.gvwSumQuantity.OptionsSelection.MultiSelect = True
        Me.gvwSumQuantity.OptionsView.RowAutoHeight = True
        Me.gvwSumQuantity.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcComponentType, DevExpress.Data.ColumnSortOrder.Descending)})
        '
        'gdcComponentName
        '
        Me.gdcComponentName.Caption = "构件名称"
        Me.gdcComponentName.FieldName = "Name"
        Me.gdcComponentName.Name = "gdcComponentName"
        Me.gdcComponentName.OptionsColumn.ReadOnly = True
        Me.gdcComponentName.OptionsFilter.AllowAutoFilter = False
        Me.gdcComponentName.OptionsFilter.AllowFilter = False
        Me.gdcComponentName.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Name", "{0}")})
        Me.gdcComponentName.Visible = True
        Me.gdcComponentName.VisibleIndex = 0
        Me.gdcComponentName.Width = 144
        '
        'gdcComputeItemName
        '
        Me.gdcComputeItemName.Caption = "计算项目"
        Me.gdcComputeItemName.FieldName = "ComputeItemName"
        Me.gdcComputeItemName.Name = "gdcComputeItemName"
        Me.gdcComputeItemName.Visible = True
        Me.gdcComputeItemName.VisibleIndex = 1
        Me.gdcComputeItemName.Width = 120
        '
        'gdcQuantity
        '
        Me.gdcQuantity.Caption = "工程量"
        Me.gdcQuantity.FieldName = "Quantity"
        Me.gdcQuantity.Name = "gdcQuantity"
        Me.gdcQuantity.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcQuantity.OptionsColumn.ReadOnly = True
        Me.gdcQuantity.OptionsFilter.AllowAutoFilter = False
        Me.gdcQuantity.OptionsFilter.AllowFilter = False
        Me.gdcQuantity.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Quantity", "{0:0.##}")})
        Me.gdcQuantity.Visible = True
        Me.gdcQuantity.VisibleIndex = 2
        Me.gdcQuantity.Width = 70
        '
        'gdcUnit
        '
        Me.gdcUnit.Caption = "单位"
        Me.gdcUnit.FieldName = "Unit"
        Me.gdcUnit.Name = "gdcUnit"
        Me.gdcUnit.OptionsColumn.ReadOnly = True
        Me.gdcUnit.OptionsFilter.AllowFilter = False
        Me.gdcUnit.Visible = True
        Me.gdcUnit.VisibleIndex = 3
        Me.gdcUnit.Width = 45
        '
        'gdcComponentType
        '
        Me.gdcComponentType.Caption = "类型"
        Me.gdcComponentType.FieldName = "ComponentType"
        Me.gdcComponentType.Name = "gdcComponentType"
        Me.gdcComponentType.OptionsColumn.AllowEdit = False
        Me.gdcComponentType.OptionsColumn.ReadOnly = True
        Me.gdcComponentType.OptionsFilter.AllowFilter = False
        Me.gdcComponentType.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcComponentType.Visible = True
        Me.gdcComponentType.VisibleIndex = 4
        Me.gdcComponentType.Width = 43
        '
        'gdcSystemType
        '
        Me.gdcSystemType.Caption = "系统类型"
        Me.gdcSystemType.FieldName = "SystemType"
        Me.gdcSystemType.Name = "gdcSystemType"
        Me.gdcSystemType.OptionsFilter.AllowAutoFilter = False
        Me.gdcSystemType.OptionsFilter.AllowFilter = False
        Me.gdcSystemType.Visible = True
        Me.gdcSystemType.VisibleIndex = 4
        Me.gdcSystemType.Width = 70
        '
        'gdcFormula
        '
        Me.gdcFormula.Caption = "计算式"
        Me.gdcFormula.ColumnEdit = Me.rimeFormula
        Me.gdcFormula.FieldName = "Formula"
        Me.gdcFormula.Name = "gdcFormula"
        Me.gdcFormula.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcFormula.OptionsColumn.ReadOnly = True
        Me.gdcFormula.OptionsFilter.AllowAutoFilter = False
        Me.gdcFormula.OptionsFilter.AllowFilter = False
        Me.gdcFormula.Visible = True
        Me.gdcFormula.VisibleIndex = 5
        Me.gdcFormula.Width = 527
        '
        'rimeFormula
        '
        Me.rimeFormula.Name = "rimeFormula"
        '
        'gdcCategory
        '
        Me.gdcCategory.Caption = "类别"
        Me.gdcCategory.FieldName = "Category"
        Me.gdcCategory.Name = "gdcCategory"
        Me.gdcCategory.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        '
        'tsSumReport
        '
        Me.tsSumReport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsSumReport.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsSumReport.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsSumReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtSumSearch, Me.tsrLblTip, Me.lblSumRowCount, Me.ToolStripLabel2})
        Me.tsSumReport.Location = New System.Drawing.Point(0, 424)
        Me.tsSumReport.Name = "tsSumReport"
        Me.tsSumReport.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.tsSumReport.Size = New System.Drawing.Size(1039, 26)
        Me.tsSumReport.TabIndex = 1
        Me.tsSumReport.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(44, 23)
        Me.ToolStripLabel1.Text = "查找："
        '
        'txtSumSearch
        '
        Me.txtSumSearch.AutoSize = False
        Me.txtSumSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSumSearch.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!)
        Me.txtSumSearch.Name = "txtSumSearch"
        Me.txtSumSearch.Size = New System.Drawing.Size(100, 23)
        '
        'tsrLblTip
        '
        Me.tsrLblTip.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsrLblTip.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.tsrLblTip.Margin = New System.Windows.Forms.Padding(5, 3, 5, 2)
        Me.tsrLblTip.Name = "tsrLblTip"
        Me.tsrLblTip.Size = New System.Drawing.Size(60, 21)
        Me.tsrLblTip.Text = "构件属性"
        '
        'lblSumRowCount
        '
        Me.lblSumRowCount.ForeColor = System.Drawing.Color.Blue
        Me.lblSumRowCount.Margin = New System.Windows.Forms.Padding(0, 1, 10, 2)
        Me.lblSumRowCount.Name = "lblSumRowCount"
        Me.lblSumRowCount.Size = New System.Drawing.Size(126, 23)
        Me.lblSumRowCount.Text = "行数：0        合计：0"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(533, 23)
        Me.ToolStripLabel2.Text = "提示：使用Ctrl键和Shift键可进行连续多行选择，使用右键菜单【刷新排序】可按照类别重新排序。"
        '
        'SumQuantityReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gcSumQuantity)
        Me.Controls.Add(Me.tsSumReport)
        Me.Name = "SumQuantityReport"
        Me.Size = New System.Drawing.Size(1039, 450)
        CType(Me.gcSumQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsSumQuantity.ResumeLayout(False)
        CType(Me.gvwSumQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rimeFormula, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsSumReport.ResumeLayout(False)
        Me.tsSumReport.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gcSumQuantity As DevExpress.XtraGrid.GridControl
    Friend WithEvents gdcComponentName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcQuantity As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcUnit As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcComponentType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcFormula As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cmsSumQuantity As ContextMenuStrip
    Friend WithEvents tsrMnuExpandGroup As ToolStripMenuItem
    Friend WithEvents tsrMnuCollapseGroup As ToolStripMenuItem
    Friend WithEvents rimeFormula As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents tsSumReport As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents txtSumSearch As ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents tsrLblTip As ToolStripStatusLabel
    Friend WithEvents lblSumRowCount As ToolStripLabel
    Friend WithEvents tsrMnuLocatePhysical As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents tsrMnuRefreshSort As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents gdcCategory As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents tipRow As DevExpress.Utils.ToolTipController
    Friend WithEvents tsrMnuCopy As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents gdcSystemType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents tsrMnuDynamicTip As ToolStripMenuItem
    Friend WithEvents gdcComputeItemName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gvwSumQuantity As DevExpress.XtraGrid.Views.Grid.GridView
End Class
End Namespace
