Partial Class ApplyBillRuleFrm
    Inherits System.Windows.Forms.Form

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.topPanel = New System.Windows.Forms.Panel()
        Me.btnCopyTo = New System.Windows.Forms.Button()
        Me.btnPasteRow = New System.Windows.Forms.Button()
        Me.btnCopyRow = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnBillKey = New System.Windows.Forms.Button()
        Me.btnCheckConfigure = New System.Windows.Forms.Button()
        Me.btnRepalceName = New System.Windows.Forms.Button()
        Me.btnAutoApplySort = New System.Windows.Forms.Button()
        Me.btnImportExl = New System.Windows.Forms.Button()
        Me.btnSelectBill = New System.Windows.Forms.Button()
        Me.buttomPanel = New System.Windows.Forms.Panel()
        Me.btnUse = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnExportExl = New System.Windows.Forms.Button()
        Me.canterPanel = New System.Windows.Forms.Panel()
        Me.gcBillRule = New DevExpress.XtraGrid.GridControl()
        Me.gvwBillRule = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcNum = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcBillCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcBillName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcCharacter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.gdcUnit = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboUnit = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcSpecialty = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboSpecialty = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcElementSort = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboElement = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcCalaItem = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboCountItem = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcAddParam = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcRuleName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcRule = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ribtnRule = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.gdcBranchName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboFb = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.gdcBillItem = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ricboBill = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ribtnAddParam = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.CharacterPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.gcXmtz = New DevExpress.XtraGrid.GridControl()
        Me.gvXmtz = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gcXmtzId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzOrderId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzFxno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzNr = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.gccFxno = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccXmtzIsCheck = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.riceIsCheck = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnXmtzCall = New System.Windows.Forms.Button()
        Me.btnXmtzDown = New System.Windows.Forms.Button()
        Me.btnXmtzUp = New System.Windows.Forms.Button()
        Me.btnDeleteXmtz = New System.Windows.Forms.Button()
        Me.btnAddXmtz = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.topPanel.SuspendLayout()
        Me.buttomPanel.SuspendLayout()
        Me.canterPanel.SuspendLayout()
        CType(Me.gcBillRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwBillRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboSpecialty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboElement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribtnRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboFb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ricboBill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ribtnAddParam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CharacterPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riceIsCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'topPanel
        '
        Me.topPanel.Controls.Add(Me.Button1)
        Me.topPanel.Controls.Add(Me.btnCopyTo)
        Me.topPanel.Controls.Add(Me.btnPasteRow)
        Me.topPanel.Controls.Add(Me.btnCopyRow)
        Me.topPanel.Controls.Add(Me.Label3)
        Me.topPanel.Controls.Add(Me.btnBillKey)
        Me.topPanel.Controls.Add(Me.btnCheckConfigure)
        Me.topPanel.Controls.Add(Me.btnRepalceName)
        Me.topPanel.Controls.Add(Me.btnAutoApplySort)
        Me.topPanel.Controls.Add(Me.btnImportExl)
        Me.topPanel.Controls.Add(Me.btnSelectBill)
        Me.topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.topPanel.Location = New System.Drawing.Point(0, 0)
        Me.topPanel.Name = "topPanel"
        Me.topPanel.Size = New System.Drawing.Size(1184, 34)
        Me.topPanel.TabIndex = 0
        '
        'btnCopyTo
        '
        Me.btnCopyTo.Location = New System.Drawing.Point(650, 7)
        Me.btnCopyTo.Name = "btnCopyTo"
        Me.btnCopyTo.Size = New System.Drawing.Size(75, 23)
        Me.btnCopyTo.TabIndex = 9
        Me.btnCopyTo.Text = "复制到"
        Me.btnCopyTo.UseVisualStyleBackColor = True
        '
        'btnPasteRow
        '
        Me.btnPasteRow.Location = New System.Drawing.Point(569, 7)
        Me.btnPasteRow.Name = "btnPasteRow"
        Me.btnPasteRow.Size = New System.Drawing.Size(75, 23)
        Me.btnPasteRow.TabIndex = 8
        Me.btnPasteRow.Text = "粘贴行"
        Me.btnPasteRow.UseVisualStyleBackColor = True
        '
        'btnCopyRow
        '
        Me.btnCopyRow.Location = New System.Drawing.Point(488, 7)
        Me.btnCopyRow.Name = "btnCopyRow"
        Me.btnCopyRow.Size = New System.Drawing.Size(75, 23)
        Me.btnCopyRow.TabIndex = 7
        Me.btnCopyRow.Text = "复制行"
        Me.btnCopyRow.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1184, 2)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Label3"
        '
        'btnBillKey
        '
        Me.btnBillKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBillKey.Location = New System.Drawing.Point(1048, 5)
        Me.btnBillKey.Name = "btnBillKey"
        Me.btnBillKey.Size = New System.Drawing.Size(75, 23)
        Me.btnBillKey.TabIndex = 5
        Me.btnBillKey.Text = "清单关键字"
        Me.btnBillKey.UseVisualStyleBackColor = True
        '
        'btnCheckConfigure
        '
        Me.btnCheckConfigure.Location = New System.Drawing.Point(407, 7)
        Me.btnCheckConfigure.Name = "btnCheckConfigure"
        Me.btnCheckConfigure.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckConfigure.TabIndex = 4
        Me.btnCheckConfigure.Text = "配置检查"
        Me.btnCheckConfigure.UseVisualStyleBackColor = True
        '
        'btnRepalceName
        '
        Me.btnRepalceName.Location = New System.Drawing.Point(272, 7)
        Me.btnRepalceName.Name = "btnRepalceName"
        Me.btnRepalceName.Size = New System.Drawing.Size(126, 23)
        Me.btnRepalceName.TabIndex = 3
        Me.btnRepalceName.Text = "规则名同清单名"
        Me.btnRepalceName.UseVisualStyleBackColor = True
        '
        'btnAutoApplySort
        '
        Me.btnAutoApplySort.Location = New System.Drawing.Point(174, 7)
        Me.btnAutoApplySort.Name = "btnAutoApplySort"
        Me.btnAutoApplySort.Size = New System.Drawing.Size(92, 23)
        Me.btnAutoApplySort.TabIndex = 2
        Me.btnAutoApplySort.Text = "自动匹配类型"
        Me.btnAutoApplySort.UseVisualStyleBackColor = True
        '
        'btnImportExl
        '
        Me.btnImportExl.Location = New System.Drawing.Point(93, 7)
        Me.btnImportExl.Name = "btnImportExl"
        Me.btnImportExl.Size = New System.Drawing.Size(75, 23)
        Me.btnImportExl.TabIndex = 1
        Me.btnImportExl.Text = "导入Excel"
        Me.btnImportExl.UseVisualStyleBackColor = True
        '
        'btnSelectBill
        '
        Me.btnSelectBill.Location = New System.Drawing.Point(12, 7)
        Me.btnSelectBill.Name = "btnSelectBill"
        Me.btnSelectBill.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectBill.TabIndex = 0
        Me.btnSelectBill.Text = "选择清单"
        Me.btnSelectBill.UseVisualStyleBackColor = True
        '
        'buttomPanel
        '
        Me.buttomPanel.Controls.Add(Me.btnUse)
        Me.buttomPanel.Controls.Add(Me.btnOK)
        Me.buttomPanel.Controls.Add(Me.btnExportExl)
        Me.buttomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.buttomPanel.Location = New System.Drawing.Point(0, 663)
        Me.buttomPanel.Name = "buttomPanel"
        Me.buttomPanel.Size = New System.Drawing.Size(1184, 34)
        Me.buttomPanel.TabIndex = 1
        '
        'btnUse
        '
        Me.btnUse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUse.Location = New System.Drawing.Point(1090, 5)
        Me.btnUse.Name = "btnUse"
        Me.btnUse.Size = New System.Drawing.Size(75, 23)
        Me.btnUse.TabIndex = 3
        Me.btnUse.Text = "应用"
        Me.btnUse.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(997, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnExportExl
        '
        Me.btnExportExl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportExl.Location = New System.Drawing.Point(903, 6)
        Me.btnExportExl.Name = "btnExportExl"
        Me.btnExportExl.Size = New System.Drawing.Size(75, 23)
        Me.btnExportExl.TabIndex = 1
        Me.btnExportExl.Text = "导出Excel"
        Me.btnExportExl.UseVisualStyleBackColor = True
        '
        'canterPanel
        '
        Me.canterPanel.Controls.Add(Me.gcBillRule)
        Me.canterPanel.Controls.Add(Me.btnCollapse)
        Me.canterPanel.Controls.Add(Me.CharacterPanel)
        Me.canterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.canterPanel.Location = New System.Drawing.Point(0, 34)
        Me.canterPanel.Name = "canterPanel"
        Me.canterPanel.Size = New System.Drawing.Size(1184, 629)
        Me.canterPanel.TabIndex = 2
        '
        'gcBillRule
        '
        Me.gcBillRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcBillRule.Location = New System.Drawing.Point(0, 0)
        Me.gcBillRule.MainView = Me.gvwBillRule
        Me.gcBillRule.Name = "gcBillRule"
        Me.gcBillRule.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ribtnAddParam, Me.ribtnRule, Me.ricboBill, Me.ricboFb, Me.ricboUnit, Me.ricboCountItem, Me.ricboSpecialty, Me.ricboElement, Me.RepositoryItemMemoEdit2})
        Me.gcBillRule.Size = New System.Drawing.Size(1184, 419)
        Me.gcBillRule.TabIndex = 2
        Me.gcBillRule.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwBillRule})
        '
        'gvwBillRule
        '
        Me.gvwBillRule.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcNum, Me.gdcBillCode, Me.gdcBillName, Me.gdcCharacter, Me.gdcUnit, Me.gdcSpecialty, Me.gdcElementSort, Me.gdcCalaItem, Me.gdcAddParam, Me.gdcRuleName, Me.gdcRule, Me.gdcBranchName, Me.gdcBillItem})
        Me.gvwBillRule.GridControl = Me.gcBillRule
        Me.gvwBillRule.Name = "gvwBillRule"
        Me.gvwBillRule.OptionsCustomization.AllowColumnMoving = False
        Me.gvwBillRule.OptionsView.RowAutoHeight = True
        Me.gvwBillRule.OptionsView.ShowGroupPanel = False
        '
        'gdcNum
        '
        Me.gdcNum.AppearanceCell.Options.UseTextOptions = True
        Me.gdcNum.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcNum.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcNum.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcNum.Caption = "序号"
        Me.gdcNum.FieldName = "id"
        Me.gdcNum.Name = "gdcNum"
        Me.gdcNum.OptionsColumn.AllowEdit = False
        Me.gdcNum.Visible = True
        Me.gdcNum.VisibleIndex = 0
        '
        'gdcBillCode
        '
        Me.gdcBillCode.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillCode.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillCode.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcBillCode.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillCode.Caption = "清单编码"
        Me.gdcBillCode.FieldName = "qd_no"
        Me.gdcBillCode.Name = "gdcBillCode"
        Me.gdcBillCode.OptionsColumn.AllowEdit = False
        Me.gdcBillCode.Visible = True
        Me.gdcBillCode.VisibleIndex = 1
        '
        'gdcBillName
        '
        Me.gdcBillName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillName.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcBillName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillName.Caption = "清单名称"
        Me.gdcBillName.FieldName = "qd_name"
        Me.gdcBillName.Name = "gdcBillName"
        Me.gdcBillName.OptionsColumn.AllowEdit = False
        Me.gdcBillName.Visible = True
        Me.gdcBillName.VisibleIndex = 2
        '
        'gdcCharacter
        '
        Me.gdcCharacter.AppearanceCell.Options.UseTextOptions = True
        Me.gdcCharacter.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCharacter.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcCharacter.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCharacter.Caption = "项目特征"
        Me.gdcCharacter.ColumnEdit = Me.RepositoryItemMemoEdit2
        Me.gdcCharacter.FieldName = "Character"
        Me.gdcCharacter.Name = "gdcCharacter"
        Me.gdcCharacter.OptionsColumn.AllowEdit = False
        Me.gdcCharacter.Visible = True
        Me.gdcCharacter.VisibleIndex = 3
        '
        'RepositoryItemMemoEdit2
        '
        Me.RepositoryItemMemoEdit2.Name = "RepositoryItemMemoEdit2"
        '
        'gdcUnit
        '
        Me.gdcUnit.AppearanceCell.Options.UseTextOptions = True
        Me.gdcUnit.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcUnit.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcUnit.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcUnit.Caption = "单位"
        Me.gdcUnit.ColumnEdit = Me.ricboUnit
        Me.gdcUnit.FieldName = "Unit"
        Me.gdcUnit.Name = "gdcUnit"
        Me.gdcUnit.Visible = True
        Me.gdcUnit.VisibleIndex = 4
        '
        'ricboUnit
        '
        Me.ricboUnit.AutoHeight = False
        Me.ricboUnit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboUnit.Name = "ricboUnit"
        Me.ricboUnit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcSpecialty
        '
        Me.gdcSpecialty.AppearanceCell.Options.UseTextOptions = True
        Me.gdcSpecialty.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcSpecialty.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcSpecialty.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcSpecialty.Caption = "专业"
        Me.gdcSpecialty.ColumnEdit = Me.ricboSpecialty
        Me.gdcSpecialty.FieldName = "Specialty"
        Me.gdcSpecialty.Name = "gdcSpecialty"
        Me.gdcSpecialty.Visible = True
        Me.gdcSpecialty.VisibleIndex = 5
        '
        'ricboSpecialty
        '
        Me.ricboSpecialty.AutoHeight = False
        Me.ricboSpecialty.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboSpecialty.Name = "ricboSpecialty"
        Me.ricboSpecialty.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcElementSort
        '
        Me.gdcElementSort.AppearanceCell.Options.UseTextOptions = True
        Me.gdcElementSort.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcElementSort.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcElementSort.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcElementSort.Caption = "构件类型"
        Me.gdcElementSort.ColumnEdit = Me.ricboElement
        Me.gdcElementSort.FieldName = "ElementSort"
        Me.gdcElementSort.Name = "gdcElementSort"
        Me.gdcElementSort.Visible = True
        Me.gdcElementSort.VisibleIndex = 6
        '
        'ricboElement
        '
        Me.ricboElement.AutoHeight = False
        Me.ricboElement.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboElement.Name = "ricboElement"
        Me.ricboElement.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcCalaItem
        '
        Me.gdcCalaItem.AppearanceCell.Options.UseTextOptions = True
        Me.gdcCalaItem.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCalaItem.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcCalaItem.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcCalaItem.Caption = "计算项目"
        Me.gdcCalaItem.ColumnEdit = Me.ricboCountItem
        Me.gdcCalaItem.FieldName = "CalcItem"
        Me.gdcCalaItem.Name = "gdcCalaItem"
        Me.gdcCalaItem.Visible = True
        Me.gdcCalaItem.VisibleIndex = 7
        '
        'ricboCountItem
        '
        Me.ricboCountItem.AutoHeight = False
        Me.ricboCountItem.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboCountItem.Name = "ricboCountItem"
        Me.ricboCountItem.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcAddParam
        '
        Me.gdcAddParam.AppearanceCell.Options.UseTextOptions = True
        Me.gdcAddParam.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcAddParam.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcAddParam.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcAddParam.Caption = "附加尺寸"
        Me.gdcAddParam.FieldName = "Addparam"
        Me.gdcAddParam.Name = "gdcAddParam"
        Me.gdcAddParam.OptionsColumn.AllowEdit = False
        Me.gdcAddParam.Visible = True
        Me.gdcAddParam.VisibleIndex = 8
        '
        'gdcRuleName
        '
        Me.gdcRuleName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcRuleName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcRuleName.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcRuleName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcRuleName.Caption = "规则名称"
        Me.gdcRuleName.FieldName = "RuleName"
        Me.gdcRuleName.Name = "gdcRuleName"
        Me.gdcRuleName.Visible = True
        Me.gdcRuleName.VisibleIndex = 9
        '
        'gdcRule
        '
        Me.gdcRule.AppearanceCell.Options.UseTextOptions = True
        Me.gdcRule.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcRule.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcRule.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcRule.Caption = "规则"
        Me.gdcRule.ColumnEdit = Me.ribtnRule
        Me.gdcRule.FieldName = "RuleValue"
        Me.gdcRule.Name = "gdcRule"
        Me.gdcRule.Visible = True
        Me.gdcRule.VisibleIndex = 10
        '
        'ribtnRule
        '
        Me.ribtnRule.AutoHeight = False
        Me.ribtnRule.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ribtnRule.Name = "ribtnRule"
        Me.ribtnRule.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'gdcBranchName
        '
        Me.gdcBranchName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBranchName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBranchName.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcBranchName.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBranchName.Caption = "分部名称"
        Me.gdcBranchName.ColumnEdit = Me.ricboFb
        Me.gdcBranchName.FieldName = "fbName"
        Me.gdcBranchName.Name = "gdcBranchName"
        Me.gdcBranchName.Visible = True
        Me.gdcBranchName.VisibleIndex = 11
        '
        'ricboFb
        '
        Me.ricboFb.AutoHeight = False
        Me.ricboFb.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboFb.Name = "ricboFb"
        '
        'gdcBillItem
        '
        Me.gdcBillItem.AppearanceCell.Options.UseTextOptions = True
        Me.gdcBillItem.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillItem.AppearanceHeader.Options.UseTextOptions = True
        Me.gdcBillItem.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gdcBillItem.Caption = "清单"
        Me.gdcBillItem.ColumnEdit = Me.ricboBill
        Me.gdcBillItem.FieldName = "BillSort"
        Me.gdcBillItem.Name = "gdcBillItem"
        Me.gdcBillItem.Visible = True
        Me.gdcBillItem.VisibleIndex = 12
        '
        'ricboBill
        '
        Me.ricboBill.AutoHeight = False
        Me.ricboBill.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ricboBill.Name = "ricboBill"
        Me.ricboBill.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'ribtnAddParam
        '
        Me.ribtnAddParam.AutoHeight = False
        Me.ribtnAddParam.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ribtnAddParam.Name = "ribtnAddParam"
        '
        'btnCollapse
        '
        Me.btnCollapse.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCollapse.Location = New System.Drawing.Point(0, 419)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(1184, 20)
        Me.btnCollapse.TabIndex = 0
        Me.btnCollapse.Text = "▽"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'CharacterPanel
        '
        Me.CharacterPanel.Controls.Add(Me.Label2)
        Me.CharacterPanel.Controls.Add(Me.Panel2)
        Me.CharacterPanel.Controls.Add(Me.Panel1)
        Me.CharacterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CharacterPanel.Location = New System.Drawing.Point(0, 439)
        Me.CharacterPanel.Name = "CharacterPanel"
        Me.CharacterPanel.Size = New System.Drawing.Size(1184, 190)
        Me.CharacterPanel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label2.Location = New System.Drawing.Point(0, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(1184, 2)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Label2"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.gcXmtz)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(592, 156)
        Me.Panel2.TabIndex = 1
        '
        'gcXmtz
        '
        Me.gcXmtz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcXmtz.Location = New System.Drawing.Point(0, 0)
        Me.gcXmtz.MainView = Me.gvXmtz
        Me.gcXmtz.Name = "gcXmtz"
        Me.gcXmtz.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riceIsCheck, Me.RepositoryItemMemoEdit1})
        Me.gcXmtz.Size = New System.Drawing.Size(592, 156)
        Me.gcXmtz.TabIndex = 11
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
        Me.gccXmtzName.Width = 140
        '
        'gccXmtzNr
        '
        Me.gccXmtzNr.AppearanceHeader.Options.UseTextOptions = True
        Me.gccXmtzNr.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccXmtzNr.Caption = "特征内容"
        Me.gccXmtzNr.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.gccXmtzNr.FieldName = "Tz_nr"
        Me.gccXmtzNr.Name = "gccXmtzNr"
        Me.gccXmtzNr.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccXmtzNr.OptionsFilter.AllowAutoFilter = False
        Me.gccXmtzNr.OptionsFilter.AllowFilter = False
        Me.gccXmtzNr.Visible = True
        Me.gccXmtzNr.VisibleIndex = 1
        Me.gccXmtzNr.Width = 421
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnXmtzCall)
        Me.Panel1.Controls.Add(Me.btnXmtzDown)
        Me.Panel1.Controls.Add(Me.btnXmtzUp)
        Me.Panel1.Controls.Add(Me.btnDeleteXmtz)
        Me.Panel1.Controls.Add(Me.btnAddXmtz)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 156)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1184, 34)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Location = New System.Drawing.Point(0, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1184, 2)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Label1"
        '
        'btnXmtzCall
        '
        Me.btnXmtzCall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzCall.Location = New System.Drawing.Point(252, 5)
        Me.btnXmtzCall.Name = "btnXmtzCall"
        Me.btnXmtzCall.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzCall.TabIndex = 14
        Me.btnXmtzCall.Text = "调用"
        Me.btnXmtzCall.UseVisualStyleBackColor = True
        Me.btnXmtzCall.Visible = False
        '
        'btnXmtzDown
        '
        Me.btnXmtzDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzDown.Location = New System.Drawing.Point(192, 5)
        Me.btnXmtzDown.Name = "btnXmtzDown"
        Me.btnXmtzDown.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzDown.TabIndex = 13
        Me.btnXmtzDown.Text = "下移"
        Me.btnXmtzDown.UseVisualStyleBackColor = True
        '
        'btnXmtzUp
        '
        Me.btnXmtzUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnXmtzUp.Location = New System.Drawing.Point(132, 5)
        Me.btnXmtzUp.Name = "btnXmtzUp"
        Me.btnXmtzUp.Size = New System.Drawing.Size(54, 23)
        Me.btnXmtzUp.TabIndex = 12
        Me.btnXmtzUp.Text = "上移"
        Me.btnXmtzUp.UseVisualStyleBackColor = True
        '
        'btnDeleteXmtz
        '
        Me.btnDeleteXmtz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteXmtz.Location = New System.Drawing.Point(72, 5)
        Me.btnDeleteXmtz.Name = "btnDeleteXmtz"
        Me.btnDeleteXmtz.Size = New System.Drawing.Size(54, 23)
        Me.btnDeleteXmtz.TabIndex = 10
        Me.btnDeleteXmtz.Text = "删除"
        Me.btnDeleteXmtz.UseVisualStyleBackColor = True
        '
        'btnAddXmtz
        '
        Me.btnAddXmtz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddXmtz.Location = New System.Drawing.Point(12, 5)
        Me.btnAddXmtz.Name = "btnAddXmtz"
        Me.btnAddXmtz.Size = New System.Drawing.Size(54, 23)
        Me.btnAddXmtz.TabIndex = 9
        Me.btnAddXmtz.Text = "增加"
        Me.btnAddXmtz.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(731, 7)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "删除行"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ApplyBillRuleFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1184, 697)
        Me.Controls.Add(Me.canterPanel)
        Me.Controls.Add(Me.buttomPanel)
        Me.Controls.Add(Me.topPanel)
        Me.KeyPreview = True
        Me.Name = "ApplyBillRuleFrm"
        Me.ShowIcon = False
        Me.Text = "表格清单规则配置"
        Me.topPanel.ResumeLayout(False)
        Me.buttomPanel.ResumeLayout(False)
        Me.canterPanel.ResumeLayout(False)
        CType(Me.gcBillRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwBillRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboSpecialty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboElement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribtnRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboFb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ricboBill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ribtnAddParam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CharacterPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.gcXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvXmtz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riceIsCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
