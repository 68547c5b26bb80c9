<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyTo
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
        Me.components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        Me.gcAccount = New DevExpress.XtraGrid.GridControl()
        Me.gvAccount = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gccId = New DevExpress.XtraGrid.Columns.GridColumn()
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
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(315, 439)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(51, 21)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(395, 439)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(51, 21)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'gcAccount
        '
        Me.gcAccount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        GridLevelNode1.RelationName = "Level1"
        Me.gcAccount.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.gcAccount.Location = New System.Drawing.Point(12, 73)
        Me.gcAccount.MainView = Me.gvAccount
        Me.gcAccount.Name = "gcAccount"
        Me.gcAccount.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cbxFenBu, Me.cbxCountItem, Me.cbxQingdan, Me.RepositoryItemComboBox1, Me.cbxAddstr, Me.RepositoryItemCheckEdit1})
        Me.gcAccount.Size = New System.Drawing.Size(436, 354)
        Me.gcAccount.TabIndex = 11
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
        Me.gvAccount.OptionsSelection.MultiSelect = True
        Me.gvAccount.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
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
        Me.gccQd_no.Caption = "清单编码"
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
        Me.gccQd_name.Caption = "清单名称"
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
        Me.gccQd_dw.FieldName = "Unit"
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
        Me.cbxCountItem.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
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
        Me.cbxQingdan.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'cbxAddstr
        '
        Me.cbxAddstr.AutoHeight = False
        Me.cbxAddstr.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbxAddstr.Name = "cbxAddstr"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 443)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(179, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "备注：按住shift或ctrl支持多选"
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(74, 51)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox5.TabIndex = 39
        Me.CheckBox5.Text = "项目特征"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(152, 51)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox1.TabIndex = 40
        Me.CheckBox1.Text = "规则名称"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(230, 51)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox2.TabIndex = 41
        Me.CheckBox2.Text = "分部名称"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(308, 51)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox3.TabIndex = 42
        Me.CheckBox3.Text = "清单"
        Me.CheckBox3.UseVisualStyleBackColor = False
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(95, 26)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(253, 20)
        Me.ComboBox1.TabIndex = 44
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "源清单："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(79, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 12)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "                   "
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(74, 30)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox4.TabIndex = 47
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CopyTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(460, 466)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.gcAccount)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyTo"
        Me.Text = "复制到"
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gcAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAccount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxCountItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxFenBu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxQingdan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxAddstr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents gcAccount As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAccount As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gccId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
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
    Friend WithEvents Label3 As Label
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CheckBox4 As CheckBox
End Class
