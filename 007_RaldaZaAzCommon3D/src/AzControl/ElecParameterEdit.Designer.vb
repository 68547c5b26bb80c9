Namespace AzControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElecParameterEdit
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
        Me.pnlElectrical = New DevExpress.XtraEditors.PanelControl()
        Me.btnAddParam = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDeleteParam = New DevExpress.XtraEditors.SimpleButton()
        Me.tacElecParam = New System.Windows.Forms.TabControl()
        Me.tapPipeDiameter = New System.Windows.Forms.TabPage()
        Me.gcPipeDiameter = New DevExpress.XtraGrid.GridControl()
        Me.gvwPipeDiameter = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcPipeMaterial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringCount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcWiringArea = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcPipeDiameter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.tapMFTLengthRange = New System.Windows.Forms.TabPage()
        Me.gcMFTLengthRange = New DevExpress.XtraGrid.GridControl()
        Me.gvwMFTLengthRange = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcLength = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcLengthRange = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.pnlElectrical, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlElectrical.SuspendLayout()
        Me.tacElecParam.SuspendLayout()
        Me.tapPipeDiameter.SuspendLayout()
        CType(Me.gcPipeDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwPipeDiameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tapMFTLengthRange.SuspendLayout()
        CType(Me.gcMFTLengthRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvwMFTLengthRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlElectrical
        '
        Me.pnlElectrical.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.pnlElectrical.Controls.Add(Me.btnAddParam)
        Me.pnlElectrical.Controls.Add(Me.btnDeleteParam)
        Me.pnlElectrical.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlElectrical.Location = New System.Drawing.Point(0, 407)
        Me.pnlElectrical.Name = "pnlElectrical"
        Me.pnlElectrical.Size = New System.Drawing.Size(686, 32)
        Me.pnlElectrical.TabIndex = 11
        '
        'btnAddParam
        '
        Me.btnAddParam.Location = New System.Drawing.Point(4, 3)
        Me.btnAddParam.Name = "btnAddParam"
        Me.btnAddParam.Size = New System.Drawing.Size(75, 25)
        Me.btnAddParam.TabIndex = 1
        Me.btnAddParam.Text = "增加"
        '
        'btnDeleteParam
        '
        Me.btnDeleteParam.Location = New System.Drawing.Point(85, 3)
        Me.btnDeleteParam.Name = "btnDeleteParam"
        Me.btnDeleteParam.Size = New System.Drawing.Size(75, 25)
        Me.btnDeleteParam.TabIndex = 2
        Me.btnDeleteParam.Text = "删除"
        '
        'tacElecParam
        '
        Me.tacElecParam.Controls.Add(Me.tapPipeDiameter)
        Me.tacElecParam.Controls.Add(Me.tapMFTLengthRange)
        Me.tacElecParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tacElecParam.Location = New System.Drawing.Point(0, 0)
        Me.tacElecParam.Name = "tacElecParam"
        Me.tacElecParam.SelectedIndex = 0
        Me.tacElecParam.Size = New System.Drawing.Size(686, 407)
        Me.tacElecParam.TabIndex = 12
        '
        'tapPipeDiameter
        '
        Me.tapPipeDiameter.Controls.Add(Me.gcPipeDiameter)
        Me.tapPipeDiameter.Location = New System.Drawing.Point(4, 22)
        Me.tapPipeDiameter.Name = "tapPipeDiameter"
        Me.tapPipeDiameter.Padding = New System.Windows.Forms.Padding(3)
        Me.tapPipeDiameter.Size = New System.Drawing.Size(678, 381)
        Me.tapPipeDiameter.TabIndex = 0
        Me.tapPipeDiameter.Text = "配管管径"
        Me.tapPipeDiameter.UseVisualStyleBackColor = True
        '
        'gcPipeDiameter
        '
        Me.gcPipeDiameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcPipeDiameter.Location = New System.Drawing.Point(3, 3)
        Me.gcPipeDiameter.MainView = Me.gvwPipeDiameter
        Me.gcPipeDiameter.Margin = New System.Windows.Forms.Padding(0)
        Me.gcPipeDiameter.Name = "gcPipeDiameter"
        Me.gcPipeDiameter.Size = New System.Drawing.Size(672, 375)
        Me.gcPipeDiameter.TabIndex = 3
        Me.gcPipeDiameter.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwPipeDiameter})
        '
        'gvwPipeDiameter
        '
        Me.gvwPipeDiameter.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcPipeMaterial, Me.gdcWiringCount, Me.gdcWiringArea, Me.gdcPipeDiameter})
        Me.gvwPipeDiameter.GridControl = Me.gcPipeDiameter
        Me.gvwPipeDiameter.Name = "gvwPipeDiameter"
        Me.gvwPipeDiameter.OptionsCustomization.AllowColumnMoving = False
        Me.gvwPipeDiameter.OptionsCustomization.AllowFilter = False
        Me.gvwPipeDiameter.OptionsCustomization.AllowGroup = False
        Me.gvwPipeDiameter.OptionsCustomization.AllowSort = False
        Me.gvwPipeDiameter.OptionsView.ShowGroupPanel = False
        '
        'gdcPipeMaterial
        '
        Me.gdcPipeMaterial.Caption = "配管材质"
        Me.gdcPipeMaterial.FieldName = "PipeMaterial"
        Me.gdcPipeMaterial.Name = "gdcPipeMaterial"
        Me.gdcPipeMaterial.Visible = True
        Me.gdcPipeMaterial.VisibleIndex = 0
        '
        'gdcWiringCount
        '
        Me.gdcWiringCount.Caption = "配线根数"
        Me.gdcWiringCount.FieldName = "WiringCount"
        Me.gdcWiringCount.Name = "gdcWiringCount"
        Me.gdcWiringCount.Visible = True
        Me.gdcWiringCount.VisibleIndex = 1
        '
        'gdcWiringArea
        '
        Me.gdcWiringArea.Caption = "配线面积"
        Me.gdcWiringArea.FieldName = "WiringArea"
        Me.gdcWiringArea.Name = "gdcWiringArea"
        Me.gdcWiringArea.Visible = True
        Me.gdcWiringArea.VisibleIndex = 2
        '
        'gdcPipeDiameter
        '
        Me.gdcPipeDiameter.Caption = "配管管径"
        Me.gdcPipeDiameter.FieldName = "PipeDiameter"
        Me.gdcPipeDiameter.Name = "gdcPipeDiameter"
        Me.gdcPipeDiameter.Visible = True
        Me.gdcPipeDiameter.VisibleIndex = 3
        '
        'tapMFTLengthRange
        '
        Me.tapMFTLengthRange.Controls.Add(Me.gcMFTLengthRange)
        Me.tapMFTLengthRange.Location = New System.Drawing.Point(4, 22)
        Me.tapMFTLengthRange.Name = "tapMFTLengthRange"
        Me.tapMFTLengthRange.Padding = New System.Windows.Forms.Padding(3)
        Me.tapMFTLengthRange.Size = New System.Drawing.Size(678, 381)
        Me.tapMFTLengthRange.TabIndex = 1
        Me.tapMFTLengthRange.Text = "金属软管长度类别"
        Me.tapMFTLengthRange.UseVisualStyleBackColor = True
        '
        'gcMFTLengthRange
        '
        Me.gcMFTLengthRange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcMFTLengthRange.Location = New System.Drawing.Point(3, 3)
        Me.gcMFTLengthRange.MainView = Me.gvwMFTLengthRange
        Me.gcMFTLengthRange.Name = "gcMFTLengthRange"
        Me.gcMFTLengthRange.Size = New System.Drawing.Size(672, 375)
        Me.gcMFTLengthRange.TabIndex = 0
        Me.gcMFTLengthRange.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvwMFTLengthRange})
        '
        'gvwMFTLengthRange
        '
        Me.gvwMFTLengthRange.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcLength, Me.gdcLengthRange})
        Me.gvwMFTLengthRange.GridControl = Me.gcMFTLengthRange
        Me.gvwMFTLengthRange.Name = "gvwMFTLengthRange"
        Me.gvwMFTLengthRange.OptionsCustomization.AllowColumnMoving = False
        Me.gvwMFTLengthRange.OptionsCustomization.AllowFilter = False
        Me.gvwMFTLengthRange.OptionsCustomization.AllowGroup = False
        Me.gvwMFTLengthRange.OptionsCustomization.AllowSort = False
        Me.gvwMFTLengthRange.OptionsView.ShowGroupPanel = False
        '
        'gdcLength
        '
        Me.gdcLength.Caption = "长度(m)"
        Me.gdcLength.FieldName = "Length"
        Me.gdcLength.Name = "gdcLength"
        Me.gdcLength.Visible = True
        Me.gdcLength.VisibleIndex = 0
        '
        'gdcLengthRange
        '
        Me.gdcLengthRange.Caption = "长度类型"
        Me.gdcLengthRange.FieldName = "LengthRange"
        Me.gdcLengthRange.Name = "gdcLengthRange"
        Me.gdcLengthRange.Visible = True
        Me.gdcLengthRange.VisibleIndex = 1
        '
        'ElecParameterEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tacElecParam)
        Me.Controls.Add(Me.pnlElectrical)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ElecParameterEdit"
        Me.Size = New System.Drawing.Size(686, 439)
        CType(Me.pnlElectrical, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlElectrical.ResumeLayout(False)
        Me.tacElecParam.ResumeLayout(False)
        Me.tapPipeDiameter.ResumeLayout(False)
        CType(Me.gcPipeDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwPipeDiameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tapMFTLengthRange.ResumeLayout(False)
        CType(Me.gcMFTLengthRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvwMFTLengthRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlElectrical As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnAddParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDeleteParam As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tacElecParam As TabControl
    Friend WithEvents tapPipeDiameter As TabPage
    Friend WithEvents gcPipeDiameter As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwPipeDiameter As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcPipeMaterial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcWiringCount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcWiringArea As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcPipeDiameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents tapMFTLengthRange As TabPage
    Friend WithEvents gcMFTLengthRange As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvwMFTLengthRange As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcLength As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcLengthRange As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
