<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpansionJointPreviewFrm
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
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.图层名称 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.图层颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.分隔缝族类型 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.生成的分隔缝颜色 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemColorEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorEdit()
        Me.RepositoryItemColorPickEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.btn_allSelect = New System.Windows.Forms.Button()
        Me.btn_unAllSelect = New System.Windows.Forms.Button()
        Me.btn_batch = New System.Windows.Forms.Button()
        Me.btn_import = New System.Windows.Forms.Button()
        Me.btn_export = New System.Windows.Forms.Button()
        Me.btn_back = New System.Windows.Forms.Button()
        Me.btn_change = New System.Windows.Forms.Button()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        '
        '
        '
        Me.GridControl1.EmbeddedNavigator.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GridControl1.Location = New System.Drawing.Point(8, 45)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemComboBox1, Me.RepositoryItemColorEdit1, Me.RepositoryItemColorPickEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(587, 268)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.图层名称, Me.图层颜色, Me.分隔缝族类型, Me.生成的分隔缝颜色})
        Me.GridView1.DetailHeight = 349
        Me.GridView1.FixedLineWidth = 1
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        '图层名称
        '
        Me.图层名称.Caption = "图层名称"
        Me.图层名称.FieldName = "LayerName"
        Me.图层名称.Name = "图层名称"
        Me.图层名称.OptionsColumn.AllowEdit = False
        Me.图层名称.Visible = True
        Me.图层名称.VisibleIndex = 0
        Me.图层名称.Width = 74
        '
        '图层颜色
        '
        Me.图层颜色.Caption = "图层颜色"
        Me.图层颜色.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.图层颜色.FieldName = "LayerColor"
        Me.图层颜色.Name = "图层颜色"
        Me.图层颜色.OptionsColumn.AllowEdit = False
        Me.图层颜色.Visible = True
        Me.图层颜色.VisibleIndex = 1
        Me.图层颜色.Width = 74
        '
        '分隔缝族类型
        '
        Me.分隔缝族类型.Caption = "分隔缝族类型"
        Me.分隔缝族类型.ColumnEdit = Me.RepositoryItemComboBox1
        Me.分隔缝族类型.FieldName = "ExpansionJointName"
        Me.分隔缝族类型.Name = "分隔缝族类型"
        Me.分隔缝族类型.Visible = True
        Me.分隔缝族类型.VisibleIndex = 2
        Me.分隔缝族类型.Width = 74
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        '生成的分隔缝颜色
        '
        Me.生成的分隔缝颜色.Caption = "生成的分隔缝颜色"
        Me.生成的分隔缝颜色.ColumnEdit = Me.RepositoryItemColorEdit1
        Me.生成的分隔缝颜色.FieldName = "ChangeColor"
        Me.生成的分隔缝颜色.Name = "生成的分隔缝颜色"
        Me.生成的分隔缝颜色.Visible = True
        Me.生成的分隔缝颜色.VisibleIndex = 3
        Me.生成的分隔缝颜色.Width = 74
        '
        'RepositoryItemColorEdit1
        '
        Me.RepositoryItemColorEdit1.AutoHeight = False
        Me.RepositoryItemColorEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorEdit1.Name = "RepositoryItemColorEdit1"
        '
        'RepositoryItemColorPickEdit1
        '
        Me.RepositoryItemColorPickEdit1.AutoHeight = False
        Me.RepositoryItemColorPickEdit1.AutomaticColor = System.Drawing.Color.Black
        Me.RepositoryItemColorPickEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemColorPickEdit1.Name = "RepositoryItemColorPickEdit1"
        '
        'btn_allSelect
        '
        Me.btn_allSelect.Location = New System.Drawing.Point(193, 12)
        Me.btn_allSelect.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_allSelect.Name = "btn_allSelect"
        Me.btn_allSelect.Size = New System.Drawing.Size(74, 23)
        Me.btn_allSelect.TabIndex = 1
        Me.btn_allSelect.Text = "全选"
        Me.btn_allSelect.UseVisualStyleBackColor = True
        '
        'btn_unAllSelect
        '
        Me.btn_unAllSelect.Location = New System.Drawing.Point(274, 12)
        Me.btn_unAllSelect.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_unAllSelect.Name = "btn_unAllSelect"
        Me.btn_unAllSelect.Size = New System.Drawing.Size(74, 23)
        Me.btn_unAllSelect.TabIndex = 1
        Me.btn_unAllSelect.Text = "全不选"
        Me.btn_unAllSelect.UseVisualStyleBackColor = True
        '
        'btn_batch
        '
        Me.btn_batch.Location = New System.Drawing.Point(355, 12)
        Me.btn_batch.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_batch.Name = "btn_batch"
        Me.btn_batch.Size = New System.Drawing.Size(74, 23)
        Me.btn_batch.TabIndex = 1
        Me.btn_batch.Text = "批量修改"
        Me.btn_batch.UseVisualStyleBackColor = True
        '
        'btn_import
        '
        Me.btn_import.Location = New System.Drawing.Point(436, 12)
        Me.btn_import.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_import.Name = "btn_import"
        Me.btn_import.Size = New System.Drawing.Size(74, 23)
        Me.btn_import.TabIndex = 1
        Me.btn_import.Text = "导入"
        Me.btn_import.UseVisualStyleBackColor = True
        '
        'btn_export
        '
        Me.btn_export.Location = New System.Drawing.Point(517, 12)
        Me.btn_export.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_export.Name = "btn_export"
        Me.btn_export.Size = New System.Drawing.Size(74, 23)
        Me.btn_export.TabIndex = 1
        Me.btn_export.Text = "导出"
        Me.btn_export.UseVisualStyleBackColor = True
        '
        'btn_back
        '
        Me.btn_back.Location = New System.Drawing.Point(8, 323)
        Me.btn_back.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_back.Name = "btn_back"
        Me.btn_back.Size = New System.Drawing.Size(74, 23)
        Me.btn_back.TabIndex = 2
        Me.btn_back.Text = "返回上一级"
        Me.btn_back.UseVisualStyleBackColor = True
        '
        'btn_change
        '
        Me.btn_change.Location = New System.Drawing.Point(516, 323)
        Me.btn_change.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btn_change.Name = "btn_change"
        Me.btn_change.Size = New System.Drawing.Size(74, 23)
        Me.btn_change.TabIndex = 2
        Me.btn_change.Text = "生成构件"
        Me.btn_change.UseVisualStyleBackColor = True
        '
        'ExpansionJointPreviewFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(602, 355)
        Me.Controls.Add(Me.btn_change)
        Me.Controls.Add(Me.btn_back)
        Me.Controls.Add(Me.btn_export)
        Me.Controls.Add(Me.btn_import)
        Me.Controls.Add(Me.btn_batch)
        Me.Controls.Add(Me.btn_unAllSelect)
        Me.Controls.Add(Me.btn_allSelect)
        Me.Controls.Add(Me.GridControl1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.Name = "ExpansionJointPreviewFrm"
        Me.Text = "分隔缝转化预览"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemColorPickEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btn_allSelect As Button
    Friend WithEvents btn_unAllSelect As Button
    Friend WithEvents btn_batch As Button
    Friend WithEvents btn_import As Button
    Friend WithEvents btn_export As Button
    Friend WithEvents btn_back As Button
    Friend WithEvents btn_change As Button
    Friend WithEvents 图层名称 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 图层颜色 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 分隔缝族类型 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents 生成的分隔缝颜色 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemColorEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemColorEdit
    Friend WithEvents RepositoryItemColorPickEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
End Class
