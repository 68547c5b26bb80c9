<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElecSystemEditor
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ElecSystemEditor))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.splMain = New System.Windows.Forms.SplitContainer()
        Me.slcElectric = New RaldaZa.AzCommon3D.SystemListControl()
        Me.gcElecCircuit = New DevExpress.XtraGrid.GridControl()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新建回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制回路ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.上移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.下移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gvwElecCircuit = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcCircuitName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringModel1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringCount1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringModel2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringCount2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcPipeModel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcLoadName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcLayType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcAzSpecialityType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCmbSpecialityType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcSystemType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riCboSystemType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcWiringType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcSlackFactor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcIsUseSlack = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.pnlButton = New System.Windows.Forms.Panel()
        Me.sbtnBulkEditing = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnMoveDown = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExtractVertSystem = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExtractHorizSystem = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCreateCircuit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDeleteCircuit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopyCircuit = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        CType(Me.gcElecCircuit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.gvwElecCircuit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboSystemType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Name = "splMain"
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.slcElectric)
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.gcElecCircuit)
        Me.splMain.Panel2.Controls.Add(Me.pnlButton)
        Me.splMain.Size = New System.Drawing.Size(949, 403)
        Me.splMain.SplitterDistance = 145
        Me.splMain.SplitterWidth = 2
        Me.splMain.TabIndex = 2
        '
        'slcElectric
        '
        Me.slcElectric.ActiveSystem = Nothing
        Me.slcElectric.AutoCreateSystem = False
        Me.slcElectric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.slcElectric.Location = New System.Drawing.Point(0, 0)
        Me.slcElectric.MultipleSelect = True
        Me.slcElectric.Name = "slcElectric"
        Me.slcElectric.ShowAddSystemMenu = False
        Me.slcElectric.Size = New System.Drawing.Size(145, 403)
        Me.slcElectric.SystemManager = Nothing
        Me.slcElectric.TabIndex = 0
        '
        'gcElecCircuit
        '
        Me.gcElecCircuit.ContextMenuStrip = Me.ContextMenuStrip1
        Me.gcElecCircuit.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.RelationName = "Configurations"
        Me.gcElecCircuit.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.gcElecCircuit.Location = New System.Drawing.Point(0, 0)
        Me.gcElecCircuit.MainView = Me.gvwElecCircuit
        Me.gcElecCircuit.Name = "gcElecCircuit"
        Me.gcElecCircuit.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riCboSystemType, Me.riCmbSpecialityType})
        Me.gcElecCircuit.Size = New System.Drawing.Size(802, 368)
        Me.gcElecCircuit.TabIndex = 7
        Me.gcElecCircuit.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwElecCircuit})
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
        'gvwElecCircuit
        '
        Me.gvwElecCircuit.Appearance.EvenRow.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gvwElecCircuit.Appearance.EvenRow.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gvwElecCircuit.Appearance.EvenRow.Options.UseBorderColor = True
        Me.gvwElecCircuit.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcCircuitName, Me.gdcWiringModel1, Me.gdcWiringCount1, Me.gdcWiringModel2, Me.gdcWiringCount2, Me.gdcPipeModel, Me.gdcLoadName, Me.gdcLayType, Me.gdcAzSpecialityType, Me.gdcSystemType, Me.gdcWiringType, Me.gdcSlackFactor, Me.gdcIsUseSlack})
        Me.gvwElecCircuit.GridControl = Me.gcElecCircuit
        Me.gvwElecCircuit.Name = "gvwElecCircuit"
        Me.gvwElecCircuit.OptionsCustomization.AllowColumnMoving = False
        Me.gvwElecCircuit.OptionsCustomization.AllowFilter = False
        Me.gvwElecCircuit.OptionsCustomization.AllowGroup = False
        Me.gvwElecCircuit.OptionsCustomization.AllowSort = False
        Me.gvwElecCircuit.OptionsSelection.MultiSelect = True
        Me.gvwElecCircuit.OptionsView.ColumnHeaderAutoHeight = DevExpress.Utils.DefaultBoolean.[True]
        Me.gvwElecCircuit.OptionsView.EnableAppearanceEvenRow = True
        Me.gvwElecCircuit.OptionsView.ShowGroupExpandCollapseButtons = False
        Me.gvwElecCircuit.OptionsView.ShowGroupPanel = False
        Me.gvwElecCircuit.OptionsView.ShowIndicator = False
        '
        'gdcCircuitName
        '
        Me.gdcCircuitName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcCircuitName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCircuitName.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcCircuitName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCircuitName.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcCircuitName.Caption = "回路名称"
        Me.gdcCircuitName.FieldName = "Name"
        Me.gdcCircuitName.Name = "gdcCircuitName"
        Me.gdcCircuitName.Visible = True
        Me.gdcCircuitName.VisibleIndex = 0
        Me.gdcCircuitName.Width = 69
        '
        'gdcWiringModel1
        '
        Me.gdcWiringModel1.AppearanceCell.Options.UseTextOptions = True
        Me.gdcWiringModel1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringModel1.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcWiringModel1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringModel1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcWiringModel1.Caption = "线制类型"
        Me.gdcWiringModel1.FieldName = "WiringModel1"
        Me.gdcWiringModel1.Name = "gdcWiringModel1"
        Me.gdcWiringModel1.Visible = True
        Me.gdcWiringModel1.VisibleIndex = 1
        Me.gdcWiringModel1.Width = 87
        '
        'gdcWiringCount1
        '
        Me.gdcWiringCount1.AppearanceCell.Options.UseTextOptions = True
        Me.gdcWiringCount1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringCount1.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcWiringCount1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringCount1.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcWiringCount1.Caption = "根数1"
        Me.gdcWiringCount1.FieldName = "WiringCount1"
        Me.gdcWiringCount1.Name = "gdcWiringCount1"
        Me.gdcWiringCount1.OptionsColumn.FixedWidth = True
        Me.gdcWiringCount1.Visible = True
        Me.gdcWiringCount1.VisibleIndex = 2
        Me.gdcWiringCount1.Width = 45
        '
        'gdcWiringModel2
        '
        Me.gdcWiringModel2.AppearanceCell.Options.UseTextOptions = True
        Me.gdcWiringModel2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringModel2.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcWiringModel2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringModel2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcWiringModel2.Caption = "线制类型"
        Me.gdcWiringModel2.FieldName = "WiringModel2"
        Me.gdcWiringModel2.Name = "gdcWiringModel2"
        Me.gdcWiringModel2.Visible = True
        Me.gdcWiringModel2.VisibleIndex = 3
        Me.gdcWiringModel2.Width = 87
        '
        'gdcWiringCount2
        '
        Me.gdcWiringCount2.AppearanceCell.Options.UseTextOptions = True
        Me.gdcWiringCount2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringCount2.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcWiringCount2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringCount2.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcWiringCount2.Caption = "根数2"
        Me.gdcWiringCount2.FieldName = "WiringCount2"
        Me.gdcWiringCount2.Name = "gdcWiringCount2"
        Me.gdcWiringCount2.OptionsColumn.FixedWidth = True
        Me.gdcWiringCount2.Visible = True
        Me.gdcWiringCount2.VisibleIndex = 4
        Me.gdcWiringCount2.Width = 45
        '
        'gdcPipeModel
        '
        Me.gdcPipeModel.AppearanceCell.Options.UseTextOptions = True
        Me.gdcPipeModel.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcPipeModel.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcPipeModel.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcPipeModel.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcPipeModel.Caption = "管径/导管形式"
        Me.gdcPipeModel.FieldName = "PipeModel"
        Me.gdcPipeModel.Name = "gdcPipeModel"
        Me.gdcPipeModel.Visible = True
        Me.gdcPipeModel.VisibleIndex = 5
        Me.gdcPipeModel.Width = 58
        '
        'gdcLoadName
        '
        Me.gdcLoadName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcLoadName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcLoadName.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcLoadName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcLoadName.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcLoadName.Caption = "负载"
        Me.gdcLoadName.FieldName = "LoadName"
        Me.gdcLoadName.Name = "gdcLoadName"
        Me.gdcLoadName.Visible = True
        Me.gdcLoadName.VisibleIndex = 6
        Me.gdcLoadName.Width = 58
        '
        'gdcLayType
        '
        Me.gdcLayType.AppearanceCell.Options.UseTextOptions = True
        Me.gdcLayType.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcLayType.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcLayType.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcLayType.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcLayType.Caption = "敷设方式"
        Me.gdcLayType.FieldName = "LayType"
        Me.gdcLayType.Name = "gdcLayType"
        Me.gdcLayType.Visible = True
        Me.gdcLayType.VisibleIndex = 7
        Me.gdcLayType.Width = 65
        '
        'gdcAzSpecialityType
        '
        Me.gdcAzSpecialityType.Caption = "专业"
        Me.gdcAzSpecialityType.ColumnEdit = Me.riCmbSpecialityType
        Me.gdcAzSpecialityType.FieldName = "SpecialityType"
        Me.gdcAzSpecialityType.Name = "gdcAzSpecialityType"
        Me.gdcAzSpecialityType.OptionsColumn.FixedWidth = True
        Me.gdcAzSpecialityType.Visible = True
        Me.gdcAzSpecialityType.VisibleIndex = 8
        Me.gdcAzSpecialityType.Width = 50
        '
        'riCmbSpecialityType
        '
        Me.riCmbSpecialityType.AutoHeight = False
        Me.riCmbSpecialityType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCmbSpecialityType.Name = "riCmbSpecialityType"
        Me.riCmbSpecialityType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcSystemType
        '
        Me.gdcSystemType.AppearanceCell.Options.UseTextOptions = True
        Me.gdcSystemType.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcSystemType.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcSystemType.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcSystemType.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcSystemType.Caption = "设备类型"
        Me.gdcSystemType.ColumnEdit = Me.riCboSystemType
        Me.gdcSystemType.FieldName = "SystemType"
        Me.gdcSystemType.Name = "gdcSystemType"
        Me.gdcSystemType.OptionsColumn.FixedWidth = True
        Me.gdcSystemType.Visible = True
        Me.gdcSystemType.VisibleIndex = 9
        Me.gdcSystemType.Width = 74
        '
        'riCboSystemType
        '
        Me.riCboSystemType.AutoHeight = False
        Me.riCboSystemType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboSystemType.Name = "riCboSystemType"
        Me.riCboSystemType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcWiringType
        '
        Me.gdcWiringType.AppearanceCell.Options.UseTextOptions = True
        Me.gdcWiringType.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringType.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcWiringType.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcWiringType.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcWiringType.Caption = "供配电方式"
        Me.gdcWiringType.FieldName = "WiringType"
        Me.gdcWiringType.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
        Me.gdcWiringType.Name = "gdcWiringType"
        Me.gdcWiringType.OptionsColumn.FixedWidth = True
        Me.gdcWiringType.Visible = True
        Me.gdcWiringType.VisibleIndex = 10
        Me.gdcWiringType.Width = 60
        '
        'gdcSlackFactor
        '
        Me.gdcSlackFactor.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcSlackFactor.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcSlackFactor.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcSlackFactor.Caption = "松弛系数"
        Me.gdcSlackFactor.FieldName = "SlackFactor"
        Me.gdcSlackFactor.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
        Me.gdcSlackFactor.Name = "gdcSlackFactor"
        Me.gdcSlackFactor.Visible = True
        Me.gdcSlackFactor.VisibleIndex = 11
        Me.gdcSlackFactor.Width = 59
        '
        'gdcIsUseSlack
        '
        Me.gdcIsUseSlack.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcIsUseSlack.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcIsUseSlack.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.gdcIsUseSlack.Caption = "计入"
        Me.gdcIsUseSlack.FieldName = "IsUseSlack"
        Me.gdcIsUseSlack.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
        Me.gdcIsUseSlack.Name = "gdcIsUseSlack"
        Me.gdcIsUseSlack.OptionsColumn.FixedWidth = True
        Me.gdcIsUseSlack.Visible = True
        Me.gdcIsUseSlack.VisibleIndex = 12
        Me.gdcIsUseSlack.Width = 36
        '
        'pnlButton
        '
        Me.pnlButton.Controls.Add(Me.sbtnBulkEditing)
        Me.pnlButton.Controls.Add(Me.btnMoveUp)
        Me.pnlButton.Controls.Add(Me.btnMoveDown)
        Me.pnlButton.Controls.Add(Me.btnExtractVertSystem)
        Me.pnlButton.Controls.Add(Me.btnExtractHorizSystem)
        Me.pnlButton.Controls.Add(Me.btnCreateCircuit)
        Me.pnlButton.Controls.Add(Me.btnDeleteCircuit)
        Me.pnlButton.Controls.Add(Me.btnCopyCircuit)
        Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButton.Location = New System.Drawing.Point(0, 368)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(802, 35)
        Me.pnlButton.TabIndex = 5
        '
        'sbtnBulkEditing
        '
        Me.sbtnBulkEditing.Location = New System.Drawing.Point(465, 5)
        Me.sbtnBulkEditing.Name = "sbtnBulkEditing"
        Me.sbtnBulkEditing.Size = New System.Drawing.Size(75, 23)
        Me.sbtnBulkEditing.TabIndex = 8
        Me.sbtnBulkEditing.Text = "批量编辑"
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Location = New System.Drawing.Point(281, 5)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveUp.TabIndex = 6
        Me.btnMoveUp.Text = "上移"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Location = New System.Drawing.Point(373, 5)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(86, 23)
        Me.btnMoveDown.TabIndex = 7
        Me.btnMoveDown.Text = "下移"
        '
        'btnExtractVertSystem
        '
        Me.btnExtractVertSystem.Location = New System.Drawing.Point(684, 5)
        Me.btnExtractVertSystem.Name = "btnExtractVertSystem"
        Me.btnExtractVertSystem.Size = New System.Drawing.Size(86, 23)
        ToolTipTitleItem7.Text = "提取竖向系统"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "提取竖向系统导出Excel表格进行识别"
        ToolTipTitleItem8.ImageOptions.Image = CType(resources.GetObject("ToolTipTitleItem8.ImageOptions.Image"), System.Drawing.Image)
        ToolTipTitleItem8.LeftIndent = 6
        SuperToolTip2.Items.Add(ToolTipTitleItem7)
        SuperToolTip2.Items.Add(ToolTipItem7)
        SuperToolTip2.Items.Add(ToolTipTitleItem8)
        Me.btnExtractVertSystem.SuperTip = SuperToolTip2
        Me.btnExtractVertSystem.TabIndex = 1
        Me.btnExtractVertSystem.Text = "提取竖向系统"
        '
        'btnExtractHorizSystem
        '
        Me.btnExtractHorizSystem.Location = New System.Drawing.Point(592, 5)
        Me.btnExtractHorizSystem.Name = "btnExtractHorizSystem"
        Me.btnExtractHorizSystem.Size = New System.Drawing.Size(86, 23)
        ToolTipTitleItem2.Text = "提取平面系统"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "提取平面系统导出Excel表格进行识别"
        ToolTipTitleItem1.ImageOptions.Image = CType(resources.GetObject("ToolTipTitleItem1.ImageOptions.Image"), System.Drawing.Image)
        ToolTipTitleItem1.LeftIndent = 6
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        SuperToolTip1.Items.Add(ToolTipItem2)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        Me.btnExtractHorizSystem.SuperTip = SuperToolTip1
        Me.btnExtractHorizSystem.TabIndex = 2
        Me.btnExtractHorizSystem.Text = "提取平面系统"
        '
        'btnCreateCircuit
        '
        Me.btnCreateCircuit.Location = New System.Drawing.Point(5, 5)
        Me.btnCreateCircuit.Name = "btnCreateCircuit"
        Me.btnCreateCircuit.Size = New System.Drawing.Size(86, 23)
        Me.btnCreateCircuit.TabIndex = 3
        Me.btnCreateCircuit.Text = "新建回路"
        '
        'btnDeleteCircuit
        '
        Me.btnDeleteCircuit.Location = New System.Drawing.Point(97, 5)
        Me.btnDeleteCircuit.Name = "btnDeleteCircuit"
        Me.btnDeleteCircuit.Size = New System.Drawing.Size(86, 23)
        Me.btnDeleteCircuit.TabIndex = 4
        Me.btnDeleteCircuit.Text = "删除回路"
        '
        'btnCopyCircuit
        '
        Me.btnCopyCircuit.Location = New System.Drawing.Point(189, 5)
        Me.btnCopyCircuit.Name = "btnCopyCircuit"
        Me.btnCopyCircuit.Size = New System.Drawing.Size(86, 23)
        Me.btnCopyCircuit.TabIndex = 5
        Me.btnCopyCircuit.Text = "复制回路"
        '
        'ElecSystemEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.splMain)
        Me.Name = "ElecSystemEditor"
        Me.Size = New System.Drawing.Size(949, 403)
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        CType(Me.gcElecCircuit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.gvwElecCircuit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCmbSpecialityType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboSystemType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents splMain As System.Windows.Forms.SplitContainer
    Private WithEvents gcElecCircuit As DevExpress.XtraGrid.GridControl
    Private WithEvents gvwElecCircuit As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents gdcCircuitName As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcWiringModel1 As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcWiringCount1 As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcWiringModel2 As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcWiringCount2 As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcPipeModel As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcLoadName As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcLayType As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcSystemType As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcWiringType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Private WithEvents btnExtractVertSystem As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnExtractHorizSystem As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnCreateCircuit As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnDeleteCircuit As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnCopyCircuit As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnMoveUp As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnMoveDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents slcElectric As RaldaZa.AzCommon3D.SystemListControl
    Friend WithEvents riCboSystemType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents riCmbSpecialityType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Private WithEvents gdcAzSpecialityType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新建回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制回路ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下移ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents gdcSlackFactor As DevExpress.XtraGrid.Columns.GridColumn
    Private WithEvents gdcIsUseSlack As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents sbtnBulkEditing As DevExpress.XtraEditors.SimpleButton
End Class
