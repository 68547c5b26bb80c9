<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EntityHeightSettingForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCo = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExpandAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExcelOutput = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.gcHeightAnalysis = New DevExpress.XtraGrid.GridControl()
        Me.gvHeightAnalysis = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdcName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcComponetnType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcElementFrom = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcClearHeight = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcClearHeightExpectation = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcAdjusemengtValue = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gdcReginName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lbTips = New DevExpress.XtraEditors.LabelControl()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.gcHeightAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvHeightAnalysis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 176.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCo, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExpandAll, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExcelOutput, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOk, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.gcHeightAnalysis, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl1, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lbTips, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 493)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCo
        '
        Me.btnCo.Location = New System.Drawing.Point(88, 465)
        Me.btnCo.Name = "btnCo"
        Me.btnCo.Size = New System.Drawing.Size(73, 24)
        Me.btnCo.TabIndex = 3
        Me.btnCo.Text = "收缩"
        '
        'btnExpandAll
        '
        Me.btnExpandAll.Location = New System.Drawing.Point(3, 465)
        Me.btnExpandAll.Name = "btnExpandAll"
        Me.btnExpandAll.Size = New System.Drawing.Size(77, 24)
        Me.btnExpandAll.TabIndex = 2
        Me.btnExpandAll.Text = "展开"
        '
        'btnExcelOutput
        '
        Me.btnExcelOutput.Location = New System.Drawing.Point(706, 465)
        Me.btnExcelOutput.Name = "btnExcelOutput"
        Me.btnExcelOutput.Size = New System.Drawing.Size(75, 24)
        Me.btnExcelOutput.TabIndex = 5
        Me.btnExcelOutput.Text = "导出结果"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(617, 465)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(77, 24)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "确定"
        '
        'gcHeightAnalysis
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gcHeightAnalysis, 6)
        Me.gcHeightAnalysis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcHeightAnalysis.Location = New System.Drawing.Point(3, 32)
        Me.gcHeightAnalysis.MainView = Me.gvHeightAnalysis
        Me.gcHeightAnalysis.Name = "gcHeightAnalysis"
        Me.gcHeightAnalysis.Size = New System.Drawing.Size(778, 427)
        Me.gcHeightAnalysis.TabIndex = 1
        Me.gcHeightAnalysis.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvHeightAnalysis})
        '
        'gvHeightAnalysis
        '
        Me.gvHeightAnalysis.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.gdcName, Me.gdcId, Me.gdcComponetnType, Me.gdcElementFrom, Me.gdcClearHeight, Me.gdcClearHeightExpectation, Me.gdcAdjusemengtValue, Me.gdcReginName})
        Me.gvHeightAnalysis.GridControl = Me.gcHeightAnalysis
        Me.gvHeightAnalysis.GroupCount = 1
        Me.gvHeightAnalysis.Name = "gvHeightAnalysis"
        Me.gvHeightAnalysis.OptionsCustomization.AllowColumnMoving = False
        Me.gvHeightAnalysis.OptionsPrint.AutoWidth = False
        Me.gvHeightAnalysis.OptionsView.ShowGroupPanel = False
        Me.gvHeightAnalysis.OptionsView.ShowIndicator = False
        Me.gvHeightAnalysis.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.gdcReginName, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'gdcName
        '
        Me.gdcName.AppearanceCell.Options.UseTextOptions = True
        Me.gdcName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gdcName.Caption = "名称"
        Me.gdcName.FieldName = "Name"
        Me.gdcName.Name = "gdcName"
        Me.gdcName.OptionsColumn.AllowEdit = False
        Me.gdcName.OptionsColumn.ReadOnly = True
        Me.gdcName.Visible = True
        Me.gdcName.VisibleIndex = 0
        Me.gdcName.Width = 130
        '
        'gdcId
        '
        Me.gdcId.Caption = "ID"
        Me.gdcId.FieldName = "ID"
        Me.gdcId.Name = "gdcId"
        Me.gdcId.OptionsColumn.AllowEdit = False
        Me.gdcId.OptionsColumn.ReadOnly = True
        Me.gdcId.OptionsFilter.AllowFilter = False
        Me.gdcId.Visible = True
        Me.gdcId.VisibleIndex = 1
        Me.gdcId.Width = 74
        '
        'gdcComponetnType
        '
        Me.gdcComponetnType.AppearanceCell.Options.UseTextOptions = True
        Me.gdcComponetnType.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gdcComponetnType.Caption = "构件类型"
        Me.gdcComponetnType.FieldName = "ComponentType"
        Me.gdcComponetnType.Name = "gdcComponetnType"
        Me.gdcComponetnType.OptionsColumn.AllowEdit = False
        Me.gdcComponetnType.OptionsColumn.ReadOnly = True
        Me.gdcComponetnType.Visible = True
        Me.gdcComponetnType.VisibleIndex = 2
        Me.gdcComponetnType.Width = 97
        '
        'gdcElementFrom
        '
        Me.gdcElementFrom.AppearanceCell.Options.UseTextOptions = True
        Me.gdcElementFrom.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gdcElementFrom.Caption = "构件来源"
        Me.gdcElementFrom.FieldName = "ElementFrom"
        Me.gdcElementFrom.Name = "gdcElementFrom"
        Me.gdcElementFrom.OptionsColumn.AllowEdit = False
        Me.gdcElementFrom.OptionsColumn.ReadOnly = True
        Me.gdcElementFrom.Visible = True
        Me.gdcElementFrom.VisibleIndex = 3
        Me.gdcElementFrom.Width = 101
        '
        'gdcClearHeight
        '
        Me.gdcClearHeight.Caption = "构件净高（mm）"
        Me.gdcClearHeight.FieldName = "ClearHeight"
        Me.gdcClearHeight.Name = "gdcClearHeight"
        Me.gdcClearHeight.OptionsColumn.AllowEdit = False
        Me.gdcClearHeight.OptionsColumn.ReadOnly = True
        Me.gdcClearHeight.OptionsFilter.AllowFilter = False
        Me.gdcClearHeight.Visible = True
        Me.gdcClearHeight.VisibleIndex = 4
        Me.gdcClearHeight.Width = 138
        '
        'gdcClearHeightExpectation
        '
        Me.gdcClearHeightExpectation.Caption = "净高期望值（mm）"
        Me.gdcClearHeightExpectation.FieldName = "ClearHeightExpectation"
        Me.gdcClearHeightExpectation.Name = "gdcClearHeightExpectation"
        Me.gdcClearHeightExpectation.OptionsColumn.AllowEdit = False
        Me.gdcClearHeightExpectation.OptionsColumn.ReadOnly = True
        Me.gdcClearHeightExpectation.OptionsFilter.AllowFilter = False
        Me.gdcClearHeightExpectation.Visible = True
        Me.gdcClearHeightExpectation.VisibleIndex = 5
        Me.gdcClearHeightExpectation.Width = 127
        '
        'gdcAdjusemengtValue
        '
        Me.gdcAdjusemengtValue.Caption = "需要调整值"
        Me.gdcAdjusemengtValue.FieldName = "AdjusemengtValue"
        Me.gdcAdjusemengtValue.Name = "gdcAdjusemengtValue"
        Me.gdcAdjusemengtValue.OptionsColumn.AllowEdit = False
        Me.gdcAdjusemengtValue.OptionsColumn.ReadOnly = True
        Me.gdcAdjusemengtValue.OptionsFilter.AllowFilter = False
        Me.gdcAdjusemengtValue.Visible = True
        Me.gdcAdjusemengtValue.VisibleIndex = 6
        Me.gdcAdjusemengtValue.Width = 109
        '
        'gdcReginName
        '
        Me.gdcReginName.Caption = "区域名称"
        Me.gdcReginName.FieldName = "RegionName"
        Me.gdcReginName.Name = "gdcReginName"
        Me.gdcReginName.OptionsColumn.AllowEdit = False
        Me.gdcReginName.OptionsColumn.ReadOnly = True
        Me.gdcReginName.OptionsFilter.AllowFilter = False
        Me.gdcReginName.Visible = True
        Me.gdcReginName.VisibleIndex = 6
        Me.gdcReginName.Width = 150
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.DodgerBlue
        Me.LabelControl1.Appearance.Options.UseForeColor = True
        Me.LabelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelControl1.Location = New System.Drawing.Point(441, 465)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(170, 25)
        Me.LabelControl1.TabIndex = 6
        Me.LabelControl1.Text = "本地模型支持双击查询构件位置"
        '
        'lbTips
        '
        Me.lbTips.Appearance.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lbTips.Appearance.Options.UseForeColor = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbTips, 6)
        Me.lbTips.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbTips.Location = New System.Drawing.Point(3, 3)
        Me.lbTips.Name = "lbTips"
        Me.lbTips.Size = New System.Drawing.Size(778, 23)
        Me.lbTips.TabIndex = 8
        Me.lbTips.Text = "当前分析的区域有0个，共有0个构件，本地模型0个，链接模型0个"
        '
        'EntityHeightSettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 493)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "EntityHeightSettingForm"
        Me.ShowIcon = False
        Me.Text = "净高分析报告"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.gcHeightAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvHeightAnalysis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents gcHeightAnalysis As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvHeightAnalysis As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcClearHeight As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcClearHeightExpectation As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcAdjusemengtValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gdcReginName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnCo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExpandAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExcelOutput As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdcElementFrom As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lbTips As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdcComponetnType As DevExpress.XtraGrid.Columns.GridColumn
End Class
