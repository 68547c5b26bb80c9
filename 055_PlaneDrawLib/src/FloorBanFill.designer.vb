<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloorBanFill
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BanCon = New DevExpress.XtraGrid.GridControl()
        Me.BanView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColorPickEdit = New DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.GetOffset = New DevExpress.XtraEditors.SimpleButton()
        Me.MutiView = New DevExpress.XtraEditors.SimpleButton()
        Me.MutiViews = New DevExpress.XtraEditors.SimpleButton()
        Me.SaveExit = New DevExpress.XtraEditors.SimpleButton()
        Me.DelBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.AddBtn = New DevExpress.XtraEditors.SimpleButton()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.BanCon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BanView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 38)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BanCon)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GetOffset)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MutiView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MutiViews)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SaveExit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DelBtn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.AddBtn)
        Me.SplitContainer1.Size = New System.Drawing.Size(479, 291)
        Me.SplitContainer1.SplitterDistance = 241
        Me.SplitContainer1.TabIndex = 0
        '
        'BanCon
        '
        Me.BanCon.Location = New System.Drawing.Point(12, 12)
        Me.BanCon.MainView = Me.BanView
        Me.BanCon.Name = "BanCon"
        Me.BanCon.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ColorPickEdit, Me.ComboBox})
        Me.BanCon.Size = New System.Drawing.Size(456, 226)
        Me.BanCon.TabIndex = 0
        Me.BanCon.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.BanView})
        '
        'BanView
        '
        Me.BanView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn3, Me.GridColumn4})
        Me.BanView.GridControl = Me.BanCon
        Me.BanView.Name = "BanView"
        Me.BanView.OptionsCustomization.AllowColumnMoving = False
        Me.BanView.OptionsCustomization.AllowFilter = False
        Me.BanView.OptionsView.ShowGroupPanel = False
        Me.BanView.OptionsView.ShowIndicator = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "楼板偏移(mm)"
        Me.GridColumn1.FieldName = "Offset"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "填充颜色"
        Me.GridColumn3.ColumnEdit = Me.ColorPickEdit
        Me.GridColumn3.FieldName = "Fillcolor"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        '
        'ColorPickEdit
        '
        Me.ColorPickEdit.AutoHeight = False
        Me.ColorPickEdit.AutomaticColor = System.Drawing.Color.Black
        Me.ColorPickEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph)})
        Me.ColorPickEdit.Name = "ColorPickEdit"
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "填充图案"
        Me.GridColumn4.ColumnEdit = Me.ComboBox
        Me.GridColumn4.FieldName = "Fillstyle"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        '
        'ComboBox
        '
        Me.ComboBox.AutoHeight = False
        Me.ComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph)})
        Me.ComboBox.DropDownRows = 10
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'GetOffset
        '
        Me.GetOffset.Location = New System.Drawing.Point(145, 11)
        Me.GetOffset.Name = "GetOffset"
        Me.GetOffset.Size = New System.Drawing.Size(75, 23)
        Me.GetOffset.TabIndex = 5
        Me.GetOffset.Text = "获取数据"
        '
        'MutiView
        '
        Me.MutiView.Location = New System.Drawing.Point(394, 10)
        Me.MutiView.Name = "MutiView"
        Me.MutiView.Size = New System.Drawing.Size(75, 23)
        Me.MutiView.TabIndex = 4
        Me.MutiView.Text = "应用本视图"
        '
        'MutiViews
        '
        Me.MutiViews.Location = New System.Drawing.Point(311, 11)
        Me.MutiViews.Name = "MutiViews"
        Me.MutiViews.Size = New System.Drawing.Size(75, 23)
        Me.MutiViews.TabIndex = 3
        Me.MutiViews.Text = "应用多视图"
        '
        'SaveExit
        '
        Me.SaveExit.Location = New System.Drawing.Point(228, 11)
        Me.SaveExit.Name = "SaveExit"
        Me.SaveExit.Size = New System.Drawing.Size(75, 23)
        Me.SaveExit.TabIndex = 2
        Me.SaveExit.Text = "保存退出"
        '
        'DelBtn
        '
        Me.DelBtn.Location = New System.Drawing.Point(77, 11)
        Me.DelBtn.Name = "DelBtn"
        Me.DelBtn.Size = New System.Drawing.Size(60, 23)
        Me.DelBtn.TabIndex = 1
        Me.DelBtn.Text = "删除"
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(9, 11)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(60, 23)
        Me.AddBtn.TabIndex = 0
        Me.AddBtn.Text = "添加"
        '
        'RadioGroup1
        '
        Me.RadioGroup1.EditValue = "楼板偏移"
        Me.RadioGroup1.Location = New System.Drawing.Point(12, 4)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.RadioGroup1.Properties.Appearance.Options.UseBackColor = True
        Me.RadioGroup1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RadioGroup1.Properties.Columns = 3
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("楼板名称", "楼板名称"), New DevExpress.XtraEditors.Controls.RadioGroupItem("楼板偏移", "楼板偏移")})
        Me.RadioGroup1.Size = New System.Drawing.Size(244, 32)
        Me.RadioGroup1.TabIndex = 1
        '
        'FloorBanFill
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(479, 332)
        Me.Controls.Add(Me.RadioGroup1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FloorBanFill"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "楼板填充"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.BanCon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BanView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents BanCon As DevExpress.XtraGrid.GridControl
    Friend WithEvents BanView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MutiView As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MutiViews As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SaveExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DelBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AddBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ColorPickEdit As DevExpress.XtraEditors.Repository.RepositoryItemColorPickEdit
    Friend WithEvents GetOffset As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
End Class
