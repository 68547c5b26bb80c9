<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BeamReplaceReportForm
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
        Me.treeReport = New DevExpress.XtraTreeList.TreeList()
        Me.tlcName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.tlcId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.lblBeamCount = New System.Windows.Forms.Label()
        Me.lblChangedCount = New System.Windows.Forms.Label()
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'treeReport
        '
        Me.treeReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.treeReport.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tlcName, Me.tlcId})
        Me.treeReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.treeReport.Location = New System.Drawing.Point(12, 67)
        Me.treeReport.Name = "treeReport"
        Me.treeReport.OptionsView.ShowIndicator = False
        Me.treeReport.Size = New System.Drawing.Size(293, 384)
        Me.treeReport.TabIndex = 0
        '
        'tlcName
        '
        Me.tlcName.Caption = "名称"
        Me.tlcName.FieldName = "Text"
        Me.tlcName.Name = "tlcName"
        Me.tlcName.OptionsColumn.AllowEdit = False
        Me.tlcName.OptionsColumn.AllowMove = False
        Me.tlcName.OptionsColumn.ReadOnly = True
        Me.tlcName.OptionsFilter.AllowAutoFilter = False
        Me.tlcName.OptionsFilter.AllowFilter = False
        Me.tlcName.Visible = True
        Me.tlcName.VisibleIndex = 0
        Me.tlcName.Width = 172
        '
        'tlcId
        '
        Me.tlcId.Caption = "ID"
        Me.tlcId.FieldName = "Tag"
        Me.tlcId.Name = "tlcId"
        Me.tlcId.OptionsColumn.AllowEdit = False
        Me.tlcId.OptionsColumn.AllowFocus = False
        Me.tlcId.OptionsFilter.AllowAutoFilter = False
        Me.tlcId.OptionsFilter.AllowFilter = False
        Me.tlcId.Visible = True
        Me.tlcId.VisibleIndex = 1
        Me.tlcId.Width = 119
        '
        'lblBeamCount
        '
        Me.lblBeamCount.AutoSize = True
        Me.lblBeamCount.Location = New System.Drawing.Point(12, 18)
        Me.lblBeamCount.Name = "lblBeamCount"
        Me.lblBeamCount.Size = New System.Drawing.Size(95, 12)
        Me.lblBeamCount.TabIndex = 1
        Me.lblBeamCount.Text = "共有梁数量：0个"
        '
        'lblChangedCount
        '
        Me.lblChangedCount.AutoSize = True
        Me.lblChangedCount.Location = New System.Drawing.Point(12, 40)
        Me.lblChangedCount.Name = "lblChangedCount"
        Me.lblChangedCount.Size = New System.Drawing.Size(107, 12)
        Me.lblChangedCount.TabIndex = 2
        Me.lblChangedCount.Text = "已修改梁名称：0个"
        '
        'BeamReplaceReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 463)
        Me.Controls.Add(Me.lblChangedCount)
        Me.Controls.Add(Me.lblBeamCount)
        Me.Controls.Add(Me.treeReport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BeamReplaceReportForm"
        Me.ShowIcon = False
        Me.Text = "修改结果"
        Me.TopMost = True
        CType(Me.treeReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents treeReport As DevExpress.XtraTreeList.TreeList
    Friend WithEvents lblBeamCount As System.Windows.Forms.Label
    Friend WithEvents lblChangedCount As System.Windows.Forms.Label
    Friend WithEvents tlcName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tlcId As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
