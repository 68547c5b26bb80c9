<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IncomingMaterialsReport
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
        Me.btnCalculateSetting = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDeductRestMaterial = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExportExcel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOptimalCombination = New DevExpress.XtraEditors.SimpleButton()
        Me.grpCuttingMaterialSummarySheet = New DevExpress.XtraEditors.GroupControl()
        Me.grpCuttingMaterialCombinatorialOptimizationSheet = New DevExpress.XtraEditors.GroupControl()
        Me.grpRestMaterialSheet = New DevExpress.XtraEditors.GroupControl()
        Me.grpRestScrapMaterialStatisticalTable = New DevExpress.XtraEditors.GroupControl()
        Me.lblTotalRebarQuantity = New DevExpress.XtraEditors.LabelControl()
        Me.lblRequiredRebarQuantity = New DevExpress.XtraEditors.LabelControl()
        CType(Me.grpCuttingMaterialSummarySheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCuttingMaterialCombinatorialOptimizationSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRestMaterialSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRestScrapMaterialStatisticalTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCalculateSetting
        '
        Me.btnCalculateSetting.Location = New System.Drawing.Point(22, 12)
        Me.btnCalculateSetting.Name = "btnCalculateSetting"
        Me.btnCalculateSetting.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnCalculateSetting.Size = New System.Drawing.Size(75, 23)
        Me.btnCalculateSetting.TabIndex = 0
        Me.btnCalculateSetting.Text = "计算设置"
        '
        'btnDeductRestMaterial
        '
        Me.btnDeductRestMaterial.Location = New System.Drawing.Point(111, 12)
        Me.btnDeductRestMaterial.Name = "btnDeductRestMaterial"
        Me.btnDeductRestMaterial.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnDeductRestMaterial.Size = New System.Drawing.Size(75, 23)
        Me.btnDeductRestMaterial.TabIndex = 1
        Me.btnDeductRestMaterial.Text = "扣减剩余料"
        '
        'btnExportExcel
        '
        Me.btnExportExcel.Location = New System.Drawing.Point(293, 12)
        Me.btnExportExcel.Name = "btnExportExcel"
        Me.btnExportExcel.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnExportExcel.Size = New System.Drawing.Size(75, 23)
        Me.btnExportExcel.TabIndex = 2
        Me.btnExportExcel.Text = "导出到Excel"
        '
        'btnOptimalCombination
        '
        Me.btnOptimalCombination.Location = New System.Drawing.Point(202, 12)
        Me.btnOptimalCombination.Name = "btnOptimalCombination"
        Me.btnOptimalCombination.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnOptimalCombination.Size = New System.Drawing.Size(75, 23)
        Me.btnOptimalCombination.TabIndex = 3
        Me.btnOptimalCombination.Text = "最优组合"
        '
        'grpCuttingMaterialSummarySheet
        '
        Me.grpCuttingMaterialSummarySheet.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.grpCuttingMaterialSummarySheet.Appearance.Options.UseBackColor = True
        Me.grpCuttingMaterialSummarySheet.ContentImageAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.grpCuttingMaterialSummarySheet.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.grpCuttingMaterialSummarySheet.Location = New System.Drawing.Point(19, 52)
        Me.grpCuttingMaterialSummarySheet.Margin = New System.Windows.Forms.Padding(0)
        Me.grpCuttingMaterialSummarySheet.Name = "grpCuttingMaterialSummarySheet"
        Me.grpCuttingMaterialSummarySheet.Size = New System.Drawing.Size(540, 320)
        Me.grpCuttingMaterialSummarySheet.TabIndex = 4
        Me.grpCuttingMaterialSummarySheet.Text = "下料材料汇总表"
        '
        'grpCuttingMaterialCombinatorialOptimizationSheet
        '
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.ContentImageAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.Location = New System.Drawing.Point(575, 52)
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.Name = "grpCuttingMaterialCombinatorialOptimizationSheet"
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.Size = New System.Drawing.Size(540, 320)
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.TabIndex = 5
        Me.grpCuttingMaterialCombinatorialOptimizationSheet.Text = "下料材料组合优化表"
        '
        'grpRestMaterialSheet
        '
        Me.grpRestMaterialSheet.ContentImageAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.grpRestMaterialSheet.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.grpRestMaterialSheet.Location = New System.Drawing.Point(19, 390)
        Me.grpRestMaterialSheet.Name = "grpRestMaterialSheet"
        Me.grpRestMaterialSheet.Size = New System.Drawing.Size(540, 320)
        Me.grpRestMaterialSheet.TabIndex = 6
        Me.grpRestMaterialSheet.Text = "剩余材料表"
        '
        'grpRestScrapMaterialStatisticalTable
        '
        Me.grpRestScrapMaterialStatisticalTable.ContentImageAlignment = System.Drawing.ContentAlignment.TopLeft
        Me.grpRestScrapMaterialStatisticalTable.GroupStyle = DevExpress.Utils.GroupStyle.Light
        Me.grpRestScrapMaterialStatisticalTable.Location = New System.Drawing.Point(575, 390)
        Me.grpRestScrapMaterialStatisticalTable.Name = "grpRestScrapMaterialStatisticalTable"
        Me.grpRestScrapMaterialStatisticalTable.Size = New System.Drawing.Size(540, 320)
        Me.grpRestScrapMaterialStatisticalTable.TabIndex = 7
        Me.grpRestScrapMaterialStatisticalTable.Text = "剩料废料统计表"
        '
        'lblTotalRebarQuantity
        '
        Me.lblTotalRebarQuantity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalRebarQuantity.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRebarQuantity.Appearance.ForeColor = System.Drawing.Color.Blue
        Me.lblTotalRebarQuantity.Appearance.Options.UseFont = True
        Me.lblTotalRebarQuantity.Appearance.Options.UseForeColor = True
        Me.lblTotalRebarQuantity.Location = New System.Drawing.Point(893, 32)
        Me.lblTotalRebarQuantity.Name = "lblTotalRebarQuantity"
        Me.lblTotalRebarQuantity.Size = New System.Drawing.Size(104, 14)
        Me.lblTotalRebarQuantity.TabIndex = 8
        Me.lblTotalRebarQuantity.Text = "钢筋总数：1662根"
        '
        'lblRequiredRebarQuantity
        '
        Me.lblRequiredRebarQuantity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRequiredRebarQuantity.Appearance.ForeColor = System.Drawing.Color.Blue
        Me.lblRequiredRebarQuantity.Appearance.Options.UseForeColor = True
        Me.lblRequiredRebarQuantity.Location = New System.Drawing.Point(1012, 32)
        Me.lblRequiredRebarQuantity.Name = "lblRequiredRebarQuantity"
        Me.lblRequiredRebarQuantity.Size = New System.Drawing.Size(104, 14)
        Me.lblRequiredRebarQuantity.TabIndex = 9
        Me.lblRequiredRebarQuantity.Text = "所需原材数量：*"
        '
        'IncomingMaterialsReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1135, 727)
        Me.Controls.Add(Me.lblRequiredRebarQuantity)
        Me.Controls.Add(Me.lblTotalRebarQuantity)
        Me.Controls.Add(Me.grpRestScrapMaterialStatisticalTable)
        Me.Controls.Add(Me.grpRestMaterialSheet)
        Me.Controls.Add(Me.grpCuttingMaterialCombinatorialOptimizationSheet)
        Me.Controls.Add(Me.grpCuttingMaterialSummarySheet)
        Me.Controls.Add(Me.btnOptimalCombination)
        Me.Controls.Add(Me.btnExportExcel)
        Me.Controls.Add(Me.btnDeductRestMaterial)
        Me.Controls.Add(Me.btnCalculateSetting)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IncomingMaterialsReport"
        Me.Text = "进料材料生成表"
        CType(Me.grpCuttingMaterialSummarySheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpCuttingMaterialCombinatorialOptimizationSheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpRestMaterialSheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpRestScrapMaterialStatisticalTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCalculateSetting As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDeductRestMaterial As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExportExcel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOptimalCombination As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpCuttingMaterialSummarySheet As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpCuttingMaterialCombinatorialOptimizationSheet As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpRestMaterialSheet As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpRestScrapMaterialStatisticalTable As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblTotalRebarQuantity As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblRequiredRebarQuantity As DevExpress.XtraEditors.LabelControl
End Class
