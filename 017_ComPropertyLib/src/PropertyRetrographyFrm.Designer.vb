<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyRetrographyFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbOptionalField = New DevExpress.XtraEditors.ListBoxControl()
        Me.txt_search = New DevExpress.XtraEditors.SearchControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lbSelectedField = New DevExpress.XtraEditors.ListBoxControl()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDele = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnProperCheck = New System.Windows.Forms.Button()
        Me.btnLoadConfiguration = New System.Windows.Forms.Button()
        Me.btnSaveConfiguration = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.lbOptionalField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txt_search.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.lbSelectedField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeList1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxEdit1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(219, 418)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "类别"
        '
        'TreeList1
        '
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList1.Location = New System.Drawing.Point(8, 53)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsBehavior.Editable = False
        Me.TreeList1.OptionsView.ShowCheckBoxes = True
        Me.TreeList1.OptionsView.ShowColumns = False
        Me.TreeList1.OptionsView.ShowFirstLines = False
        Me.TreeList1.OptionsView.ShowHorzLines = False
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.Size = New System.Drawing.Size(205, 359)
        Me.TreeList1.TabIndex = 4
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "TreeListColumn1"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "过滤器"
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(53, 23)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(150, 20)
        Me.ComboBoxEdit1.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbOptionalField)
        Me.GroupBox2.Controls.Add(Me.txt_search)
        Me.GroupBox2.Location = New System.Drawing.Point(239, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 418)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "可选字段"
        '
        'lbOptionalField
        '
        Me.lbOptionalField.Location = New System.Drawing.Point(9, 53)
        Me.lbOptionalField.Name = "lbOptionalField"
        Me.lbOptionalField.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbOptionalField.Size = New System.Drawing.Size(181, 359)
        Me.lbOptionalField.TabIndex = 2
        '
        'txt_search
        '
        Me.txt_search.Location = New System.Drawing.Point(9, 23)
        Me.txt_search.Name = "txt_search"
        Me.txt_search.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Repository.ClearButton(), New DevExpress.XtraEditors.Repository.SearchButton()})
        Me.txt_search.Properties.NullValuePrompt = "搜索"
        Me.txt_search.Size = New System.Drawing.Size(181, 20)
        Me.txt_search.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lbSelectedField)
        Me.GroupBox3.Location = New System.Drawing.Point(545, 13)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 418)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "已选字段"
        '
        'lbSelectedField
        '
        Me.lbSelectedField.Location = New System.Drawing.Point(6, 26)
        Me.lbSelectedField.Name = "lbSelectedField"
        Me.lbSelectedField.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbSelectedField.Size = New System.Drawing.Size(188, 386)
        Me.lbSelectedField.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(452, 140)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "添加->"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDele
        '
        Me.btnDele.Location = New System.Drawing.Point(452, 169)
        Me.btnDele.Name = "btnDele"
        Me.btnDele.Size = New System.Drawing.Size(75, 23)
        Me.btnDele.TabIndex = 2
        Me.btnDele.Text = "<-删除"
        Me.btnDele.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(452, 280)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.Text = "全选->"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(452, 309)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "<-全清"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnProperCheck
        '
        Me.btnProperCheck.Location = New System.Drawing.Point(254, 446)
        Me.btnProperCheck.Name = "btnProperCheck"
        Me.btnProperCheck.Size = New System.Drawing.Size(75, 23)
        Me.btnProperCheck.TabIndex = 3
        Me.btnProperCheck.Text = "属性检查"
        Me.btnProperCheck.UseVisualStyleBackColor = True
        Me.btnProperCheck.Visible = False
        '
        'btnLoadConfiguration
        '
        Me.btnLoadConfiguration.Location = New System.Drawing.Point(335, 446)
        Me.btnLoadConfiguration.Name = "btnLoadConfiguration"
        Me.btnLoadConfiguration.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadConfiguration.TabIndex = 3
        Me.btnLoadConfiguration.Text = "载入配置"
        Me.btnLoadConfiguration.UseVisualStyleBackColor = True
        '
        'btnSaveConfiguration
        '
        Me.btnSaveConfiguration.Location = New System.Drawing.Point(416, 446)
        Me.btnSaveConfiguration.Name = "btnSaveConfiguration"
        Me.btnSaveConfiguration.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveConfiguration.TabIndex = 3
        Me.btnSaveConfiguration.Text = "保存配置"
        Me.btnSaveConfiguration.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(585, 446)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "导出Excel"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(502, 446)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "导入Excel"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(667, 446)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'PropertyRetrographyFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 481)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnSaveConfiguration)
        Me.Controls.Add(Me.btnLoadConfiguration)
        Me.Controls.Add(Me.btnProperCheck)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnDele)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertyRetrographyFrm"
        Me.Text = "属性反写"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.lbOptionalField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txt_search.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.lbSelectedField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnDele As Button
    Friend WithEvents btnSelectAll As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents btnProperCheck As Button
    Friend WithEvents btnLoadConfiguration As Button
    Friend WithEvents btnSaveConfiguration As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnImport As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents txt_search As DevExpress.XtraEditors.SearchControl
    Friend WithEvents lbOptionalField As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents lbSelectedField As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
