<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HvacSystemEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.gcSystem = New DevExpress.XtraGrid.GridControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新建回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.上移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.下移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gvSystem = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCmbSpecialityType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCboSystemType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricmbMaterial = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricmbCategory = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcIsPaint = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.richkDelete = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.richkHanger = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.richkPaint = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.richkInsulation = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ricmboxPressureLevel = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnCopyCircuit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.treeSystem = New RaldaZa.AzCommon3D.SystemListControl()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.sbtnBulkEditing = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnUpdateAttribute = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gcSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.gvSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboSystemType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richkDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richkHanger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richkPaint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richkInsulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmboxPressureLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(86, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "删除"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(5, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "新增"
        '
        'gcSystem
        '
        Me.gcSystem.ContextMenuStrip = Me.ContextMenuStrip1
        Me.gcSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcSystem.Location = New System.Drawing.Point(0, 0)
        Me.gcSystem.MainView = Me.gvSystem
        Me.gcSystem.Name = "gcSystem"
        Me.gcSystem.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ricmbCategory, Me.ricmbMaterial, Me.richkHanger, Me.richkPaint, Me.richkInsulation, Me.richkDelete, Me.ricmboxPressureLevel, Me.riCboSystemType, Me.riCmbSpecialityType})
        Me.gcSystem.Size = New System.Drawing.Size(802, 370)
        Me.gcSystem.TabIndex = 9
        Me.gcSystem.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvSystem})
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新建回路ToolStripMenuItem, Me.删除回路ToolStripMenuItem, Me.复制回路ToolStripMenuItem, Me.上移ToolStripMenuItem, Me.下移ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(100, 114)
        '
        '新建回路ToolStripMenuItem
        '
        Me.新建回路ToolStripMenuItem.Name = "新建回路ToolStripMenuItem"
        Me.新建回路ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.新建回路ToolStripMenuItem.Text = "新增"
        '
        '删除回路ToolStripMenuItem
        '
        Me.删除回路ToolStripMenuItem.Name = "删除回路ToolStripMenuItem"
        Me.删除回路ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.删除回路ToolStripMenuItem.Text = "删除"
        '
        '复制回路ToolStripMenuItem
        '
        Me.复制回路ToolStripMenuItem.Name = "复制回路ToolStripMenuItem"
        Me.复制回路ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.复制回路ToolStripMenuItem.Text = "复制"
        '
        '上移ToolStripMenuItem
        '
        Me.上移ToolStripMenuItem.Name = "上移ToolStripMenuItem"
        Me.上移ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.上移ToolStripMenuItem.Text = "上移"
        '
        '下移ToolStripMenuItem
        '
        Me.下移ToolStripMenuItem.Name = "下移ToolStripMenuItem"
        Me.下移ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.下移ToolStripMenuItem.Text = "下移"
        '
        'gvSystem
        '
        Me.gvSystem.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.gvSystem.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gvSystem.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.gdcIsPaint, Me.GridColumn10, Me.GridColumn7, Me.GridColumn8, Me.GridColumn11, Me.GridColumn12})
        Me.gvSystem.GridControl = Me.gcSystem
        Me.gvSystem.Name = "gvSystem"
        Me.gvSystem.OptionsSelection.MultiSelect = True
        Me.gvSystem.OptionsView.ShowGroupPanel = False
        Me.gvSystem.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn1.Caption = "名称"
        Me.GridColumn1.FieldName = "名称"
        Me.GridColumn1.Name = "gcSystemID"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "编号"
        Me.GridColumn2.FieldName = "自定义编号"
        Me.GridColumn2.Name = "gcSystemCODE"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.Caption = "专业"
        Me.GridColumn3.ColumnEdit = Me.riCmbSpecialityType
        Me.GridColumn3.FieldName = "专业"
        Me.GridColumn3.Name = "专业"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'riCmbSpecialityType
        '
        Me.riCmbSpecialityType.AutoHeight = False
        Me.riCmbSpecialityType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCmbSpecialityType.Name = "riCmbSpecialityType"
        Me.riCmbSpecialityType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn4
        '
        Me.GridColumn4.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn4.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn4.Caption = "类型"
        Me.GridColumn4.ColumnEdit = Me.riCboSystemType
        Me.GridColumn4.FieldName = "系统类型"
        Me.GridColumn4.Name = "系统类型"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'riCboSystemType
        '
        Me.riCboSystemType.AutoHeight = False
        Me.riCboSystemType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboSystemType.Name = "riCboSystemType"
        Me.riCboSystemType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn5
        '
        Me.GridColumn5.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.Caption = "材质"
        Me.GridColumn5.ColumnEdit = Me.ricmbMaterial
        Me.GridColumn5.FieldName = "材质"
        Me.GridColumn5.Name = "材质"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'ricmbMaterial
        '
        Me.ricmbMaterial.AutoHeight = False
        Me.ricmbMaterial.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbMaterial.Items.AddRange(New Object() {"镀锌钢", "钢", "SMACNA联合承重型法兰连接风管", "SMACNA低压风管", "SMACNA中压风管", "SMACNA高压风管", "SMACNA口法兰连接风管", "SMACNA限制管孔最大管径", "SMACNA限高管层建筑风管"})
        Me.ricmbMaterial.Name = "ricmbMaterial"
        '
        'GridColumn6
        '
        Me.GridColumn6.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn6.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn6.Caption = "分类"
        Me.GridColumn6.ColumnEdit = Me.ricmbCategory
        Me.GridColumn6.FieldName = "分类"
        Me.GridColumn6.Name = "分类"
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 5
        '
        'ricmbCategory
        '
        Me.ricmbCategory.AutoHeight = False
        Me.ricmbCategory.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbCategory.Items.AddRange(New Object() {"新风系统", "排风系统", "排烟/补风系统", "送风系统", "消防系统"})
        Me.ricmbCategory.Name = "ricmbCategory"
        Me.ricmbCategory.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcIsPaint
        '
        Me.gdcIsPaint.AppearanceCell.Options.UseTextOptions = True
        Me.gdcIsPaint.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcIsPaint.Caption = "是否刷漆"
        Me.gdcIsPaint.FieldName = "IsPaint"
        Me.gdcIsPaint.Name = "gdcIsPaint"
        Me.gdcIsPaint.Visible = True
        Me.gdcIsPaint.VisibleIndex = 6
        '
        'GridColumn10
        '
        Me.GridColumn10.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn10.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn10.Caption = "是否保温"
        Me.GridColumn10.FieldName = "IsInsulate"
        Me.GridColumn10.Name = "gdcIsInsulate"
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 7
        '
        'GridColumn7
        '
        Me.GridColumn7.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn7.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn7.Caption = "是否创建桥架"
        Me.GridColumn7.FieldName = "IsCreateCableTray"
        Me.GridColumn7.Name = "GridColumn7"
        '
        'GridColumn8
        '
        Me.GridColumn8.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn8.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn8.Caption = "桥架内放置孔数"
        Me.GridColumn8.FieldName = "CableHoleNum"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 8
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "管道隔板"
        Me.GridColumn11.ColumnEdit = Me.richkDelete
        Me.GridColumn11.FieldName = "PipeSpacer"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 9
        '
        'richkDelete
        '
        Me.richkDelete.AutoHeight = False
        Me.richkDelete.Name = "richkDelete"
        Me.richkDelete.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "支吊架材质"
        Me.GridColumn12.FieldName = "HangerMaterial"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 10
        '
        'richkHanger
        '
        Me.richkHanger.AutoHeight = False
        Me.richkHanger.Name = "richkHanger"
        Me.richkHanger.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'richkPaint
        '
        Me.richkPaint.AutoHeight = False
        Me.richkPaint.DisplayValueChecked = "是"
        Me.richkPaint.DisplayValueUnchecked = "否"
        Me.richkPaint.Name = "richkPaint"
        Me.richkPaint.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'richkInsulation
        '
        Me.richkInsulation.AutoHeight = False
        Me.richkInsulation.Name = "richkInsulation"
        Me.richkInsulation.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'ricmboxPressureLevel
        '
        Me.ricmboxPressureLevel.AutoHeight = False
        Me.ricmboxPressureLevel.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmboxPressureLevel.Name = "ricmboxPressureLevel"
        '
        'btnCopyCircuit
        '
        Me.btnCopyCircuit.Location = New System.Drawing.Point(166, 3)
        Me.btnCopyCircuit.Name = "btnCopyCircuit"
        Me.btnCopyCircuit.Size = New System.Drawing.Size(86, 23)
        Me.btnCopyCircuit.TabIndex = 11
        Me.btnCopyCircuit.Text = "复制"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(258, 3)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveUp.TabIndex = 12
        Me.btnMoveUp.Text = "上移"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(350, 3)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveDown.TabIndex = 13
        Me.btnMoveDown.Text = "下移"
        '
        'treeSystem
        '
        Me.treeSystem.ActiveSystem = Nothing
        Me.treeSystem.AutoCreateSystem = False
        Me.treeSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeSystem.Location = New System.Drawing.Point(0, 0)
        Me.treeSystem.Name = "treeSystem"
        Me.treeSystem.ShowAddSystemMenu = False
        Me.treeSystem.Size = New System.Drawing.Size(145, 403)
        Me.treeSystem.SystemManager = Nothing
        Me.treeSystem.TabIndex = 10
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.treeSystem)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(949, 403)
        Me.SplitContainer1.SplitterDistance = 145
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 2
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
        Me.SplitContainer2.Panel1.Controls.Add(Me.gcSystem)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.sbtnBulkEditing)
        Me.SplitContainer2.Panel2.Controls.Add(Me.sbtnUpdateAttribute)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnAdd)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnDelete)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCopyCircuit)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnMoveUp)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnMoveDown)
        Me.SplitContainer2.Size = New System.Drawing.Size(802, 403)
        Me.SplitContainer2.SplitterDistance = 370
        Me.SplitContainer2.SplitterWidth = 2
        Me.SplitContainer2.TabIndex = 14
        '
        'sbtnBulkEditing
        '
        Me.sbtnBulkEditing.Location = New System.Drawing.Point(523, 3)
        Me.sbtnBulkEditing.Name = "sbtnBulkEditing"
        Me.sbtnBulkEditing.Size = New System.Drawing.Size(75, 23)
        Me.sbtnBulkEditing.TabIndex = 19
        Me.sbtnBulkEditing.Text = "批量修改"
        '
        'sbtnUpdateAttribute
        '
        Me.sbtnUpdateAttribute.Location = New System.Drawing.Point(442, 4)
        Me.sbtnUpdateAttribute.Name = "sbtnUpdateAttribute"
        Me.sbtnUpdateAttribute.Size = New System.Drawing.Size(75, 23)
        Me.sbtnUpdateAttribute.TabIndex = 14
        Me.sbtnUpdateAttribute.Text = "修改属性"
        '
        'HvacSystemEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "HvacSystemEdit"
        Me.Size = New System.Drawing.Size(949, 403)
        CType(Me.gcSystem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.gvSystem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboSystemType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richkDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richkHanger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richkPaint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richkInsulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmboxPressureLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcSystem As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvSystem As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcIsPaint As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ricmbMaterial As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricmbCategory As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents richkHanger As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents richkPaint As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents richkInsulation As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents richkDelete As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private WithEvents btnCopyCircuit As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents treeSystem As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents ricmboxPressureLevel As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents riCboSystemType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents riCmbSpecialityType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents 新建回路ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 删除回路ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 复制回路ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 上移ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 下移ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents sbtnUpdateAttribute As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnBulkEditing As DevExpress.XtraEditors.SimpleButton
End Class
