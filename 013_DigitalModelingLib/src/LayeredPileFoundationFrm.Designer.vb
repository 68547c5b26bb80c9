<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayeredPileFoundationFrm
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
        Me.btnColorSetting = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStart = New DevExpress.XtraEditors.SimpleButton()
        Me.btnImport = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOutput = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gcColorSetting = New DevExpress.XtraGrid.GridControl()
        Me.gvwColorSetting = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcH = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcBottomDepth = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcNameOfRockSoil = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcLayerNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.ColorPickEdit = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.ComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CbMatchName = New System.Windows.Forms.ComboBox()
        Me.btnUpdateColor = New DevExpress.XtraEditors.SimpleButton()
        Me.BtnFind = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClear = New DevExpress.XtraEditors.SimpleButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnColorSetting
        '
        Me.btnColorSetting.Location = New System.Drawing.Point(256, 444)
        Me.btnColorSetting.Name = "btnColorSetting"
        Me.btnColorSetting.Size = New System.Drawing.Size(95, 23)
        Me.btnColorSetting.TabIndex = 1
        Me.btnColorSetting.Text = "颜色设置"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(643, 444)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "生成三维几何"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(13, 12)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(85, 23)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "导入Excel"
        '
        'btnOutput
        '
        Me.btnOutput.Location = New System.Drawing.Point(104, 12)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(85, 23)
        Me.btnOutput.TabIndex = 3
        Me.btnOutput.Text = "导出Excel"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(13, 444)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 4
        Me.SimpleButton1.Text = "全选"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(94, 444)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton2.TabIndex = 5
        Me.SimpleButton2.Text = "反选"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gcColorSetting)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(705, 339)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "桩数据"
        '
        'gcColorSetting
        '
        Me.gcColorSetting.Location = New System.Drawing.Point(6, 20)
        Me.gcColorSetting.MainView = Me.gvwColorSetting
        Me.gcColorSetting.Name = "gcColorSetting"
        Me.gcColorSetting.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ColorPickEdit, Me.ComboBox, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5})
        Me.gcColorSetting.Size = New System.Drawing.Size(693, 313)
        Me.gcColorSetting.TabIndex = 6
        Me.gcColorSetting.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwColorSetting})
        '
        'gvwColorSetting
        '
        Me.gvwColorSetting.Appearance.FocusedCell.BackColor = System.Drawing.Color.RoyalBlue
        Me.gvwColorSetting.Appearance.FocusedCell.BackColor2 = System.Drawing.Color.RoyalBlue
        Me.gvwColorSetting.Appearance.FocusedCell.BorderColor = System.Drawing.Color.RoyalBlue
        Me.gvwColorSetting.Appearance.FocusedCell.Options.UseBackColor = True
        Me.gvwColorSetting.Appearance.FocusedCell.Options.UseBorderColor = True
        Me.gvwColorSetting.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcId, Me.gdcH, Me.gdcBottomDepth, Me.gdcNameOfRockSoil, Me.gdcLayerNumber})
        Me.gvwColorSetting.GridControl = Me.gcColorSetting
        Me.gvwColorSetting.Name = "gvwColorSetting"
        Me.gvwColorSetting.OptionsCustomization.AllowColumnMoving = False
        Me.gvwColorSetting.OptionsCustomization.AllowFilter = False
        Me.gvwColorSetting.OptionsSelection.CheckBoxSelectorColumnWidth = 40
        Me.gvwColorSetting.OptionsSelection.MultiSelect = True
        Me.gvwColorSetting.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.gvwColorSetting.OptionsView.ShowGroupPanel = False
        Me.gvwColorSetting.OptionsView.ShowIndicator = False
        Me.gvwColorSetting.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcId, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gdcId
        '
        Me.gdcId.Caption = "管径"
        Me.gdcId.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.gdcId.FieldName = "D"
        Me.gdcId.Name = "gdcId"
        Me.gdcId.OptionsColumn.AllowEdit = False
        Me.gdcId.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcId.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcId.Visible = True
        Me.gdcId.VisibleIndex = 1
        Me.gdcId.Width = 200
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'gdcH
        '
        Me.gdcH.Caption = "桩长"
        Me.gdcH.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.gdcH.FieldName = "H"
        Me.gdcH.Name = "gdcH"
        Me.gdcH.OptionsColumn.AllowEdit = False
        Me.gdcH.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcH.Visible = True
        Me.gdcH.VisibleIndex = 2
        Me.gdcH.Width = 93
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'gdcBottomDepth
        '
        Me.gdcBottomDepth.Caption = "桩底标高"
        Me.gdcBottomDepth.ColumnEdit = Me.RepositoryItemTextEdit3
        Me.gdcBottomDepth.FieldName = "BottomDepth"
        Me.gdcBottomDepth.Name = "gdcBottomDepth"
        Me.gdcBottomDepth.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcBottomDepth.Visible = True
        Me.gdcBottomDepth.VisibleIndex = 3
        Me.gdcBottomDepth.Width = 93
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Mask.EditMask = "n2"
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'gdcNameOfRockSoil
        '
        Me.gdcNameOfRockSoil.Caption = "岩土名称"
        Me.gdcNameOfRockSoil.ColumnEdit = Me.RepositoryItemTextEdit4
        Me.gdcNameOfRockSoil.FieldName = "NameOfRockSoil"
        Me.gdcNameOfRockSoil.Name = "gdcNameOfRockSoil"
        Me.gdcNameOfRockSoil.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcNameOfRockSoil.Visible = True
        Me.gdcNameOfRockSoil.VisibleIndex = 5
        Me.gdcNameOfRockSoil.Width = 155
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'gdcLayerNumber
        '
        Me.gdcLayerNumber.Caption = "分层号"
        Me.gdcLayerNumber.ColumnEdit = Me.RepositoryItemTextEdit5
        Me.gdcLayerNumber.FieldName = "LayerNumber"
        Me.gdcLayerNumber.Name = "gdcLayerNumber"
        Me.gdcLayerNumber.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcLayerNumber.Visible = True
        Me.gdcLayerNumber.VisibleIndex = 4
        Me.gdcLayerNumber.Width = 110
        '
        'RepositoryItemTextEdit5
        '
        Me.RepositoryItemTextEdit5.AutoHeight = False
        Me.RepositoryItemTextEdit5.Name = "RepositoryItemTextEdit5"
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 390)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "名称匹配（如：D，H）"
        '
        'CbMatchName
        '
        Me.CbMatchName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbMatchName.FormattingEnabled = True
        Me.CbMatchName.Location = New System.Drawing.Point(137, 387)
        Me.CbMatchName.Name = "CbMatchName"
        Me.CbMatchName.Size = New System.Drawing.Size(214, 20)
        Me.CbMatchName.TabIndex = 8
        '
        'btnUpdateColor
        '
        Me.btnUpdateColor.Location = New System.Drawing.Point(357, 444)
        Me.btnUpdateColor.Name = "btnUpdateColor"
        Me.btnUpdateColor.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdateColor.TabIndex = 9
        Me.btnUpdateColor.Text = "更新颜色"
        '
        'BtnFind
        '
        Me.BtnFind.Location = New System.Drawing.Point(643, 12)
        Me.BtnFind.Name = "BtnFind"
        Me.BtnFind.Size = New System.Drawing.Size(75, 23)
        Me.BtnFind.TabIndex = 10
        Me.BtnFind.Text = "查找"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(175, 444)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "清空"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(13, 417)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(132, 16)
        Me.CheckBox1.TabIndex = 12
        Me.CheckBox1.Text = "只有钢筋笼将填充成黑"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LayeredPileFoundationFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(730, 479)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.BtnFind)
        Me.Controls.Add(Me.btnUpdateColor)
        Me.Controls.Add(Me.CbMatchName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.SimpleButton2)
        Me.Controls.Add(Me.SimpleButton1)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnColorSetting)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayeredPileFoundationFrm"
        Me.ShowIcon = False
        Me.Text = "桩分层算量"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnColorSetting As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnImport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOutput As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CbMatchName As System.Windows.Forms.ComboBox
    Friend WithEvents gcColorSetting As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwColorSetting As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents gdcH As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColorPickEdit As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents ComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents gdcBottomDepth As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcNameOfRockSoil As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents btnUpdateColor As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BtnFind As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdcLayerNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemTextEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
End Class
