<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestScrapMaterialStatisticalTable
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
        Me.IncomingMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalWeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FinishedProductUtilizationRate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RestMaterialRate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ScrapMaterialRate = New DevExpress.XtraGrid.Columns.GridColumn()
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
        Me.GridControl1.Size = New System.Drawing.Size(663, 224)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Appearance.Row.Options.UseTextOptions = True
        Me.GridView1.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SerialNumber, Me.Specification, Me.RawMaterialLength, Me.IncomingMaterialRootNumber, Me.TotalWeight, Me.FinishedProductUtilizationRate, Me.RestMaterialRate, Me.ScrapMaterialRate, Me.Note})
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
        Me.SerialNumber.Width = 55
        '
        'Specification
        '
        Me.Specification.Caption = "规格"
        Me.Specification.FieldName = "Specification"
        Me.Specification.Name = "Specification"
        Me.Specification.OptionsColumn.AllowEdit = False
        Me.Specification.Visible = True
        Me.Specification.VisibleIndex = 1
        Me.Specification.Width = 55
        '
        'RawMaterialLength
        '
        Me.RawMaterialLength.Caption = "原材长度"
        Me.RawMaterialLength.FieldName = "RawMaterialLength"
        Me.RawMaterialLength.Name = "RawMaterialLength"
        Me.RawMaterialLength.OptionsColumn.AllowEdit = False
        Me.RawMaterialLength.Visible = True
        Me.RawMaterialLength.VisibleIndex = 2
        Me.RawMaterialLength.Width = 87
        '
        'IncomingMaterialRootNumber
        '
        Me.IncomingMaterialRootNumber.Caption = "进料根数"
        Me.IncomingMaterialRootNumber.FieldName = "IncomingMaterialRootNumber"
        Me.IncomingMaterialRootNumber.Name = "IncomingMaterialRootNumber"
        Me.IncomingMaterialRootNumber.OptionsColumn.AllowEdit = False
        Me.IncomingMaterialRootNumber.Visible = True
        Me.IncomingMaterialRootNumber.VisibleIndex = 3
        Me.IncomingMaterialRootNumber.Width = 72
        '
        'TotalWeight
        '
        Me.TotalWeight.Caption = "进料总重量(t)"
        Me.TotalWeight.FieldName = "TotalWeight"
        Me.TotalWeight.Name = "TotalWeight"
        Me.TotalWeight.OptionsColumn.AllowEdit = False
        Me.TotalWeight.Visible = True
        Me.TotalWeight.VisibleIndex = 4
        Me.TotalWeight.Width = 87
        '
        'FinishedProductUtilizationRate
        '
        Me.FinishedProductUtilizationRate.Caption = "成品钢筋利用率(%)"
        Me.FinishedProductUtilizationRate.FieldName = "FinishedProductUtilizationRate"
        Me.FinishedProductUtilizationRate.Name = "FinishedProductUtilizationRate"
        Me.FinishedProductUtilizationRate.OptionsColumn.AllowEdit = False
        Me.FinishedProductUtilizationRate.Visible = True
        Me.FinishedProductUtilizationRate.VisibleIndex = 5
        Me.FinishedProductUtilizationRate.Width = 87
        '
        'RestMaterialRate
        '
        Me.RestMaterialRate.Caption = "其余料利用率(%)"
        Me.RestMaterialRate.FieldName = "RestMaterialRate"
        Me.RestMaterialRate.Name = "RestMaterialRate"
        Me.RestMaterialRate.OptionsColumn.AllowEdit = False
        Me.RestMaterialRate.Visible = True
        Me.RestMaterialRate.VisibleIndex = 6
        Me.RestMaterialRate.Width = 87
        '
        'ScrapMaterialRate
        '
        Me.ScrapMaterialRate.Caption = "边角料率(%)"
        Me.ScrapMaterialRate.FieldName = "ScrapMaterialRate"
        Me.ScrapMaterialRate.Name = "ScrapMaterialRate"
        Me.ScrapMaterialRate.OptionsColumn.AllowEdit = False
        Me.ScrapMaterialRate.Visible = True
        Me.ScrapMaterialRate.VisibleIndex = 7
        Me.ScrapMaterialRate.Width = 87
        '
        'Note
        '
        Me.Note.Caption = "备注"
        Me.Note.FieldName = "Note"
        Me.Note.Name = "Note"
        Me.Note.Visible = True
        Me.Note.VisibleIndex = 8
        Me.Note.Width = 50
        '
        'RestScrapMaterialStatisticalTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridControl1)
        Me.Name = "RestScrapMaterialStatisticalTable"
        Me.Size = New System.Drawing.Size(663, 224)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Specification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RawMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IncomingMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalWeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FinishedProductUtilizationRate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RestMaterialRate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ScrapMaterialRate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Note As DevExpress.XtraGrid.Columns.GridColumn

End Class
