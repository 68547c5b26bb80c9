<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClassificationRulesFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClassificationRulesFrm))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gcCpt = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cboTest = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.btnUnOK = New System.Windows.Forms.Button()
        Me.btnUnExpand = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsBtnExport = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnImport = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(921, 670)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.gcCpt)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1065, 624)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'gcCpt
        '
        Me.gcCpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCpt.Location = New System.Drawing.Point(3, 17)
        Me.gcCpt.MainView = Me.GridView1
        Me.gcCpt.Name = "gcCpt"
        Me.gcCpt.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cboTest})
        Me.gcCpt.Size = New System.Drawing.Size(1059, 604)
        Me.gcCpt.TabIndex = 9
        Me.gcCpt.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn3, Me.GridColumn7, Me.GridColumn2, Me.GridColumn1, Me.GridColumn4})
        Me.GridView1.GridControl = Me.gcCpt
        Me.GridView1.GroupCount = 1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "专业"
        Me.GridColumn3.FieldName = "Speciality"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 4
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "构件分组"
        Me.GridColumn7.FieldName = "GroupName"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "构件分类"
        Me.GridColumn2.FieldName = "Name"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        Me.GridColumn2.Width = 150
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "识别代码"
        Me.GridColumn1.FieldName = "KeyWord"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 816
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "排序号"
        Me.GridColumn4.FieldName = "OrderId"
        Me.GridColumn4.Name = "GridColumn4"
        '
        'cboTest
        '
        Me.cboTest.AutoHeight = False
        Me.cboTest.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTest.Name = "cboTest"
        '
        'btnUnOK
        '
        Me.btnUnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnOK.Location = New System.Drawing.Point(1002, 670)
        Me.btnUnOK.Name = "btnUnOK"
        Me.btnUnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnUnOK.TabIndex = 2
        Me.btnUnOK.Text = "取消"
        Me.btnUnOK.UseVisualStyleBackColor = True
        '
        'btnUnExpand
        '
        Me.btnUnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnExpand.Location = New System.Drawing.Point(96, 670)
        Me.btnUnExpand.Name = "btnUnExpand"
        Me.btnUnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnUnExpand.TabIndex = 14
        Me.btnUnExpand.Text = "全部收起"
        Me.btnUnExpand.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.Location = New System.Drawing.Point(15, 670)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand.TabIndex = 13
        Me.btnExpand.Text = "全部展开"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnExport, Me.tsBtnImport})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1089, 25)
        Me.ToolStrip1.TabIndex = 15
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsBtnExport
        '
        Me.tsBtnExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnExport.Image = CType(resources.GetObject("tsBtnExport.Image"), System.Drawing.Image)
        Me.tsBtnExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnExport.Name = "tsBtnExport"
        Me.tsBtnExport.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnExport.Text = "导出配置"
        '
        'tsBtnImport
        '
        Me.tsBtnImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnImport.Image = CType(resources.GetObject("tsBtnImport.Image"), System.Drawing.Image)
        Me.tsBtnImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnImport.Name = "tsBtnImport"
        Me.tsBtnImport.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnImport.Text = "导入配置"
        '
        'ClassificationRulesFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1089, 705)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnUnExpand)
        Me.Controls.Add(Me.btnExpand)
        Me.Controls.Add(Me.btnUnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOk)
        Me.Name = "ClassificationRulesFrm"
        Me.ShowIcon = False
        Me.Text = "构件分类规则"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents gcCpt As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cboTest As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnUnOK As Button
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnUnExpand As Button
    Friend WithEvents btnExpand As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsBtnExport As ToolStripButton
    Friend WithEvents tsBtnImport As ToolStripButton
End Class
