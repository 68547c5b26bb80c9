<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewReport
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
        Me.Button_CoveredAreaSetting = New System.Windows.Forms.Button()
        Me.Button_Preview = New System.Windows.Forms.Button()
        Me.Button_ExportPDF = New System.Windows.Forms.Button()
        Me.CheckBox_DisplayControl = New System.Windows.Forms.CheckBox()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.Button_ExpandAll = New System.Windows.Forms.Button()
        Me.Button_ShrinkAll = New System.Windows.Forms.Button()
        Me.Button_SplitAmountSetting = New System.Windows.Forms.Button()
        Me.Button_DisplayControl = New System.Windows.Forms.Button()
        Me.Button_ExprotExcel = New System.Windows.Forms.Button()
        Me.Button_ShowExpandView = New System.Windows.Forms.Button()
        Me.Button_PrintPreview = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeList_ReportItem = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TreeList_ReportItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_CoveredAreaSetting)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_Preview)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_ExportPDF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBox_DisplayControl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.StatusLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_ExpandAll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_ShrinkAll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_SplitAmountSetting)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_DisplayControl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_ExprotExcel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_ShowExpandView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button_PrintPreview)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1179, 651)
        Me.SplitContainer1.SplitterDistance = 61
        Me.SplitContainer1.TabIndex = 0
        '
        'Button_CoveredAreaSetting
        '
        Me.Button_CoveredAreaSetting.Location = New System.Drawing.Point(693, 12)
        Me.Button_CoveredAreaSetting.Name = "Button_CoveredAreaSetting"
        Me.Button_CoveredAreaSetting.Size = New System.Drawing.Size(102, 36)
        Me.Button_CoveredAreaSetting.TabIndex = 6
        Me.Button_CoveredAreaSetting.Text = "翻样覆盖区域设置"
        Me.Button_CoveredAreaSetting.UseVisualStyleBackColor = True
        '
        'Button_Preview
        '
        Me.Button_Preview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Preview.Location = New System.Drawing.Point(1088, 12)
        Me.Button_Preview.Name = "Button_Preview"
        Me.Button_Preview.Size = New System.Drawing.Size(79, 36)
        Me.Button_Preview.TabIndex = 5
        Me.Button_Preview.Text = "导出PDF"
        Me.Button_Preview.UseVisualStyleBackColor = True
        Me.Button_Preview.Visible = False
        '
        'Button_ExportPDF
        '
        Me.Button_ExportPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_ExportPDF.Location = New System.Drawing.Point(337, 12)
        Me.Button_ExportPDF.Name = "Button_ExportPDF"
        Me.Button_ExportPDF.Size = New System.Drawing.Size(79, 36)
        Me.Button_ExportPDF.TabIndex = 4
        Me.Button_ExportPDF.Text = "导出PDF"
        Me.Button_ExportPDF.UseVisualStyleBackColor = True
        '
        'CheckBox_DisplayControl
        '
        Me.CheckBox_DisplayControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_DisplayControl.AutoSize = True
        Me.CheckBox_DisplayControl.Location = New System.Drawing.Point(886, 32)
        Me.CheckBox_DisplayControl.Name = "CheckBox_DisplayControl"
        Me.CheckBox_DisplayControl.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox_DisplayControl.TabIndex = 2
        Me.CheckBox_DisplayControl.Text = "显隐控制"
        Me.CheckBox_DisplayControl.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.StatusLabel.Location = New System.Drawing.Point(1000, 23)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 16)
        Me.StatusLabel.TabIndex = 1
        '
        'Button_ExpandAll
        '
        Me.Button_ExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_ExpandAll.Location = New System.Drawing.Point(430, 12)
        Me.Button_ExpandAll.Name = "Button_ExpandAll"
        Me.Button_ExpandAll.Size = New System.Drawing.Size(79, 36)
        Me.Button_ExpandAll.TabIndex = 0
        Me.Button_ExpandAll.Text = "完全展开"
        Me.Button_ExpandAll.UseVisualStyleBackColor = True
        '
        'Button_ShrinkAll
        '
        Me.Button_ShrinkAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_ShrinkAll.Location = New System.Drawing.Point(519, 12)
        Me.Button_ShrinkAll.Name = "Button_ShrinkAll"
        Me.Button_ShrinkAll.Size = New System.Drawing.Size(79, 36)
        Me.Button_ShrinkAll.TabIndex = 0
        Me.Button_ShrinkAll.Text = "全部折叠"
        Me.Button_ShrinkAll.UseVisualStyleBackColor = True
        '
        'Button_SplitAmountSetting
        '
        Me.Button_SplitAmountSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_SplitAmountSetting.Location = New System.Drawing.Point(608, 12)
        Me.Button_SplitAmountSetting.Name = "Button_SplitAmountSetting"
        Me.Button_SplitAmountSetting.Size = New System.Drawing.Size(79, 36)
        Me.Button_SplitAmountSetting.TabIndex = 0
        Me.Button_SplitAmountSetting.Text = "分楼设置"
        Me.Button_SplitAmountSetting.UseVisualStyleBackColor = True
        '
        'Button_DisplayControl
        '
        Me.Button_DisplayControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_DisplayControl.Location = New System.Drawing.Point(801, 12)
        Me.Button_DisplayControl.Name = "Button_DisplayControl"
        Me.Button_DisplayControl.Size = New System.Drawing.Size(79, 36)
        Me.Button_DisplayControl.TabIndex = 0
        Me.Button_DisplayControl.Text = "显示控制"
        Me.Button_DisplayControl.UseVisualStyleBackColor = True
        '
        'Button_ExprotExcel
        '
        Me.Button_ExprotExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_ExprotExcel.Location = New System.Drawing.Point(252, 12)
        Me.Button_ExprotExcel.Name = "Button_ExprotExcel"
        Me.Button_ExprotExcel.Size = New System.Drawing.Size(79, 36)
        Me.Button_ExprotExcel.TabIndex = 0
        Me.Button_ExprotExcel.Text = "导出"
        Me.Button_ExprotExcel.UseVisualStyleBackColor = True
        '
        'Button_ShowExpandView
        '
        Me.Button_ShowExpandView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_ShowExpandView.Location = New System.Drawing.Point(101, 12)
        Me.Button_ShowExpandView.Name = "Button_ShowExpandView"
        Me.Button_ShowExpandView.Size = New System.Drawing.Size(141, 36)
        Me.Button_ShowExpandView.TabIndex = 0
        Me.Button_ShowExpandView.Text = "展开视图预览打印"
        Me.Button_ShowExpandView.UseVisualStyleBackColor = True
        '
        'Button_PrintPreview
        '
        Me.Button_PrintPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_PrintPreview.Location = New System.Drawing.Point(12, 12)
        Me.Button_PrintPreview.Name = "Button_PrintPreview"
        Me.Button_PrintPreview.Size = New System.Drawing.Size(79, 36)
        Me.Button_PrintPreview.TabIndex = 0
        Me.Button_PrintPreview.Text = "打印预览"
        Me.Button_PrintPreview.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.XtraTabControl1)
        Me.SplitContainer2.Size = New System.Drawing.Size(1179, 586)
        Me.SplitContainer2.SplitterDistance = 230
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TreeList_ReportItem)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 586)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "导航条"
        '
        'TreeList_ReportItem
        '
        Me.TreeList_ReportItem.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        Me.TreeList_ReportItem.Appearance.FocusedCell.Options.UseBackColor = True
        Me.TreeList_ReportItem.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.TreeList_ReportItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList_ReportItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList_ReportItem.Location = New System.Drawing.Point(3, 17)
        Me.TreeList_ReportItem.Name = "TreeList_ReportItem"
        Me.TreeList_ReportItem.BeginUnboundLoad()
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋工程量重构明细及属性表"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"工程概况"}, 0)
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋量统计表"}, 0)
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋直径及级别统计表"}, 0)
        Me.TreeList_ReportItem.AppendNode(New Object() {"楼层翻样明细及属性表"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋下料明细及属性（长度）"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋下料明细及属性（重量）"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"墙柱归边表（长辉）"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"梁钢筋归边表（长辉）"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"板钢筋归边表（长辉）"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"梁钢筋归边表A"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"柱（墙柱）截面施工节点"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"柱（墙柱）箍筋分布表"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"箍筋长宽表"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"墙身钢筋汇总表"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋图表"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"钢筋量统计表"}, 4)
        Me.TreeList_ReportItem.AppendNode(New Object() {"墙柱归边表（长辉）"}, 4, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"楼层钢筋材料汇总表明细"}, -1)
        Me.TreeList_ReportItem.AppendNode(New Object() {"XXX(梁名称)"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"筛筋"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"其他"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"XXX(柱名称)"}, 18)
        Me.TreeList_ReportItem.AppendNode(New Object() {"箍筋"}, 18, "kong")
        Me.TreeList_ReportItem.AppendNode(New Object() {"纵筋"}, 18, "kong")
        Me.TreeList_ReportItem.EndUnboundLoad()
        Me.TreeList_ReportItem.OptionsBehavior.Editable = False
        Me.TreeList_ReportItem.OptionsView.ShowColumns = False
        Me.TreeList_ReportItem.OptionsView.ShowHorzLines = False
        Me.TreeList_ReportItem.OptionsView.ShowIndicator = False
        Me.TreeList_ReportItem.OptionsView.ShowVertLines = False
        Me.TreeList_ReportItem.Size = New System.Drawing.Size(224, 566)
        Me.TreeList_ReportItem.TabIndex = 1
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "基础结构"
        Me.TreeListColumn1.FieldName = "基础结构"
        Me.TreeListColumn1.Name = "基础结构"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(945, 586)
        Me.XtraTabControl1.TabIndex = 0
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(939, 557)
        Me.XtraTabPage1.Text = "正常回筋"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(939, 557)
        Me.XtraTabPage2.Text = "合布分段回筋"
        '
        'NewReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1179, 651)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.Name = "NewReport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报表"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.TreeList_ReportItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_PrintPreview As System.Windows.Forms.Button
    Friend WithEvents Button_ExprotExcel As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents Button_DisplayControl As System.Windows.Forms.Button
    Friend WithEvents CheckBox_DisplayControl As System.Windows.Forms.CheckBox
    Friend WithEvents Button_ExpandAll As System.Windows.Forms.Button
    Friend WithEvents Button_ShrinkAll As System.Windows.Forms.Button
    Friend WithEvents Button_ShowExpandView As System.Windows.Forms.Button
    Public WithEvents TreeList_ReportItem As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents Button_SplitAmountSetting As System.Windows.Forms.Button
    Friend WithEvents Button_ExportPDF As System.Windows.Forms.Button
    Friend WithEvents Button_Preview As System.Windows.Forms.Button
    Friend WithEvents Button_CoveredAreaSetting As System.Windows.Forms.Button
End Class
