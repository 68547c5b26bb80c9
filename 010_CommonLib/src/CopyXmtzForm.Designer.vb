<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyXmtzForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gcAccount = New DevExpress.XtraGrid.GridControl()
        Me.gvAccount = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gccId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gccIsCheck = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.gccQd_no = New DevExpress.XtraGrid.Columns.GridColumn()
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
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "源清单项:"
        '
        'btnCannel
        '
        Me.btnCannel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCannel.Location = New System.Drawing.Point(422, 345)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(59, 23)
        Me.btnCannel.TabIndex = 6
        Me.btnCannel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(357, 345)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(59, 23)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "确认"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 356)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "按住shift或ctrl支持多选"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(75, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "源清单项"
        '
        'gcAccount
        '
        Me.gcAccount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcAccount.Location = New System.Drawing.Point(3, 23)
        Me.gcAccount.MainView = Me.gvAccount
        Me.gcAccount.Name = "gcAccount"
        Me.gcAccount.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxFenBu, Me.cbxCountItem, Me.cbxQingdan, Me.RepositoryItemComboBox1, Me.cbxAddstr, Me.RepositoryItemCheckEdit1})
        Me.gcAccount.Size = New System.Drawing.Size(488, 316)
        Me.gcAccount.TabIndex = 10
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
        Me.gvAccount.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gccId, Me.gccIsCheck, Me.gccQd_no, Me.gccQd_name, Me.gccQd_dw, Me.gccCountitem, Me.gccFenBuName, Me.gccProperty, Me.gccAddstr, Me.gccCalcrule, Me.gccExpress, Me.gccQingDan})
        Me.gvAccount.GridControl = Me.gcAccount
        Me.gvAccount.Name = "gvAccount"
        Me.gvAccount.OptionsCustomization.AllowColumnMoving = False
        Me.gvAccount.OptionsSelection.MultiSelect = True
        Me.gvAccount.OptionsView.ShowGroupPanel = False
        Me.gvAccount.OptionsView.ShowIndicator = False
        '
        'gccId
        '
        Me.gccId.Caption = "id"
        Me.gccId.FieldName = "id"
        Me.gccId.Name = "gccId"
        '
        'gccIsCheck
        '
        Me.gccIsCheck.Caption = "  "
        Me.gccIsCheck.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.gccIsCheck.FieldName = "IsCheck"
        Me.gccIsCheck.MaxWidth = 30
        Me.gccIsCheck.MinWidth = 30
        Me.gccIsCheck.Name = "gccIsCheck"
        Me.gccIsCheck.OptionsColumn.AllowEdit = False
        Me.gccIsCheck.Visible = True
        Me.gccIsCheck.VisibleIndex = 0
        Me.gccIsCheck.Width = 30
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'gccQd_no
        '
        Me.gccQd_no.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQd_no.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQd_no.Caption = "编码"
        Me.gccQd_no.FieldName = "qd_no"
        Me.gccQd_no.Name = "gccQd_no"
        Me.gccQd_no.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_no.OptionsColumn.ReadOnly = True
        Me.gccQd_no.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_no.OptionsFilter.AllowFilter = False
        Me.gccQd_no.Visible = True
        Me.gccQd_no.VisibleIndex = 1
        Me.gccQd_no.Width = 153
        '
        'gccQd_name
        '
        Me.gccQd_name.AppearanceHeader.Options.UseTextOptions = True
        Me.gccQd_name.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gccQd_name.Caption = "清单/定额名称"
        Me.gccQd_name.FieldName = "qd_name"
        Me.gccQd_name.Name = "gccQd_name"
        Me.gccQd_name.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gccQd_name.OptionsColumn.ReadOnly = True
        Me.gccQd_name.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_name.OptionsFilter.AllowFilter = False
        Me.gccQd_name.Visible = True
        Me.gccQd_name.VisibleIndex = 2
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
        Me.gccQd_dw.OptionsColumn.ReadOnly = True
        Me.gccQd_dw.OptionsFilter.AllowAutoFilter = False
        Me.gccQd_dw.OptionsFilter.AllowFilter = False
        Me.gccQd_dw.Visible = True
        Me.gccQd_dw.VisibleIndex = 3
        Me.gccQd_dw.Width = 91
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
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
        'CopyXmtzForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCannel
        Me.ClientSize = New System.Drawing.Size(493, 377)
        Me.Controls.Add(Me.gcAccount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCannel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyXmtzForm"
        Me.Text = "复制"
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents gcAccount As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAccount As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gccId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_no As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_name As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQd_dw As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gccCountitem As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxCountItem As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gccFenBuName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxFenBu As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gccProperty As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccAddstr As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccCalcrule As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccExpress As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gccQingDan As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cbxQingdan As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cbxAddstr As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents gccIsCheck As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
