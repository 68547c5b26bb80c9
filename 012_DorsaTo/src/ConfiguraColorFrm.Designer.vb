<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfiguraColorFrm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gcColorSetting = New DevExpress.XtraGrid.GridControl()
        Me.gvwColorSetting = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcMinHeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcMaxHeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.gdcFillColor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColorPickEdit = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.gdcFillIcon = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.DelBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCannel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.AddBtn = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gcColorSetting)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DelBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCannel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOk)
        Me.SplitContainer1.Panel2.Controls.Add(Me.AddBtn)
        Me.SplitContainer1.Size = New System.Drawing.Size(480, 291)
        Me.SplitContainer1.SplitterDistance = 248
        Me.SplitContainer1.TabIndex = 0
        '
        'gcColorSetting
        '
        Me.gcColorSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcColorSetting.Location = New System.Drawing.Point(0, 0)
        Me.gcColorSetting.MainView = Me.gvwColorSetting
        Me.gcColorSetting.Name = "gcColorSetting"
        Me.gcColorSetting.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ColorPickEdit, Me.ComboBox, Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2})
        Me.gcColorSetting.Size = New System.Drawing.Size(480, 248)
        Me.gcColorSetting.TabIndex = 0
        Me.gcColorSetting.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwColorSetting})
        '
        'gvwColorSetting
        '
        Me.gvwColorSetting.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcMinHeight, Me.gdcMaxHeight, Me.gdcFillColor, Me.gdcFillIcon})
        Me.gvwColorSetting.GridControl = Me.gcColorSetting
        Me.gvwColorSetting.Name = "gvwColorSetting"
        Me.gvwColorSetting.OptionsCustomization.AllowColumnMoving = False
        Me.gvwColorSetting.OptionsCustomization.AllowFilter = False
        Me.gvwColorSetting.OptionsView.ShowGroupPanel = False
        Me.gvwColorSetting.OptionsView.ShowIndicator = False
        Me.gvwColorSetting.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcMinHeight, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gdcMinHeight
        '
        Me.gdcMinHeight.Caption = "净高(mm)>"
        Me.gdcMinHeight.ColumnEdit = Me.RepositoryItemTextEdit2
        Me.gdcMinHeight.FieldName = "HeightMin"
        Me.gdcMinHeight.Name = "gdcMinHeight"
        Me.gdcMinHeight.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.gdcMinHeight.Visible = True
        Me.gdcMinHeight.VisibleIndex = 0
        Me.gdcMinHeight.Width = 115
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Mask.EditMask = "\+?[1-9][0-9]*"
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'gdcMaxHeight
        '
        Me.gdcMaxHeight.Caption = "净高(mm)<="
        Me.gdcMaxHeight.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.gdcMaxHeight.FieldName = "HeightMax"
        Me.gdcMaxHeight.Name = "gdcMaxHeight"
        Me.gdcMaxHeight.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcMaxHeight.Visible = True
        Me.gdcMaxHeight.VisibleIndex = 1
        Me.gdcMaxHeight.Width = 115
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Mask.EditMask = "\+?[1-9][0-9]*"
        Me.RepositoryItemTextEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'gdcFillColor
        '
        Me.gdcFillColor.Caption = "填充颜色"
        Me.gdcFillColor.ColumnEdit = Me.ColorPickEdit
        Me.gdcFillColor.FieldName = "Fillcolor"
        Me.gdcFillColor.Name = "gdcFillColor"
        Me.gdcFillColor.Visible = True
        Me.gdcFillColor.VisibleIndex = 2
        Me.gdcFillColor.Width = 157
        '
        'ColorPickEdit
        '
        Me.ColorPickEdit.AutoHeight = False
        Me.ColorPickEdit.AutomaticColor = System.Drawing.Color.Black
        Me.ColorPickEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ColorPickEdit.Name = "ColorPickEdit"
        '
        'gdcFillIcon
        '
        Me.gdcFillIcon.Caption = "填充图案"
        Me.gdcFillIcon.ColumnEdit = Me.ComboBox
        Me.gdcFillIcon.FieldName = "Fillstyle"
        Me.gdcFillIcon.Name = "gdcFillIcon"
        Me.gdcFillIcon.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.gdcFillIcon.Visible = True
        Me.gdcFillIcon.VisibleIndex = 3
        Me.gdcFillIcon.Width = 100
        '
        'ComboBox
        '
        Me.ComboBox.AutoHeight = False
        Me.ComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox.DropDownRows = 10
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'DelBtn
        '
        Me.DelBtn.Location = New System.Drawing.Point(65, 7)
        Me.DelBtn.Name = "DelBtn"
        Me.DelBtn.Size = New System.Drawing.Size(52, 23)
        Me.DelBtn.TabIndex = 1
        Me.DelBtn.Text = "删除"
        '
        'btnCannel
        '
        Me.btnCannel.Location = New System.Drawing.Point(415, 7)
        Me.btnCannel.Name = "btnCannel"
        Me.btnCannel.Size = New System.Drawing.Size(52, 23)
        Me.btnCannel.TabIndex = 0
        Me.btnCannel.Text = "取消"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(357, 7)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(52, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "确定"
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(9, 7)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(52, 23)
        Me.AddBtn.TabIndex = 0
        Me.AddBtn.Text = "添加"
        '
        'ConfiguraColorFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 291)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfiguraColorFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "配色方案"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gcColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwColorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gcColorSetting As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwColorSetting As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcFillColor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcFillIcon As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DelBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ColorPickEdit As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents ComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents gdcMaxHeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcMinHeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnCannel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
End Class
