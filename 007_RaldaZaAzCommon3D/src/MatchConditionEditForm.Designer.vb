Partial Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions4 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MatchConditionEditForm))
        Me.splBillAndQuota = New System.Windows.Forms.SplitContainer()
        Me.tacBillQuotaCondition = New System.Windows.Forms.TabControl()
        Me.tapBillCondition = New System.Windows.Forms.TabPage()
        Me.gcBillCondition = New DevExpress.XtraGrid.GridControl()
        Me.bvwBillCondition = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.gbdSerialNum = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillSerialNum = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdBillItemCode = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillCode = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdBillItemName = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillName = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdKeyword = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillKeyword = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdCondition = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gbdBillLeftOperand = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillLeftOperand = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riTxtBillOperand = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gbdBillOperator = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillOperator = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riCboBillLogicOperator = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gbdBillRightOperand = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillRightOperand = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdBillComponentType = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillComponentType = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.gbdBillRemove = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcBillDelete = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riPicDelete = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.riCboBillRightOperand = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.tapQuotaCondition = New System.Windows.Forms.TabPage()
        Me.gcQuotaCondition = New DevExpress.XtraGrid.GridControl()
        Me.bvwQuotaCondition = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaSerialNum = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaCode = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand3 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaName = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand4 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaKeyword = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand5 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.GridBand6 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaLeftOperand = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riTxtQuotaOperand = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.GridBand7 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaOperator = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riCboQuotaLogicOperator = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GridBand8 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaRightOperand = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand9 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaComponentType = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridBand10 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.gdcQuotaDelete = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.riImageDelect = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.riCboQuotaRightOperand = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.tacBillQuotaNavigate = New System.Windows.Forms.TabControl()
        Me.tapBillList = New System.Windows.Forms.TabPage()
        Me.billNavigation = New RaldaZa.AzCommon3D.AzControl.BillNavigateControl()
        Me.tapQuotaList = New System.Windows.Forms.TabPage()
        Me.quotaNavigation = New RaldaZa.AzCommon3D.AzControl.QuotaNavigateControl()
        Me.tvwComponentList = New RaldaZa.NetExtension.ControlEx.TreeViewEx()
        Me.bmCondition = New DevExpress.XtraBars.BarManager()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.barBtnAddViewData = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnRefreshCondition = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPasteSub = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnDelect = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnMoveUp = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnMoveDown = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnQuickMove = New DevExpress.XtraBars.BarButtonItem()
        Me.BillSerialNum = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BillItemCode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BillItemName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BillItemUnit = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuotaStretch = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuotaSerialNum = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuotaItemCode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuotaItemName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuotaItemUnit = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pmCondition = New DevExpress.XtraBars.PopupMenu()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnEditSearch = New DevExpress.XtraEditors.ButtonEdit()
        Me.tspTreeMenu = New System.Windows.Forms.ToolStrip()
        Me.tspBtnOpen = New System.Windows.Forms.ToolStripButton()
        Me.tspBtnClose = New System.Windows.Forms.ToolStripButton()
        CType(Me.splBillAndQuota, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splBillAndQuota.Panel1.SuspendLayout()
        Me.splBillAndQuota.Panel2.SuspendLayout()
        Me.splBillAndQuota.SuspendLayout()
        Me.tacBillQuotaCondition.SuspendLayout()
        Me.tapBillCondition.SuspendLayout()
        CType(Me.gcBillCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bvwBillCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtBillOperand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboBillLogicOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riPicDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboBillRightOperand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tapQuotaCondition.SuspendLayout()
        CType(Me.gcQuotaCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bvwQuotaCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riTxtQuotaOperand, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboQuotaLogicOperator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riImageDelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riCboQuotaRightOperand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tacBillQuotaNavigate.SuspendLayout()
        Me.tapBillList.SuspendLayout()
        Me.tapQuotaList.SuspendLayout()
        CType(Me.bmCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmCondition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.btnEditSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tspTreeMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'splBillAndQuota
        '
        Me.splBillAndQuota.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splBillAndQuota.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splBillAndQuota.Location = New System.Drawing.Point(187, 0)
        Me.splBillAndQuota.Name = "splBillAndQuota"
        Me.splBillAndQuota.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splBillAndQuota.Panel1
        '
        Me.splBillAndQuota.Panel1.Controls.Add(Me.tacBillQuotaCondition)
        '
        'splBillAndQuota.Panel2
        '
        Me.splBillAndQuota.Panel2.Controls.Add(Me.tacBillQuotaNavigate)
        Me.splBillAndQuota.Size = New System.Drawing.Size(957, 540)
        Me.splBillAndQuota.SplitterDistance = 297
        Me.splBillAndQuota.TabIndex = 3
        '
        'tacBillQuotaCondition
        '
        Me.tacBillQuotaCondition.Controls.Add(Me.tapBillCondition)
        Me.tacBillQuotaCondition.Controls.Add(Me.tapQuotaCondition)
        Me.tacBillQuotaCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacBillQuotaCondition.Location = New System.Drawing.Point(0, 0)
        Me.tacBillQuotaCondition.Name = "tacBillQuotaCondition"
        Me.tacBillQuotaCondition.SelectedIndex = 0
        Me.tacBillQuotaCondition.Size = New System.Drawing.Size(957, 297)
        Me.tacBillQuotaCondition.TabIndex = 33
        '
        'tapBillCondition
        '
        Me.tapBillCondition.Controls.Add(Me.gcBillCondition)
        Me.tapBillCondition.Location = New System.Drawing.Point(4, 22)
        Me.tapBillCondition.Name = "tapBillCondition"
        Me.tapBillCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tapBillCondition.Size = New System.Drawing.Size(949, 271)
        Me.tapBillCondition.TabIndex = 0
        Me.tapBillCondition.Text = "清单条件"
        Me.tapBillCondition.UseVisualStyleBackColor = True
        '
        'gcBillCondition
        '
        Me.gcBillCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcBillCondition.Location = New System.Drawing.Point(3, 3)
        Me.gcBillCondition.MainView = Me.bvwBillCondition
        Me.gcBillCondition.Name = "gcBillCondition"
        Me.gcBillCondition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riCboBillLogicOperator, Me.riPicDelete, Me.riTxtBillOperand, Me.riCboBillRightOperand})
        Me.gcBillCondition.Size = New System.Drawing.Size(943, 265)
        Me.gcBillCondition.TabIndex = 4
        Me.gcBillCondition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.bvwBillCondition})
        '
        'bvwBillCondition
        '
        Me.bvwBillCondition.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.gbdSerialNum, Me.gbdBillItemCode, Me.gbdBillItemName, Me.gbdKeyword, Me.gbdCondition, Me.gbdBillComponentType, Me.gbdBillRemove})
        Me.bvwBillCondition.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.gdcBillSerialNum, Me.gdcBillCode, Me.gdcBillName, Me.gdcBillKeyword, Me.gdcBillLeftOperand, Me.gdcBillOperator, Me.gdcBillRightOperand, Me.gdcBillComponentType, Me.gdcBillDelete})
        Me.bvwBillCondition.GridControl = Me.gcBillCondition
        Me.bvwBillCondition.Name = "bvwBillCondition"
        Me.bvwBillCondition.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDown
        Me.bvwBillCondition.OptionsSelection.MultiSelect = True
        Me.bvwBillCondition.OptionsView.AllowCellMerge = True
        Me.bvwBillCondition.OptionsView.ShowColumnHeaders = False
        Me.bvwBillCondition.OptionsView.ShowGroupPanel = False
        '
        'gbdSerialNum
        '
        Me.gbdSerialNum.Caption = "序号"
        Me.gbdSerialNum.Columns.Add(Me.gdcBillSerialNum)
        Me.gbdSerialNum.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.gbdSerialNum.Name = "gbdSerialNum"
        Me.gbdSerialNum.VisibleIndex = 0
        Me.gbdSerialNum.Width = 50
        '
        'gdcBillSerialNum
        '
        Me.gdcBillSerialNum.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillSerialNum.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcBillSerialNum.Caption = "序号"
        Me.gdcBillSerialNum.FieldName = "SerialNum"
        Me.gdcBillSerialNum.Name = "gdcBillSerialNum"
        Me.gdcBillSerialNum.OptionsColumn.AllowEdit = False
        Me.gdcBillSerialNum.OptionsColumn.FixedWidth = True
        Me.gdcBillSerialNum.OptionsColumn.ReadOnly = True
        Me.gdcBillSerialNum.Visible = True
        Me.gdcBillSerialNum.Width = 50
        '
        'gbdBillItemCode
        '
        Me.gbdBillItemCode.Caption = "项目编号"
        Me.gbdBillItemCode.Columns.Add(Me.gdcBillCode)
        Me.gbdBillItemCode.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.gbdBillItemCode.Name = "gbdBillItemCode"
        Me.gbdBillItemCode.VisibleIndex = 1
        Me.gbdBillItemCode.Width = 83
        '
        'gdcBillCode
        '
        Me.gdcBillCode.Caption = "项目编号"
        Me.gdcBillCode.FieldName = "ItemCode"
        Me.gdcBillCode.Name = "gdcBillCode"
        Me.gdcBillCode.OptionsColumn.AllowEdit = False
        Me.gdcBillCode.OptionsColumn.FixedWidth = True
        Me.gdcBillCode.Visible = True
        Me.gdcBillCode.Width = 83
        '
        'gbdBillItemName
        '
        Me.gbdBillItemName.Caption = "项目名称"
        Me.gbdBillItemName.Columns.Add(Me.gdcBillName)
        Me.gbdBillItemName.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.gbdBillItemName.Name = "gbdBillItemName"
        Me.gbdBillItemName.VisibleIndex = 2
        Me.gbdBillItemName.Width = 200
        '
        'gdcBillName
        '
        Me.gdcBillName.Caption = "项目名称"
        Me.gdcBillName.FieldName = "ItemName"
        Me.gdcBillName.Name = "gdcBillName"
        Me.gdcBillName.OptionsColumn.AllowEdit = False
        Me.gdcBillName.Visible = True
        Me.gdcBillName.Width = 200
        '
        'gbdKeyword
        '
        Me.gbdKeyword.Caption = "关键字"
        Me.gbdKeyword.Columns.Add(Me.gdcBillKeyword)
        Me.gbdKeyword.Name = "gbdKeyword"
        Me.gbdKeyword.VisibleIndex = 3
        Me.gbdKeyword.Width = 97
        '
        'gdcBillKeyword
        '
        Me.gdcBillKeyword.Caption = "关键字"
        Me.gdcBillKeyword.FieldName = "Keyword"
        Me.gdcBillKeyword.Name = "gdcBillKeyword"
        Me.gdcBillKeyword.OptionsColumn.AllowEdit = False
        Me.gdcBillKeyword.Visible = True
        Me.gdcBillKeyword.Width = 97
        '
        'gbdCondition
        '
        Me.gbdCondition.AppearanceHeader.Options.UseTextOptions = True
        Me.gbdCondition.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gbdCondition.Caption = "条件"
        Me.gbdCondition.Children.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.gbdBillLeftOperand, Me.gbdBillOperator, Me.gbdBillRightOperand})
        Me.gbdCondition.Name = "gbdCondition"
        Me.gbdCondition.VisibleIndex = 4
        Me.gbdCondition.Width = 368
        '
        'gbdBillLeftOperand
        '
        Me.gbdBillLeftOperand.AppearanceHeader.Options.UseTextOptions = True
        Me.gbdBillLeftOperand.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gbdBillLeftOperand.Caption = "左操作数"
        Me.gbdBillLeftOperand.Columns.Add(Me.gdcBillLeftOperand)
        Me.gbdBillLeftOperand.Name = "gbdBillLeftOperand"
        Me.gbdBillLeftOperand.VisibleIndex = 0
        Me.gbdBillLeftOperand.Width = 180
        '
        'gdcBillLeftOperand
        '
        Me.gdcBillLeftOperand.Caption = "左操作数"
        Me.gdcBillLeftOperand.ColumnEdit = Me.riTxtBillOperand
        Me.gdcBillLeftOperand.FieldName = "LeftOperand"
        Me.gdcBillLeftOperand.Name = "gdcBillLeftOperand"
        Me.gdcBillLeftOperand.Visible = True
        Me.gdcBillLeftOperand.Width = 180
        '
        'riTxtBillOperand
        '
        Me.riTxtBillOperand.AutoHeight = False
        Me.riTxtBillOperand.Name = "riTxtBillOperand"
        '
        'gbdBillOperator
        '
        Me.gbdBillOperator.AppearanceHeader.Options.UseTextOptions = True
        Me.gbdBillOperator.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gbdBillOperator.Caption = "运算符"
        Me.gbdBillOperator.Columns.Add(Me.gdcBillOperator)
        Me.gbdBillOperator.Name = "gbdBillOperator"
        Me.gbdBillOperator.VisibleIndex = 1
        Me.gbdBillOperator.Width = 80
        '
        'gdcBillOperator
        '
        Me.gdcBillOperator.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillOperator.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillOperator.Caption = "运算符"
        Me.gdcBillOperator.ColumnEdit = Me.riCboBillLogicOperator
        Me.gdcBillOperator.FieldName = "Operator"
        Me.gdcBillOperator.Name = "gdcBillOperator"
        Me.gdcBillOperator.OptionsColumn.FixedWidth = True
        Me.gdcBillOperator.Visible = True
        Me.gdcBillOperator.Width = 80
        '
        'riCboBillLogicOperator
        '
        Me.riCboBillLogicOperator.AutoHeight = False
        Me.riCboBillLogicOperator.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboBillLogicOperator.Name = "riCboBillLogicOperator"
        Me.riCboBillLogicOperator.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gbdBillRightOperand
        '
        Me.gbdBillRightOperand.AppearanceHeader.Options.UseTextOptions = True
        Me.gbdBillRightOperand.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gbdBillRightOperand.Caption = "右操作数"
        Me.gbdBillRightOperand.Columns.Add(Me.gdcBillRightOperand)
        Me.gbdBillRightOperand.Name = "gbdBillRightOperand"
        Me.gbdBillRightOperand.VisibleIndex = 2
        Me.gbdBillRightOperand.Width = 108
        '
        'gdcBillRightOperand
        '
        Me.gdcBillRightOperand.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillRightOperand.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcBillRightOperand.Caption = "右操作数"
        Me.gdcBillRightOperand.FieldName = "RightOperand"
        Me.gdcBillRightOperand.Name = "gdcBillRightOperand"
        Me.gdcBillRightOperand.Visible = True
        Me.gdcBillRightOperand.Width = 108
        '
        'gbdBillComponentType
        '
        Me.gbdBillComponentType.Caption = "构件类型"
        Me.gbdBillComponentType.Columns.Add(Me.gdcBillComponentType)
        Me.gbdBillComponentType.Name = "gbdBillComponentType"
        Me.gbdBillComponentType.VisibleIndex = 5
        Me.gbdBillComponentType.Width = 85
        '
        'gdcBillComponentType
        '
        Me.gdcBillComponentType.Caption = "构件类型"
        Me.gdcBillComponentType.FieldName = "ComponentType"
        Me.gdcBillComponentType.Name = "gdcBillComponentType"
        Me.gdcBillComponentType.OptionsColumn.FixedWidth = True
        Me.gdcBillComponentType.OptionsColumn.ReadOnly = True
        Me.gdcBillComponentType.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcBillComponentType.Visible = True
        Me.gdcBillComponentType.Width = 85
        '
        'gbdBillRemove
        '
        Me.gbdBillRemove.AppearanceHeader.Options.UseTextOptions = True
        Me.gbdBillRemove.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gbdBillRemove.Caption = "删除"
        Me.gbdBillRemove.Columns.Add(Me.gdcBillDelete)
        Me.gbdBillRemove.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
        Me.gbdBillRemove.Name = "gbdBillRemove"
        Me.gbdBillRemove.VisibleIndex = 6
        Me.gbdBillRemove.Width = 60
        '
        'gdcBillDelete
        '
        Me.gdcBillDelete.Caption = "删除"
        Me.gdcBillDelete.ColumnEdit = Me.riPicDelete
        Me.gdcBillDelete.FieldName = "DeleteImage"
        Me.gdcBillDelete.Name = "gdcBillDelete"
        Me.gdcBillDelete.OptionsColumn.AllowEdit = False
        Me.gdcBillDelete.OptionsColumn.AllowFocus = False
        Me.gdcBillDelete.OptionsColumn.FixedWidth = True
        Me.gdcBillDelete.Visible = True
        Me.gdcBillDelete.Width = 60
        '
        'riPicDelete
        '
        Me.riPicDelete.Name = "riPicDelete"
        '
        'riCboBillRightOperand
        '
        Me.riCboBillRightOperand.AutoHeight = False
        Me.riCboBillRightOperand.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboBillRightOperand.Name = "riCboBillRightOperand"
        Me.riCboBillRightOperand.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'tapQuotaCondition
        '
        Me.tapQuotaCondition.Controls.Add(Me.gcQuotaCondition)
        Me.tapQuotaCondition.Location = New System.Drawing.Point(4, 22)
        Me.tapQuotaCondition.Name = "tapQuotaCondition"
        Me.tapQuotaCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tapQuotaCondition.Size = New System.Drawing.Size(949, 271)
        Me.tapQuotaCondition.TabIndex = 1
        Me.tapQuotaCondition.Text = "定额条件"
        Me.tapQuotaCondition.UseVisualStyleBackColor = True
        '
        'gcQuotaCondition
        '
        Me.gcQuotaCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcQuotaCondition.Location = New System.Drawing.Point(3, 3)
        Me.gcQuotaCondition.MainView = Me.bvwQuotaCondition
        Me.gcQuotaCondition.Name = "gcQuotaCondition"
        Me.gcQuotaCondition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riCboQuotaLogicOperator, Me.riImageDelect, Me.riTxtQuotaOperand, Me.riCboQuotaRightOperand})
        Me.gcQuotaCondition.Size = New System.Drawing.Size(943, 265)
        Me.gcQuotaCondition.TabIndex = 5
        Me.gcQuotaCondition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.bvwQuotaCondition})
        '
        'bvwQuotaCondition
        '
        Me.bvwQuotaCondition.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1, Me.GridBand2, Me.GridBand3, Me.GridBand4, Me.GridBand5, Me.GridBand9, Me.GridBand10})
        Me.bvwQuotaCondition.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.gdcQuotaSerialNum, Me.gdcQuotaCode, Me.gdcQuotaName, Me.gdcQuotaKeyword, Me.gdcQuotaLeftOperand, Me.gdcQuotaOperator, Me.gdcQuotaRightOperand, Me.gdcQuotaComponentType, Me.gdcQuotaDelete})
        Me.bvwQuotaCondition.GridControl = Me.gcQuotaCondition
        Me.bvwQuotaCondition.Name = "bvwQuotaCondition"
        Me.bvwQuotaCondition.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDown
        Me.bvwQuotaCondition.OptionsSelection.MultiSelect = True
        Me.bvwQuotaCondition.OptionsView.AllowCellMerge = True
        Me.bvwQuotaCondition.OptionsView.ShowColumnHeaders = False
        Me.bvwQuotaCondition.OptionsView.ShowGroupPanel = False
        '
        'GridBand1
        '
        Me.GridBand1.Caption = "序号"
        Me.GridBand1.Columns.Add(Me.gdcQuotaSerialNum)
        Me.GridBand1.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.VisibleIndex = 0
        Me.GridBand1.Width = 50
        '
        'gdcQuotaSerialNum
        '
        Me.gdcQuotaSerialNum.AppearanceCell.Options.UseTextOptions = True
        Me.gdcQuotaSerialNum.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcQuotaSerialNum.Caption = "序号"
        Me.gdcQuotaSerialNum.FieldName = "SerialNum"
        Me.gdcQuotaSerialNum.Name = "gdcQuotaSerialNum"
        Me.gdcQuotaSerialNum.OptionsColumn.AllowEdit = False
        Me.gdcQuotaSerialNum.OptionsColumn.FixedWidth = True
        Me.gdcQuotaSerialNum.OptionsColumn.ReadOnly = True
        Me.gdcQuotaSerialNum.Visible = True
        Me.gdcQuotaSerialNum.Width = 50
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "项目编号"
        Me.GridBand2.Columns.Add(Me.gdcQuotaCode)
        Me.GridBand2.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 1
        Me.GridBand2.Width = 83
        '
        'gdcQuotaCode
        '
        Me.gdcQuotaCode.Caption = "项目编号"
        Me.gdcQuotaCode.FieldName = "ItemCode"
        Me.gdcQuotaCode.Name = "gdcQuotaCode"
        Me.gdcQuotaCode.OptionsColumn.AllowEdit = False
        Me.gdcQuotaCode.OptionsColumn.FixedWidth = True
        Me.gdcQuotaCode.Visible = True
        Me.gdcQuotaCode.Width = 83
        '
        'GridBand3
        '
        Me.GridBand3.Caption = "项目名称"
        Me.GridBand3.Columns.Add(Me.gdcQuotaName)
        Me.GridBand3.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
        Me.GridBand3.Name = "GridBand3"
        Me.GridBand3.VisibleIndex = 2
        Me.GridBand3.Width = 200
        '
        'gdcQuotaName
        '
        Me.gdcQuotaName.Caption = "项目名称"
        Me.gdcQuotaName.FieldName = "ItemName"
        Me.gdcQuotaName.Name = "gdcQuotaName"
        Me.gdcQuotaName.OptionsColumn.AllowEdit = False
        Me.gdcQuotaName.Visible = True
        Me.gdcQuotaName.Width = 200
        '
        'GridBand4
        '
        Me.GridBand4.Caption = "关键字"
        Me.GridBand4.Columns.Add(Me.gdcQuotaKeyword)
        Me.GridBand4.Name = "GridBand4"
        Me.GridBand4.VisibleIndex = 3
        Me.GridBand4.Width = 97
        '
        'gdcQuotaKeyword
        '
        Me.gdcQuotaKeyword.Caption = "关键字"
        Me.gdcQuotaKeyword.FieldName = "Keyword"
        Me.gdcQuotaKeyword.Name = "gdcQuotaKeyword"
        Me.gdcQuotaKeyword.OptionsColumn.AllowEdit = False
        Me.gdcQuotaKeyword.Visible = True
        Me.gdcQuotaKeyword.Width = 97
        '
        'GridBand5
        '
        Me.GridBand5.AppearanceHeader.Options.UseTextOptions = True
        Me.GridBand5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridBand5.Caption = "条件"
        Me.GridBand5.Children.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand6, Me.GridBand7, Me.GridBand8})
        Me.GridBand5.Name = "GridBand5"
        Me.GridBand5.VisibleIndex = 4
        Me.GridBand5.Width = 368
        '
        'GridBand6
        '
        Me.GridBand6.AppearanceHeader.Options.UseTextOptions = True
        Me.GridBand6.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridBand6.Caption = "左操作数"
        Me.GridBand6.Columns.Add(Me.gdcQuotaLeftOperand)
        Me.GridBand6.Name = "GridBand6"
        Me.GridBand6.VisibleIndex = 0
        Me.GridBand6.Width = 180
        '
        'gdcQuotaLeftOperand
        '
        Me.gdcQuotaLeftOperand.Caption = "左操作数"
        Me.gdcQuotaLeftOperand.ColumnEdit = Me.riTxtQuotaOperand
        Me.gdcQuotaLeftOperand.FieldName = "LeftOperand"
        Me.gdcQuotaLeftOperand.Name = "gdcQuotaLeftOperand"
        Me.gdcQuotaLeftOperand.Visible = True
        Me.gdcQuotaLeftOperand.Width = 180
        '
        'riTxtQuotaOperand
        '
        Me.riTxtQuotaOperand.AutoHeight = False
        Me.riTxtQuotaOperand.Name = "riTxtQuotaOperand"
        '
        'GridBand7
        '
        Me.GridBand7.AppearanceHeader.Options.UseTextOptions = True
        Me.GridBand7.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridBand7.Caption = "运算符"
        Me.GridBand7.Columns.Add(Me.gdcQuotaOperator)
        Me.GridBand7.Name = "GridBand7"
        Me.GridBand7.VisibleIndex = 1
        Me.GridBand7.Width = 80
        '
        'gdcQuotaOperator
        '
        Me.gdcQuotaOperator.AppearanceCell.Options.UseTextOptions = True
        Me.gdcQuotaOperator.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcQuotaOperator.Caption = "运算符"
        Me.gdcQuotaOperator.ColumnEdit = Me.riCboQuotaLogicOperator
        Me.gdcQuotaOperator.FieldName = "Operator"
        Me.gdcQuotaOperator.Name = "gdcQuotaOperator"
        Me.gdcQuotaOperator.OptionsColumn.FixedWidth = True
        Me.gdcQuotaOperator.Visible = True
        Me.gdcQuotaOperator.Width = 80
        '
        'riCboQuotaLogicOperator
        '
        Me.riCboQuotaLogicOperator.AutoHeight = False
        Me.riCboQuotaLogicOperator.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboQuotaLogicOperator.Name = "riCboQuotaLogicOperator"
        Me.riCboQuotaLogicOperator.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GridBand8
        '
        Me.GridBand8.AppearanceHeader.Options.UseTextOptions = True
        Me.GridBand8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridBand8.Caption = "右操作数"
        Me.GridBand8.Columns.Add(Me.gdcQuotaRightOperand)
        Me.GridBand8.Name = "GridBand8"
        Me.GridBand8.VisibleIndex = 2
        Me.GridBand8.Width = 108
        '
        'gdcQuotaRightOperand
        '
        Me.gdcQuotaRightOperand.AppearanceCell.Options.UseTextOptions = True
        Me.gdcQuotaRightOperand.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gdcQuotaRightOperand.Caption = "右操作数"
        Me.gdcQuotaRightOperand.FieldName = "RightOperand"
        Me.gdcQuotaRightOperand.Name = "gdcQuotaRightOperand"
        Me.gdcQuotaRightOperand.Visible = True
        Me.gdcQuotaRightOperand.Width = 108
        '
        'GridBand9
        '
        Me.GridBand9.Caption = "构件类型"
        Me.GridBand9.Columns.Add(Me.gdcQuotaComponentType)
        Me.GridBand9.Name = "GridBand9"
        Me.GridBand9.VisibleIndex = 5
        Me.GridBand9.Width = 85
        '
        'gdcQuotaComponentType
        '
        Me.gdcQuotaComponentType.Caption = "构件类型"
        Me.gdcQuotaComponentType.FieldName = "ComponentType"
        Me.gdcQuotaComponentType.Name = "gdcQuotaComponentType"
        Me.gdcQuotaComponentType.OptionsColumn.FixedWidth = True
        Me.gdcQuotaComponentType.OptionsColumn.ReadOnly = True
        Me.gdcQuotaComponentType.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcQuotaComponentType.Visible = True
        Me.gdcQuotaComponentType.Width = 85
        '
        'GridBand10
        '
        Me.GridBand10.AppearanceHeader.Options.UseTextOptions = True
        Me.GridBand10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridBand10.Caption = "删除"
        Me.GridBand10.Columns.Add(Me.gdcQuotaDelete)
        Me.GridBand10.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Right
        Me.GridBand10.Name = "GridBand10"
        Me.GridBand10.VisibleIndex = 6
        Me.GridBand10.Width = 60
        '
        'gdcQuotaDelete
        '
        Me.gdcQuotaDelete.Caption = "删除"
        Me.gdcQuotaDelete.ColumnEdit = Me.riImageDelect
        Me.gdcQuotaDelete.FieldName = "DeleteImage"
        Me.gdcQuotaDelete.Name = "gdcQuotaDelete"
        Me.gdcQuotaDelete.OptionsColumn.AllowEdit = False
        Me.gdcQuotaDelete.OptionsColumn.AllowFocus = False
        Me.gdcQuotaDelete.OptionsColumn.FixedWidth = True
        Me.gdcQuotaDelete.Visible = True
        Me.gdcQuotaDelete.Width = 60
        '
        'riImageDelect
        '
        Me.riImageDelect.Name = "riImageDelect"
        '
        'riCboQuotaRightOperand
        '
        Me.riCboQuotaRightOperand.AutoHeight = False
        Me.riCboQuotaRightOperand.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.riCboQuotaRightOperand.Name = "riCboQuotaRightOperand"
        Me.riCboQuotaRightOperand.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'tacBillQuotaNavigate
        '
        Me.tacBillQuotaNavigate.Controls.Add(Me.tapBillList)
        Me.tacBillQuotaNavigate.Controls.Add(Me.tapQuotaList)
        Me.tacBillQuotaNavigate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacBillQuotaNavigate.Location = New System.Drawing.Point(0, 0)
        Me.tacBillQuotaNavigate.Name = "tacBillQuotaNavigate"
        Me.tacBillQuotaNavigate.SelectedIndex = 0
        Me.tacBillQuotaNavigate.Size = New System.Drawing.Size(957, 239)
        Me.tacBillQuotaNavigate.TabIndex = 39
        '
        'tapBillList
        '
        Me.tapBillList.Controls.Add(Me.billNavigation)
        Me.tapBillList.Location = New System.Drawing.Point(4, 22)
        Me.tapBillList.Name = "tapBillList"
        Me.tapBillList.Padding = New System.Windows.Forms.Padding(3)
        Me.tapBillList.Size = New System.Drawing.Size(949, 213)
        Me.tapBillList.TabIndex = 0
        Me.tapBillList.Text = "清单导航"
        Me.tapBillList.UseVisualStyleBackColor = True
        '
        'billNavigation
        '
        Me.billNavigation.BillQuotaManager = Nothing
        Me.billNavigation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.billNavigation.Location = New System.Drawing.Point(3, 3)
        Me.billNavigation.Name = "billNavigation"
        Me.billNavigation.Size = New System.Drawing.Size(943, 207)
        Me.billNavigation.TabIndex = 4
        '
        'tapQuotaList
        '
        Me.tapQuotaList.Controls.Add(Me.quotaNavigation)
        Me.tapQuotaList.Location = New System.Drawing.Point(4, 22)
        Me.tapQuotaList.Name = "tapQuotaList"
        Me.tapQuotaList.Padding = New System.Windows.Forms.Padding(3)
        Me.tapQuotaList.Size = New System.Drawing.Size(949, 213)
        Me.tapQuotaList.TabIndex = 1
        Me.tapQuotaList.Text = "定额导航"
        Me.tapQuotaList.UseVisualStyleBackColor = True
        '
        'quotaNavigation
        '
        Me.quotaNavigation.BillQuotaManager = Nothing
        Me.quotaNavigation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.quotaNavigation.Location = New System.Drawing.Point(3, 3)
        Me.quotaNavigation.Name = "quotaNavigation"
        Me.quotaNavigation.Size = New System.Drawing.Size(943, 207)
        Me.quotaNavigation.TabIndex = 0
        '
        'tvwComponentList
        '
        Me.tvwComponentList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwComponentList.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.tvwComponentList.HideSelection = False
        Me.tvwComponentList.IsRaiseDoubleClick = True
        Me.tvwComponentList.IsSelectNodeOnRightClick = False
        Me.tvwComponentList.Location = New System.Drawing.Point(0, 44)
        Me.tvwComponentList.Name = "tvwComponentList"
        Me.tvwComponentList.Size = New System.Drawing.Size(187, 496)
        Me.tvwComponentList.TabIndex = 32
        '
        'bmCondition
        '
        Me.bmCondition.DockControls.Add(Me.barDockControlTop)
        Me.bmCondition.DockControls.Add(Me.barDockControlBottom)
        Me.bmCondition.DockControls.Add(Me.barDockControlLeft)
        Me.bmCondition.DockControls.Add(Me.barDockControlRight)
        Me.bmCondition.Form = Me
        Me.bmCondition.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barBtnAddViewData, Me.barBtnRefreshCondition, Me.barBtnPaste, Me.barBtnPasteSub, Me.barBtnCopy, Me.barBtnDelect, Me.barBtnMoveUp, Me.barBtnMoveDown, Me.barBtnQuickMove})
        Me.bmCondition.MaxItemId = 9
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.bmCondition
        Me.barDockControlTop.Size = New System.Drawing.Size(187, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 540)
        Me.barDockControlBottom.Manager = Me.bmCondition
        Me.barDockControlBottom.Size = New System.Drawing.Size(187, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.bmCondition
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 540)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(187, 0)
        Me.barDockControlRight.Manager = Me.bmCondition
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 540)
        '
        'barBtnAddViewData
        '
        Me.barBtnAddViewData.Caption = "增加子项"
        Me.barBtnAddViewData.Id = 0
        Me.barBtnAddViewData.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.Insert)
        Me.barBtnAddViewData.Name = "barBtnAddViewData"
        '
        'barBtnRefreshCondition
        '
        Me.barBtnRefreshCondition.Caption = "刷新"
        Me.barBtnRefreshCondition.Id = 1
        Me.barBtnRefreshCondition.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.F5)
        Me.barBtnRefreshCondition.Name = "barBtnRefreshCondition"
        '
        'barBtnPaste
        '
        Me.barBtnPaste.Caption = "粘贴"
        Me.barBtnPaste.Id = 2
        Me.barBtnPaste.Name = "barBtnPaste"
        '
        'barBtnPasteSub
        '
        Me.barBtnPasteSub.Caption = "粘贴子项"
        Me.barBtnPasteSub.Id = 3
        Me.barBtnPasteSub.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys))
        Me.barBtnPasteSub.Name = "barBtnPasteSub"
        '
        'barBtnCopy
        '
        Me.barBtnCopy.Caption = "复制"
        Me.barBtnCopy.Id = 4
        Me.barBtnCopy.Name = "barBtnCopy"
        '
        'barBtnDelect
        '
        Me.barBtnDelect.Caption = "删除重复项"
        Me.barBtnDelect.Id = 5
        Me.barBtnDelect.Name = "barBtnDelect"
        '
        'barBtnMoveUp
        '
        Me.barBtnMoveUp.Caption = "上移"
        Me.barBtnMoveUp.Id = 6
        Me.barBtnMoveUp.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Up), System.Windows.Forms.Keys))
        Me.barBtnMoveUp.Name = "barBtnMoveUp"
        '
        'barBtnMoveDown
        '
        Me.barBtnMoveDown.Caption = "下移"
        Me.barBtnMoveDown.Id = 7
        Me.barBtnMoveDown.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Down), System.Windows.Forms.Keys))
        Me.barBtnMoveDown.Name = "barBtnMoveDown"
        '
        'barBtnQuickMove
        '
        Me.barBtnQuickMove.Caption = "快速移动"
        Me.barBtnQuickMove.Id = 8
        Me.barBtnQuickMove.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys))
        Me.barBtnQuickMove.Name = "barBtnQuickMove"
        '
        'BillSerialNum
        '
        Me.BillSerialNum.Text = "序号"
        Me.BillSerialNum.Width = 50
        '
        'BillItemCode
        '
        Me.BillItemCode.Text = "项目编码"
        Me.BillItemCode.Width = 100
        '
        'BillItemName
        '
        Me.BillItemName.Text = "项目名称"
        Me.BillItemName.Width = 300
        '
        'BillItemUnit
        '
        Me.BillItemUnit.Text = "单位"
        Me.BillItemUnit.Width = 50
        '
        'QuotaStretch
        '
        Me.QuotaStretch.Text = ""
        Me.QuotaStretch.Width = 40
        '
        'QuotaSerialNum
        '
        Me.QuotaSerialNum.Text = "序号"
        Me.QuotaSerialNum.Width = 50
        '
        'QuotaItemCode
        '
        Me.QuotaItemCode.Text = "项目编码"
        Me.QuotaItemCode.Width = 100
        '
        'QuotaItemName
        '
        Me.QuotaItemName.Text = "项目名称"
        Me.QuotaItemName.Width = 300
        '
        'QuotaItemUnit
        '
        Me.QuotaItemUnit.Text = "单位"
        Me.QuotaItemUnit.Width = 50
        '
        'pmCondition
        '
        Me.pmCondition.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnAddViewData), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnMoveUp, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnMoveDown), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnQuickMove), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnCopy, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPaste), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPasteSub), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnRefreshCondition, True), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnDelect)})
        Me.pmCondition.Manager = Me.bmCondition
        Me.pmCondition.Name = "pmCondition"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnEditSearch)
        Me.Panel1.Controls.Add(Me.tvwComponentList)
        Me.Panel1.Controls.Add(Me.tspTreeMenu)
        Me.Panel1.Controls.Add(Me.barDockControlLeft)
        Me.Panel1.Controls.Add(Me.barDockControlRight)
        Me.Panel1.Controls.Add(Me.barDockControlBottom)
        Me.Panel1.Controls.Add(Me.barDockControlTop)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(187, 540)
        Me.Panel1.TabIndex = 37
        '
        'btnEditSearch
        '
        Me.btnEditSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnEditSearch.Location = New System.Drawing.Point(0, 24)
        Me.btnEditSearch.MenuManager = Me.bmCondition
        Me.btnEditSearch.Name = "btnEditSearch"
        Me.btnEditSearch.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(9, DevExpress.XtraEditors.Controls.ButtonPredefines), "查找", -1, True, True, False, EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default), New DevExpress.XtraEditors.Controls.EditorButton(CType(10, DevExpress.XtraEditors.Controls.ButtonPredefines), "清除", -1, True, True, False, EditorButtonImageOptions4, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
        Me.btnEditSearch.Properties.NullValuePrompt = "请输入要查找的节点"
        Me.btnEditSearch.Size = New System.Drawing.Size(187, 20)
        Me.btnEditSearch.TabIndex = 33
        '
        'tspTreeMenu
        '
        Me.tspTreeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tspBtnOpen, Me.tspBtnClose})
        Me.tspTreeMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tspTreeMenu.Location = New System.Drawing.Point(0, 0)
        Me.tspTreeMenu.Name = "tspTreeMenu"
        Me.tspTreeMenu.Size = New System.Drawing.Size(187, 24)
        Me.tspTreeMenu.TabIndex = 0
        Me.tspTreeMenu.Text = "ToolStrip1"
        '
        'tspBtnOpen
        '
        Me.tspBtnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tspBtnOpen.Image = CType(resources.GetObject("tspBtnOpen.Image"), System.Drawing.Image)
        Me.tspBtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tspBtnOpen.Name = "tspBtnOpen"
        Me.tspBtnOpen.Size = New System.Drawing.Size(36, 21)
        Me.tspBtnOpen.Text = "展开"
        '
        'tspBtnClose
        '
        Me.tspBtnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tspBtnClose.Image = CType(resources.GetObject("tspBtnClose.Image"), System.Drawing.Image)
        Me.tspBtnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tspBtnClose.Name = "tspBtnClose"
        Me.tspBtnClose.Size = New System.Drawing.Size(36, 21)
        Me.tspBtnClose.Text = "折叠"
        '
        'MatchConditionEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1144, 540)
        Me.Controls.Add(Me.splBillAndQuota)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MatchConditionEditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "清定模板"
        Me.splBillAndQuota.Panel1.ResumeLayout(False)
        Me.splBillAndQuota.Panel2.ResumeLayout(False)
        CType(Me.splBillAndQuota, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splBillAndQuota.ResumeLayout(False)
        Me.tacBillQuotaCondition.ResumeLayout(False)
        Me.tapBillCondition.ResumeLayout(False)
        CType(Me.gcBillCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bvwBillCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtBillOperand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboBillLogicOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riPicDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboBillRightOperand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tapQuotaCondition.ResumeLayout(False)
        CType(Me.gcQuotaCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bvwQuotaCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riTxtQuotaOperand, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboQuotaLogicOperator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riImageDelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riCboQuotaRightOperand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tacBillQuotaNavigate.ResumeLayout(False)
        Me.tapBillList.ResumeLayout(False)
        Me.tapQuotaList.ResumeLayout(False)
        CType(Me.bmCondition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmCondition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.btnEditSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tspTreeMenu.ResumeLayout(False)
        Me.tspTreeMenu.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
