<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CuttingMaterialSummarySheet
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.grdCuttingMaterialSummarySheet = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SerialNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Specification = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CuttingMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CuttingMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RestMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ActualAmount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Calculation = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.grdCuttingMaterialSummarySheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdCuttingMaterialSummarySheet
        '
        Me.grdCuttingMaterialSummarySheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCuttingMaterialSummarySheet.Location = New System.Drawing.Point(0, 0)
        Me.grdCuttingMaterialSummarySheet.MainView = Me.GridView1
        Me.grdCuttingMaterialSummarySheet.Name = "grdCuttingMaterialSummarySheet"
        Me.grdCuttingMaterialSummarySheet.Size = New System.Drawing.Size(548, 292)
        Me.grdCuttingMaterialSummarySheet.TabIndex = 0
        Me.grdCuttingMaterialSummarySheet.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SerialNumber, Me.Specification, Me.CuttingMaterialLength, Me.CuttingMaterialRootNumber, Me.RestMaterialRootNumber, Me.ActualAmount, Me.Calculation})
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.grdCuttingMaterialSummarySheet
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsMenu.EnableColumnMenu = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'SerialNumber
        '
        Me.SerialNumber.AppearanceCell.Options.UseTextOptions = True
        Me.SerialNumber.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.SerialNumber.Caption = "序号"
        Me.SerialNumber.FieldName = "SerialNumber"
        Me.SerialNumber.Name = "SerialNumber"
        Me.SerialNumber.OptionsColumn.AllowEdit = False
        Me.SerialNumber.Visible = True
        Me.SerialNumber.VisibleIndex = 0
        Me.SerialNumber.Width = 50
        '
        'Specification
        '
        Me.Specification.AppearanceCell.Options.UseTextOptions = True
        Me.Specification.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.Specification.Caption = "牌号规格"
        Me.Specification.FieldName = "Specification"
        Me.Specification.Name = "Specification"
        Me.Specification.Visible = True
        Me.Specification.VisibleIndex = 1
        Me.Specification.Width = 50
        '
        'CuttingMaterialLength
        '
        Me.CuttingMaterialLength.AppearanceCell.Options.UseTextOptions = True
        Me.CuttingMaterialLength.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.CuttingMaterialLength.Caption = "原材长定尺"
        Me.CuttingMaterialLength.FieldName = "CuttingMaterialLength"
        Me.CuttingMaterialLength.Name = "CuttingMaterialLength"
        Me.CuttingMaterialLength.Visible = True
        Me.CuttingMaterialLength.VisibleIndex = 2
        Me.CuttingMaterialLength.Width = 100
        '
        'CuttingMaterialRootNumber
        '
        Me.CuttingMaterialRootNumber.AppearanceCell.Options.UseTextOptions = True
        Me.CuttingMaterialRootNumber.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.CuttingMaterialRootNumber.Caption = "取 材 根 数"
        Me.CuttingMaterialRootNumber.FieldName = "CuttingMaterialRootNumber"
        Me.CuttingMaterialRootNumber.Name = "CuttingMaterialRootNumber"
        Me.CuttingMaterialRootNumber.Visible = True
        Me.CuttingMaterialRootNumber.VisibleIndex = 3
        Me.CuttingMaterialRootNumber.Width = 85
        '
        'RestMaterialRootNumber
        '
        Me.RestMaterialRootNumber.AppearanceCell.Options.UseTextOptions = True
        Me.RestMaterialRootNumber.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.RestMaterialRootNumber.Caption = "余材根数"
        Me.RestMaterialRootNumber.FieldName = "RestMaterialRootNumber"
        Me.RestMaterialRootNumber.Name = "RestMaterialRootNumber"
        Me.RestMaterialRootNumber.Visible = True
        Me.RestMaterialRootNumber.VisibleIndex = 4
        Me.RestMaterialRootNumber.Width = 96
        '
        'ActualAmount
        '
        Me.ActualAmount.AppearanceCell.Options.UseTextOptions = True
        Me.ActualAmount.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ActualAmount.Caption = "实际量(m)"
        Me.ActualAmount.FieldName = "ActualAmount"
        Me.ActualAmount.Name = "ActualAmount"
        Me.ActualAmount.Visible = True
        Me.ActualAmount.VisibleIndex = 5
        Me.ActualAmount.Width = 79
        '
        'Calculation
        '
        Me.Calculation.AppearanceCell.Options.UseTextOptions = True
        Me.Calculation.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.Calculation.Caption = "计算式"
        Me.Calculation.FieldName = "Calculation"
        Me.Calculation.Name = "Calculation"
        Me.Calculation.Visible = True
        Me.Calculation.VisibleIndex = 6
        Me.Calculation.Width = 86
        '
        'CuttingMaterialSummarySheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdCuttingMaterialSummarySheet)
        Me.Name = "CuttingMaterialSummarySheet"
        Me.Size = New System.Drawing.Size(548, 292)
        CType(Me.grdCuttingMaterialSummarySheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grdCuttingMaterialSummarySheet As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Specification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CuttingMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CuttingMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RestMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ActualAmount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Calculation As DevExpress.XtraGrid.Columns.GridColumn
End Class
