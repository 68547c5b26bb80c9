<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeTabControlRulesParametersvb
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
        Me.sbtnExportRules_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnImportRules_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnRestoreNow_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnRestoreDefault_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.treeCpt_QD = New System.Windows.Forms.TreeView()
        Me.sbtnShrinkage_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnExpand_QD = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabContRulesParameters = New ElteNex.TabControlRulesParameters()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbtnExportRules_QD
        '
        Me.sbtnExportRules_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnExportRules_QD.Location = New System.Drawing.Point(648, 1)
        Me.sbtnExportRules_QD.Name = "sbtnExportRules_QD"
        Me.sbtnExportRules_QD.Size = New System.Drawing.Size(86, 23)
        Me.sbtnExportRules_QD.TabIndex = 11
        Me.sbtnExportRules_QD.Text = "导出计算设置"
        '
        'sbtnImportRules_QD
        '
        Me.sbtnImportRules_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnImportRules_QD.Location = New System.Drawing.Point(557, 1)
        Me.sbtnImportRules_QD.Name = "sbtnImportRules_QD"
        Me.sbtnImportRules_QD.Size = New System.Drawing.Size(85, 23)
        Me.sbtnImportRules_QD.TabIndex = 10
        Me.sbtnImportRules_QD.Text = "导入计算设置"
        '
        'sbtnRestoreNow_QD
        '
        Me.sbtnRestoreNow_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnRestoreNow_QD.Location = New System.Drawing.Point(476, 1)
        Me.sbtnRestoreNow_QD.Name = "sbtnRestoreNow_QD"
        Me.sbtnRestoreNow_QD.Size = New System.Drawing.Size(75, 23)
        Me.sbtnRestoreNow_QD.TabIndex = 9
        Me.sbtnRestoreNow_QD.Text = "恢复当前"
        '
        'sbtnRestoreDefault_QD
        '
        Me.sbtnRestoreDefault_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtnRestoreDefault_QD.Location = New System.Drawing.Point(395, 1)
        Me.sbtnRestoreDefault_QD.Name = "sbtnRestoreDefault_QD"
        Me.sbtnRestoreDefault_QD.Size = New System.Drawing.Size(75, 23)
        Me.sbtnRestoreDefault_QD.TabIndex = 8
        Me.sbtnRestoreDefault_QD.Text = "恢复默认值"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.treeCpt_QD)
        Me.GroupBox1.Controls.Add(Me.sbtnShrinkage_QD)
        Me.GroupBox1.Controls.Add(Me.sbtnExpand_QD)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(180, 538)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "专业-专业类型-构件-参数名称"
        '
        'treeCpt_QD
        '
        Me.treeCpt_QD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeCpt_QD.Location = New System.Drawing.Point(6, 25)
        Me.treeCpt_QD.Name = "treeCpt_QD"
        Me.treeCpt_QD.Size = New System.Drawing.Size(168, 467)
        Me.treeCpt_QD.TabIndex = 1
        '
        'sbtnShrinkage_QD
        '
        Me.sbtnShrinkage_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnShrinkage_QD.Location = New System.Drawing.Point(99, 502)
        Me.sbtnShrinkage_QD.Name = "sbtnShrinkage_QD"
        Me.sbtnShrinkage_QD.Size = New System.Drawing.Size(75, 23)
        Me.sbtnShrinkage_QD.TabIndex = 1
        Me.sbtnShrinkage_QD.Text = "收缩"
        '
        'sbtnExpand_QD
        '
        Me.sbtnExpand_QD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtnExpand_QD.Location = New System.Drawing.Point(6, 502)
        Me.sbtnExpand_QD.Name = "sbtnExpand_QD"
        Me.sbtnExpand_QD.Size = New System.Drawing.Size(75, 23)
        Me.sbtnExpand_QD.TabIndex = 0
        Me.sbtnExpand_QD.Text = "展开"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(193, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabContRulesParameters)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.sbtnExportRules_QD)
        Me.SplitContainer1.Panel2.Controls.Add(Me.sbtnRestoreDefault_QD)
        Me.SplitContainer1.Panel2.Controls.Add(Me.sbtnImportRules_QD)
        Me.SplitContainer1.Panel2.Controls.Add(Me.sbtnRestoreNow_QD)
        Me.SplitContainer1.Size = New System.Drawing.Size(739, 538)
        Me.SplitContainer1.SplitterDistance = 512
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 13
        Me.SplitContainer1.TabStop = False
        '
        'tabContRulesParameters
        '
        Me.tabContRulesParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabContRulesParameters.CalculationParametersDataSource = Nothing
        Me.tabContRulesParameters.Location = New System.Drawing.Point(0, 0)
        Me.tabContRulesParameters.Name = "tabContRulesParameters"
        Me.tabContRulesParameters.ProjectOutputDataSource = Nothing
        Me.tabContRulesParameters.RulesDataSource = Nothing
        Me.tabContRulesParameters.Size = New System.Drawing.Size(739, 519)
        Me.tabContRulesParameters.TabIndex = 12
        '
        'TreeTabControlRulesParametersvb
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "TreeTabControlRulesParametersvb"
        Me.Size = New System.Drawing.Size(935, 550)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabContRulesParameters As ElteNex.TabControlRulesParameters
    Friend WithEvents sbtnExportRules_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnImportRules_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnRestoreNow_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnRestoreDefault_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents treeCpt_QD As System.Windows.Forms.TreeView
    Friend WithEvents sbtnShrinkage_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnExpand_QD As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

End Class
