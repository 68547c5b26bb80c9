<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayeredColorSetting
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
        Me.BtnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.BtnImport = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOutput = New DevExpress.XtraEditors.SimpleButton()
        Me.btnChange = New DevExpress.XtraEditors.SimpleButton()
        Me.gcColorSetting = New DevExpress.XtraGrid.GridControl()
        Me.gvwColorSetting = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcMinHeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcFillColor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColorPickEdit = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.ComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.DelBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.AddBtn = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(336, 448)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "确定"
        '
        'BtnImport
        '
        Me.BtnImport.Location = New System.Drawing.Point(12, 12)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(85, 23)
        Me.BtnImport.TabIndex = 2
        Me.BtnImport.Text = "导入配色方案"
        '
        'btnOutput
        '
        Me.btnOutput.Location = New System.Drawing.Point(245, 448)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(85, 23)
        Me.btnOutput.TabIndex = 3
        Me.btnOutput.Text = "导出配色方案"
        '
        'btnChange
        '
        Me.btnChange.Location = New System.Drawing.Point(336, 12)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(75, 23)
        Me.btnChange.TabIndex = 4
        Me.btnChange.Text = "状态切换"
        Me.btnChange.Visible = False
        '
        'gcColorSetting
        '
        Me.gcColorSetting.Location = New System.Drawing.Point(12, 41)
        Me.gcColorSetting.MainView = Me.gvwColorSetting
        Me.gcColorSetting.Name = "gcColorSetting"
        Me.gcColorSetting.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ColorPickEdit, Me.ComboBox, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2})
        Me.gcColorSetting.Size = New System.Drawing.Size(399, 401)
        Me.gcColorSetting.TabIndex = 5
        Me.gcColorSetting.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwColorSetting})
        '
        'gvwColorSetting
        '
        Me.gvwColorSetting.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcMinHeight, Me.gdcFillColor})
        Me.gvwColorSetting.GridControl = Me.gcColorSetting
        Me.gvwColorSetting.Name = "gvwColorSetting"
        Me.gvwColorSetting.OptionsCustomization.AllowColumnMoving = False
        Me.gvwColorSetting.OptionsCustomization.AllowFilter = False
        Me.gvwColorSetting.OptionsSelection.MultiSelect = True
        Me.gvwColorSetting.OptionsView.ShowGroupPanel = False
        Me.gvwColorSetting.OptionsView.ShowIndicator = False
        Me.gvwColorSetting.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcMinHeight, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gdcMinHeight
        '
        Me.gdcMinHeight.Caption = "名称"
        Me.gdcMinHeight.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.gdcMinHeight.FieldName = "Name"
        Me.gdcMinHeight.Name = "gdcMinHeight"
        Me.gdcMinHeight.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcMinHeight.Visible = True
        Me.gdcMinHeight.VisibleIndex = 0
        Me.gdcMinHeight.Width = 230
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Mask.EditMask = "n3"
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'gdcFillColor
        '
        Me.gdcFillColor.Caption = "填充颜色"
        Me.gdcFillColor.ColumnEdit = Me.ColorPickEdit
        Me.gdcFillColor.FieldName = "Fillcolor"
        Me.gdcFillColor.Name = "gdcFillColor"
        Me.gdcFillColor.Visible = True
        Me.gdcFillColor.VisibleIndex = 1
        Me.gdcFillColor.Width = 167
        '
        'ColorPickEdit
        '
        Me.ColorPickEdit.AutoHeight = False
        Me.ColorPickEdit.AutomaticColor = System.Drawing.Color.Black
        Me.ColorPickEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ColorPickEdit.Name = "ColorPickEdit"
        '
        'ComboBox
        '
        Me.ComboBox.AutoHeight = False
        Me.ComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox.DropDownRows = 10
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Mask.EditMask = "n3"
        Me.RepositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'DelBtn
        '
        Me.DelBtn.Location = New System.Drawing.Point(68, 448)
        Me.DelBtn.Name = "DelBtn"
        Me.DelBtn.Size = New System.Drawing.Size(52, 23)
        Me.DelBtn.TabIndex = 7
        Me.DelBtn.Text = "删除"
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(12, 448)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(52, 23)
        Me.AddBtn.TabIndex = 6
        Me.AddBtn.Text = "添加"
        '
        'LayeredColorSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 483)
        Me.Controls.Add(Me.DelBtn)
        Me.Controls.Add(Me.AddBtn)
        Me.Controls.Add(Me.gcColorSetting)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.BtnImport)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayeredColorSetting"
        Me.ShowIcon = False
        Me.Text = "颜色预设"
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BtnImport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOutput As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnChange As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gcColorSetting As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwColorSetting As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcMinHeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents gdcFillColor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColorPickEdit As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents ComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents DelBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddBtn As DevExpress.XtraEditors.SimpleButton
End Class
