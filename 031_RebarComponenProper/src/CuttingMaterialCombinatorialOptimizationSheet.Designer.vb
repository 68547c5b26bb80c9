<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CuttingMaterialCombinatorialOptimizationSheet
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.SerialNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Specification = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RawMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CuttingMaterialCombination = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RestMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ScrapMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Note = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(639, 319)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Appearance.Row.Options.UseTextOptions = True
        Me.GridView1.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SerialNumber, Me.Specification, Me.RawMaterialLength, Me.RootNumber, Me.CuttingMaterialCombination, Me.RestMaterialLength, Me.ScrapMaterialLength, Me.Note})
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'SerialNumber
        '
        Me.SerialNumber.Caption = "序号"
        Me.SerialNumber.FieldName = "SerialNumber"
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.OptionsColumn.AllowEdit = False
        Me.SerialNumber.Visible = True
        Me.SerialNumber.VisibleIndex = 0
        Me.SerialNumber.Width = 49
        '
        'Specification
        '
        Me.Specification.Caption = "规格"
        Me.Specification.FieldName = "Specification"
        Me.Specification.Name = "Specification"
        Me.Specification.OptionsColumn.AllowEdit = False
        Me.Specification.Visible = True
        Me.Specification.VisibleIndex = 1
        Me.Specification.Width = 49
        '
        'RawMaterialLength
        '
        Me.RawMaterialLength.Caption = "原材料长度"
        Me.RawMaterialLength.FieldName = "RawMaterialLength"
        Me.RawMaterialLength.Name = "RawMaterialLength"
        Me.RawMaterialLength.OptionsColumn.AllowEdit = False
        Me.RawMaterialLength.Visible = True
        Me.RawMaterialLength.VisibleIndex = 2
        Me.RawMaterialLength.Width = 83
        '
        'RootNumber
        '
        Me.RootNumber.Caption = "根数"
        Me.RootNumber.FieldName = "RootNumber"
        Me.RootNumber.Name = "RootNumber"
        Me.RootNumber.OptionsColumn.AllowEdit = False
        Me.RootNumber.Visible = True
        Me.RootNumber.VisibleIndex = 3
        Me.RootNumber.Width = 60
        '
        'CuttingMaterialCombination
        '
        Me.CuttingMaterialCombination.Caption = "切料组合"
        Me.CuttingMaterialCombination.FieldName = "CuttingMaterialCombination"
        Me.CuttingMaterialCombination.Name = "CuttingMaterialCombination"
        Me.CuttingMaterialCombination.OptionsColumn.AllowEdit = False
        Me.CuttingMaterialCombination.Visible = True
        Me.CuttingMaterialCombination.VisibleIndex = 4
        Me.CuttingMaterialCombination.Width = 126
        '
        'RestMaterialLength
        '
        Me.RestMaterialLength.Caption = "余料长度"
        Me.RestMaterialLength.FieldName = "RestMaterialLength"
        Me.RestMaterialLength.Name = "RestMaterialLength"
        Me.RestMaterialLength.OptionsColumn.AllowEdit = False
        Me.RestMaterialLength.Visible = True
        Me.RestMaterialLength.VisibleIndex = 5
        Me.RestMaterialLength.Width = 82
        '
        'ScrapMaterialLength
        '
        Me.ScrapMaterialLength.Caption = "废料长度"
        Me.ScrapMaterialLength.FieldName = "ScrapMaterialLength"
        Me.ScrapMaterialLength.Name = "ScrapMaterialLength"
        Me.ScrapMaterialLength.OptionsColumn.AllowEdit = False
        Me.ScrapMaterialLength.Visible = True
        Me.ScrapMaterialLength.VisibleIndex = 6
        Me.ScrapMaterialLength.Width = 82
        '
        'Note
        '
        Me.Note.Caption = "注"
        Me.Note.FieldName = "Note"
        Me.Note.Name = "Note"
        Me.Note.Visible = True
        Me.Note.VisibleIndex = 7
        Me.Note.Width = 106
        '
        'CuttingMaterialCombinatorialOptimizationSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridControl1)
        Me.Name = "CuttingMaterialCombinatorialOptimizationSheet"
        Me.Size = New System.Drawing.Size(639, 319)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Specification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RawMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CuttingMaterialCombination As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RestMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ScrapMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Note As DevExpress.XtraGrid.Columns.GridColumn
End Class
