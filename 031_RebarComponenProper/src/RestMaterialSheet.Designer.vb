Imports DevExpress.XtraGrid.Views.Grid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestMaterialSheet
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
        Me.GrdRestMaterialSheet = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SerialNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Specification = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RestMaterialLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RestMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DeductCuttingMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SurplusRestMaterialRootNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.Note = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.GrdRestMaterialSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrdRestMaterialSheet
        '
        Me.GrdRestMaterialSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdRestMaterialSheet.Location = New System.Drawing.Point(0, 0)
        Me.GrdRestMaterialSheet.MainView = Me.GridView1
        Me.GrdRestMaterialSheet.Name = "GrdRestMaterialSheet"
        Me.GrdRestMaterialSheet.Size = New System.Drawing.Size(649, 268)
        Me.GrdRestMaterialSheet.TabIndex = 0
        Me.GrdRestMaterialSheet.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.GridView1.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Appearance.Row.Options.UseTextOptions = True
        Me.GridView1.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SerialNumber, Me.Specification, Me.RestMaterialLength, Me.RestMaterialRootNumber, Me.DeductCuttingMaterialRootNumber, Me.SurplusRestMaterialRootNumber, Me.Note})
        Me.GridView1.FocusRectStyle = DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.GrdRestMaterialSheet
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
        Me.Specification.Caption = "规格"
        Me.Specification.FieldName = "Specification"
        Me.Specification.Name = "Specification"
        Me.Specification.Visible = True
        Me.Specification.VisibleIndex = 1
        Me.Specification.Width = 50
        '
        'RestMaterialLength
        '
        Me.RestMaterialLength.Caption = "余料长度"
        Me.RestMaterialLength.FieldName = "RestMaterialLength"
        Me.RestMaterialLength.Name = "RestMaterialLength"
        Me.RestMaterialLength.Visible = True
        Me.RestMaterialLength.VisibleIndex = 2
        Me.RestMaterialLength.Width = 107
        '
        'RestMaterialRootNumber
        '
        Me.RestMaterialRootNumber.Caption = "余料根数"
        Me.RestMaterialRootNumber.FieldName = "RestMaterialRootNumber"
        Me.RestMaterialRootNumber.Name = "RestMaterialRootNumber"
        Me.RestMaterialRootNumber.Visible = True
        Me.RestMaterialRootNumber.VisibleIndex = 3
        Me.RestMaterialRootNumber.Width = 107
        '
        'DeductCuttingMaterialRootNumber
        '
        Me.DeductCuttingMaterialRootNumber.Caption = "扣切料根数"
        Me.DeductCuttingMaterialRootNumber.FieldName = "DeductCuttingMaterialRootNumber"
        Me.DeductCuttingMaterialRootNumber.Name = "DeductCuttingMaterialRootNumber"
        Me.DeductCuttingMaterialRootNumber.OptionsColumn.AllowEdit = False
        Me.DeductCuttingMaterialRootNumber.Visible = True
        Me.DeductCuttingMaterialRootNumber.VisibleIndex = 4
        Me.DeductCuttingMaterialRootNumber.Width = 107
        '
        'SurplusRestMaterialRootNumber
        '
        Me.SurplusRestMaterialRootNumber.Caption = "剩余的余料根数"
        Me.SurplusRestMaterialRootNumber.FieldName = "SurplusRestMaterialRootNumber"
        Me.SurplusRestMaterialRootNumber.Name = "SurplusRestMaterialRootNumber"
        Me.SurplusRestMaterialRootNumber.OptionsColumn.AllowEdit = False
        Me.SurplusRestMaterialRootNumber.Visible = True
        Me.SurplusRestMaterialRootNumber.VisibleIndex = 5
        Me.SurplusRestMaterialRootNumber.Width = 107
        '
        'Note
        '
        Me.Note.Caption = "备注"
        Me.Note.FieldName = "Note"
        Me.Note.Name = "Note"
        Me.Note.Visible = True
        Me.Note.VisibleIndex = 6
        Me.Note.Width = 119
        '
        'RestMaterialSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GrdRestMaterialSheet)
        Me.Name = "RestMaterialSheet"
        Me.Size = New System.Drawing.Size(649, 268)
        CType(Me.GrdRestMaterialSheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GrdRestMaterialSheet As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SerialNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Specification As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RestMaterialLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RestMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DeductCuttingMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SurplusRestMaterialRootNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents Note As DevExpress.XtraGrid.Columns.GridColumn
End Class
