<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlumbingSystemEdit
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
        Me.ricmbMaterial = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ricmbJunctionType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.richkDelete = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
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
        Me.riCboxSystemType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.treeSystem = New RaldaZa.AzCommon3D.SystemListControl()
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyCircuit = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.sbtnBulkEditing = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnUpdateAttribute = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.ricmbMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricmbJunctionType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.richkDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.gvSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboxSystemType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ricmbMaterial
        '
        Me.ricmbMaterial.AutoHeight = False
        Me.ricmbMaterial.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbMaterial.Items.AddRange(New Object() {"铜管", "铝管", "不锈钢管", "镀锌钢管", "球墨铸铁管", "钢塑复合管", "钢骨架塑料复合管"})
        Me.ricmbMaterial.Name = "ricmbMaterial"
        '
        'ricmbJunctionType
        '
        Me.ricmbJunctionType.AutoHeight = False
        Me.ricmbJunctionType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricmbJunctionType.Items.AddRange(New Object() {"焊接", "螺纹连接", "企口连接", "热熔连接", "钢塑过渡旋接", "法兰连接", "O型橡胶", "卡箍连接", "环压连接"})
        Me.ricmbJunctionType.Name = "ricmbJunctionType"
        '
        'richkDelete
        '
        Me.richkDelete.AutoHeight = False
        Me.richkDelete.Name = "richkDelete"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(4, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "新建回路"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(88, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "删除回路"
        '
        'gcSystem
        '
        Me.gcSystem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gcSystem.ContextMenuStrip = Me.ContextMenuStrip1
        Me.gcSystem.Location = New System.Drawing.Point(0, 0)
        Me.gcSystem.MainView = Me.gvSystem
        Me.gcSystem.Name = "gcSystem"
        Me.gcSystem.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riCboxSystemType, Me.riCmbSpecialityType})
        Me.gcSystem.Size = New System.Drawing.Size(807, 365)
        Me.gcSystem.TabIndex = 10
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
        Me.新建回路ToolStripMenuItem.Text = "新建回路"
        '
        '删除回路ToolStripMenuItem
        '
        Me.删除回路ToolStripMenuItem.Name = "删除回路ToolStripMenuItem"
        Me.删除回路ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.删除回路ToolStripMenuItem.Text = "删除回路"
        '
        '复制回路ToolStripMenuItem
        '
        Me.复制回路ToolStripMenuItem.Name = "复制回路ToolStripMenuItem"
        Me.复制回路ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.复制回路ToolStripMenuItem.Text = "复制回路"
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
        Me.gvSystem.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn11, Me.GridColumn12})
        Me.gvSystem.GridControl = Me.gcSystem
        Me.gvSystem.Name = "gvSystem"
        Me.gvSystem.OptionsSelection.MultiSelect = True
        Me.gvSystem.OptionsView.ShowGroupPanel = False
        Me.gvSystem.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "ID"
        Me.GridColumn1.FieldName = "ID"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn2.Caption = "系统名称"
        Me.GridColumn2.FieldName = "Name"
        Me.GridColumn2.Name = "GridColumn3"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn3.Caption = "专业类型"
        Me.GridColumn3.ColumnEdit = Me.riCmbSpecialityType
        Me.GridColumn3.FieldName = "SpecialityType"
        Me.GridColumn3.Name = "GridColumn4"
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
        Me.GridColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn4.Caption = "系统类型"
        Me.GridColumn4.ColumnEdit = Me.riCboxSystemType
        Me.GridColumn4.FieldName = "SystemType"
        Me.GridColumn4.Name = "GridColumn5"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'riCboxSystemType
        '
        Me.riCboxSystemType.AutoHeight = False
        Me.riCboxSystemType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboxSystemType.Name = "riCboxSystemType"
        Me.riCboxSystemType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridColumn5
        '
        Me.GridColumn5.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn5.Caption = "管道材质"
        Me.GridColumn5.ColumnEdit = Me.ricmbMaterial
        Me.GridColumn5.FieldName = "Material"
        Me.GridColumn5.Name = "GridColumn6"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'GridColumn6
        '
        Me.GridColumn6.AppearanceCell.Options.UseTextOptions = True
        Me.GridColumn6.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn6.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn6.Caption = "连接方式"
        Me.GridColumn6.ColumnEdit = Me.ricmbJunctionType
        Me.GridColumn6.FieldName = "JunctionType"
        Me.GridColumn6.Name = "GridColumn7"
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 5
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "删除"
        Me.GridColumn11.ColumnEdit = Me.richkDelete
        Me.GridColumn11.FieldName = "IsDelete"
        Me.GridColumn11.Name = "GridColumn16"
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 6
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "父ID"
        Me.GridColumn12.FieldName = "ParentID"
        Me.GridColumn12.Name = "GridColumn18"
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 7
        '
        'treeSystem
        '
        Me.treeSystem.ActiveSystem = Nothing
        Me.treeSystem.AutoCreateSystem = False
        Me.treeSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeSystem.Location = New System.Drawing.Point(0, 0)
        Me.treeSystem.MultipleSelect = True
        Me.treeSystem.Name = "treeSystem"
        Me.treeSystem.ShowAddSystemMenu = False
        Me.treeSystem.Size = New System.Drawing.Size(145, 403)
        Me.treeSystem.SystemManager = Nothing
        Me.treeSystem.TabIndex = 11
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(261, 3)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveUp.TabIndex = 15
        Me.btnMoveUp.Text = "上移"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(353, 3)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveDown.TabIndex = 16
        Me.btnMoveDown.Text = "下移"
        '
        'btnCopyCircuit
        '
        Me.btnCopyCircuit.Location = New System.Drawing.Point(169, 3)
        Me.btnCopyCircuit.Name = "btnCopyCircuit"
        Me.btnCopyCircuit.Size = New System.Drawing.Size(86, 23)
        Me.btnCopyCircuit.TabIndex = 14
        Me.btnCopyCircuit.Text = "复制回路"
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gcSystem)
        Me.SplitContainer1.Size = New System.Drawing.Size(949, 403)
        Me.SplitContainer1.SplitterDistance = 145
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.sbtnBulkEditing)
        Me.Panel1.Controls.Add(Me.sbtnUpdateAttribute)
        Me.Panel1.Controls.Add(Me.btnMoveDown)
        Me.Panel1.Controls.Add(Me.btnDelete)
        Me.Panel1.Controls.Add(Me.btnMoveUp)
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.btnCopyCircuit)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 368)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(802, 35)
        Me.Panel1.TabIndex = 5
        '
        'sbtnBulkEditing
        '
        Me.sbtnBulkEditing.Location = New System.Drawing.Point(526, 3)
        Me.sbtnBulkEditing.Name = "sbtnBulkEditing"
        Me.sbtnBulkEditing.Size = New System.Drawing.Size(75, 23)
        Me.sbtnBulkEditing.TabIndex = 18
        Me.sbtnBulkEditing.Text = "批量编辑"
        '
        'sbtnUpdateAttribute
        '
        Me.sbtnUpdateAttribute.Location = New System.Drawing.Point(445, 3)
        Me.sbtnUpdateAttribute.Name = "sbtnUpdateAttribute"
        Me.sbtnUpdateAttribute.Size = New System.Drawing.Size(75, 23)
        Me.sbtnUpdateAttribute.TabIndex = 17
        Me.sbtnUpdateAttribute.Text = "更新属性"
        '
        'PlumbingSystemEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "PlumbingSystemEdit"
        Me.Size = New System.Drawing.Size(949, 403)
        CType(Me.ricmbMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricmbJunctionType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.richkDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcSystem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.gvSystem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboxSystemType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcSystem As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvSystem As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents treeSystem As RaldaZa.AzCommon3D.SystemListControl
    Private WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnCopyCircuit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ricmbMaterial As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ricmbJunctionType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents richkDelete As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents riCboxSystemType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents riCmbSpecialityType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新建回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sbtnUpdateAttribute As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnBulkEditing As DevExpress.XtraEditors.SimpleButton
End Class
