<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AZClassificationSortShow3DFrm_GALROLIN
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("方案模型分类体系")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AZClassificationSortShow3DFrm_GALROLIN))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tvwClass = New System.Windows.Forms.TreeView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkShow3D = New System.Windows.Forms.CheckBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.gcCpt = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cboTest = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.btnSkills = New System.Windows.Forms.Button()
        Me.btnUnExpand = New System.Windows.Forms.Button()
        Me.btnEditClass = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnSortRule = New System.Windows.Forms.Button()
        Me.radUnsorted = New System.Windows.Forms.RadioButton()
        Me.radSorted = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnTreeExpand = New System.Windows.Forms.Button()
        Me.btnTreeUnExpand = New System.Windows.Forms.Button()
        Me.btnUse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn_Search = New System.Windows.Forms.Button()
        Me.btn_Restore = New System.Windows.Forms.Button()
        Me.txtSearch = New DevExpress.XtraEditors.TextEdit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 176
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Size = New System.Drawing.Size(1145, 659)
        Me.SplitContainer1.SplitterDistance = 176
        Me.SplitContainer1.TabIndex = 8
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.tvwClass)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 650)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "分类体系"
        '
        'tvwClass
        '
        Me.tvwClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwClass.BackColor = System.Drawing.SystemColors.HighlightText
        Me.tvwClass.Location = New System.Drawing.Point(6, 18)
        Me.tvwClass.Name = "tvwClass"
        TreeNode1.Name = "ClassNode"
        TreeNode1.Text = "方案模型分类体系"
        Me.tvwClass.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.tvwClass.Size = New System.Drawing.Size(158, 626)
        Me.tvwClass.TabIndex = 10
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(965, 659)
        Me.Panel3.TabIndex = 6
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkShow3D)
        Me.GroupBox2.Controls.Add(Me.SplitContainer2)
        Me.GroupBox2.Controls.Add(Me.btnSkills)
        Me.GroupBox2.Controls.Add(Me.btnUnExpand)
        Me.GroupBox2.Controls.Add(Me.btnEditClass)
        Me.GroupBox2.Controls.Add(Me.btnExpand)
        Me.GroupBox2.Controls.Add(Me.btnSortRule)
        Me.GroupBox2.Controls.Add(Me.radUnsorted)
        Me.GroupBox2.Controls.Add(Me.radSorted)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(962, 650)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "专业构件分类"
        '
        'chkShow3D
        '
        Me.chkShow3D.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShow3D.AutoSize = True
        Me.chkShow3D.Location = New System.Drawing.Point(495, 18)
        Me.chkShow3D.Name = "chkShow3D"
        Me.chkShow3D.Size = New System.Drawing.Size(72, 16)
        Me.chkShow3D.TabIndex = 14
        Me.chkShow3D.Text = "显示三维"
        Me.chkShow3D.UseVisualStyleBackColor = True
        Me.chkShow3D.Visible = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.Location = New System.Drawing.Point(6, 45)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.gcCpt)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ElementHost1)
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Size = New System.Drawing.Size(950, 599)
        Me.SplitContainer2.SplitterDistance = 669
        Me.SplitContainer2.TabIndex = 13
        '
        'gcCpt
        '
        Me.gcCpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gcCpt.Location = New System.Drawing.Point(0, 0)
        Me.gcCpt.MainView = Me.GridView1
        Me.gcCpt.Name = "gcCpt"
        Me.gcCpt.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cboTest})
        Me.gcCpt.Size = New System.Drawing.Size(950, 599)
        Me.gcCpt.TabIndex = 8
        Me.gcCpt.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn8, Me.GridColumn3, Me.GridColumn7, Me.GridColumn4, Me.GridColumn2, Me.GridColumn1, Me.GridColumn5, Me.GridColumn6, Me.GridColumn9, Me.GridColumn10})
        Me.GridView1.GridControl = Me.gcCpt
        Me.GridView1.GroupCount = 1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowColumnResizing = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "序号"
        Me.GridColumn8.FieldName = "_OrderId"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 0
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "专业"
        Me.GridColumn3.FieldName = "SpecialityName"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 4
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "系统分组"
        Me.GridColumn7.FieldName = "GroupName"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "分类"
        Me.GridColumn4.FieldName = "AlreadyClass"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 1
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "设计属性"
        Me.GridColumn2.FieldName = "_DesignAttr"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 2
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "名称"
        Me.GridColumn1.FieldName = "ElemName"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 3
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "SpecialtyId"
        Me.GridColumn5.FieldName = "ElemId"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "来源"
        Me.GridColumn6.FieldName = "LinkStyle"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 4
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "构件Id"
        Me.GridColumn9.FieldName = "ElemId"
        Me.GridColumn9.Name = "GridColumn9"
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "PathName"
        Me.GridColumn10.FieldName = "PathName"
        Me.GridColumn10.Name = "GridColumn10"
        '
        'cboTest
        '
        Me.cboTest.AutoHeight = False
        Me.cboTest.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTest.Name = "cboTest"
        '
        'ElementHost1
        '
        Me.ElementHost1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Location = New System.Drawing.Point(0, 0)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(96, 100)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Nothing
        '
        'btnSkills
        '
        Me.btnSkills.Location = New System.Drawing.Point(154, 16)
        Me.btnSkills.Name = "btnSkills"
        Me.btnSkills.Size = New System.Drawing.Size(60, 23)
        Me.btnSkills.TabIndex = 12
        Me.btnSkills.Text = "技巧"
        Me.btnSkills.UseVisualStyleBackColor = True
        '
        'btnUnExpand
        '
        Me.btnUnExpand.Location = New System.Drawing.Point(88, 16)
        Me.btnUnExpand.Name = "btnUnExpand"
        Me.btnUnExpand.Size = New System.Drawing.Size(60, 23)
        Me.btnUnExpand.TabIndex = 12
        Me.btnUnExpand.Text = "折叠"
        Me.btnUnExpand.UseVisualStyleBackColor = True
        '
        'btnEditClass
        '
        Me.btnEditClass.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditClass.Location = New System.Drawing.Point(782, 16)
        Me.btnEditClass.Name = "btnEditClass"
        Me.btnEditClass.Size = New System.Drawing.Size(78, 23)
        Me.btnEditClass.TabIndex = 12
        Me.btnEditClass.Text = "编辑分类"
        Me.btnEditClass.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(22, 16)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(60, 23)
        Me.btnExpand.TabIndex = 11
        Me.btnExpand.Text = "展开"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'btnSortRule
        '
        Me.btnSortRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSortRule.Location = New System.Drawing.Point(867, 16)
        Me.btnSortRule.Name = "btnSortRule"
        Me.btnSortRule.Size = New System.Drawing.Size(78, 23)
        Me.btnSortRule.TabIndex = 9
        Me.btnSortRule.Text = "分类规则"
        Me.btnSortRule.UseVisualStyleBackColor = True
        '
        'radUnsorted
        '
        Me.radUnsorted.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radUnsorted.AutoSize = True
        Me.radUnsorted.Location = New System.Drawing.Point(693, 19)
        Me.radUnsorted.Name = "radUnsorted"
        Me.radUnsorted.Size = New System.Drawing.Size(83, 16)
        Me.radUnsorted.TabIndex = 11
        Me.radUnsorted.TabStop = True
        Me.radUnsorted.Text = "待分类构件"
        Me.radUnsorted.UseVisualStyleBackColor = True
        '
        'radSorted
        '
        Me.radSorted.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radSorted.AutoSize = True
        Me.radSorted.Checked = True
        Me.radSorted.Location = New System.Drawing.Point(596, 19)
        Me.radSorted.Name = "radSorted"
        Me.radSorted.Size = New System.Drawing.Size(83, 16)
        Me.radSorted.TabIndex = 10
        Me.radSorted.TabStop = True
        Me.radSorted.Text = "已分类构件"
        Me.radSorted.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(990, 674)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(911, 674)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnTreeExpand
        '
        Me.btnTreeExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTreeExpand.Location = New System.Drawing.Point(21, 667)
        Me.btnTreeExpand.Name = "btnTreeExpand"
        Me.btnTreeExpand.Size = New System.Drawing.Size(60, 23)
        Me.btnTreeExpand.TabIndex = 11
        Me.btnTreeExpand.Text = "展开"
        Me.btnTreeExpand.UseVisualStyleBackColor = True
        '
        'btnTreeUnExpand
        '
        Me.btnTreeUnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTreeUnExpand.Location = New System.Drawing.Point(105, 667)
        Me.btnTreeUnExpand.Name = "btnTreeUnExpand"
        Me.btnTreeUnExpand.Size = New System.Drawing.Size(60, 23)
        Me.btnTreeUnExpand.TabIndex = 12
        Me.btnTreeUnExpand.Text = "折叠"
        Me.btnTreeUnExpand.UseVisualStyleBackColor = True
        '
        'btnUse
        '
        Me.btnUse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUse.Location = New System.Drawing.Point(1070, 674)
        Me.btnUse.Name = "btnUse"
        Me.btnUse.Size = New System.Drawing.Size(75, 23)
        Me.btnUse.TabIndex = 13
        Me.btnUse.Text = "应用"
        Me.btnUse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(217, 674)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(191, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "说明：构件根据专业建立分类"
        '
        'btn_Search
        '
        Me.btn_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Search.Location = New System.Drawing.Point(775, 674)
        Me.btn_Search.Name = "btn_Search"
        Me.btn_Search.Size = New System.Drawing.Size(49, 23)
        Me.btn_Search.TabIndex = 16
        Me.btn_Search.Text = "查询"
        Me.btn_Search.UseVisualStyleBackColor = True
        '
        'btn_Restore
        '
        Me.btn_Restore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Restore.Location = New System.Drawing.Point(830, 674)
        Me.btn_Restore.Name = "btn_Restore"
        Me.btn_Restore.Size = New System.Drawing.Size(49, 23)
        Me.btn_Restore.TabIndex = 17
        Me.btn_Restore.Text = "还原"
        Me.btn_Restore.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.EditValue = ""
        Me.txtSearch.Location = New System.Drawing.Point(633, 677)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Properties.NullValuePrompt = "名称过滤"
        Me.txtSearch.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtSearch.Size = New System.Drawing.Size(136, 20)
        Me.txtSearch.TabIndex = 18
        '
        'AZClassificationSortShow3DFrm_GALROLIN
        '
        Me.AcceptButton = Me.btn_Search
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1169, 707)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.btn_Restore)
        Me.Controls.Add(Me.btn_Search)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnUse)
        Me.Controls.Add(Me.btnTreeUnExpand)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnTreeExpand)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "AZClassificationSortShow3DFrm_GALROLIN"
        Me.ShowIcon = False
        Me.Text = "属性分类"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.gcCpt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUnExpand As System.Windows.Forms.Button
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents tvwClass As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditClass As System.Windows.Forms.Button
    Friend WithEvents gcCpt As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cboTest As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnSortRule As System.Windows.Forms.Button
    Friend WithEvents radUnsorted As System.Windows.Forms.RadioButton
    Friend WithEvents radSorted As System.Windows.Forms.RadioButton
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnTreeExpand As System.Windows.Forms.Button
    Friend WithEvents btnTreeUnExpand As System.Windows.Forms.Button
    Friend WithEvents btnUse As System.Windows.Forms.Button
    Friend WithEvents chkShow3D As System.Windows.Forms.CheckBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_Search As System.Windows.Forms.Button
    Friend WithEvents btn_Restore As System.Windows.Forms.Button
    Friend WithEvents txtSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnSkills As System.Windows.Forms.Button
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
End Class
