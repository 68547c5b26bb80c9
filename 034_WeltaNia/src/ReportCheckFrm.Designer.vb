<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportCheckFrm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tvClassname = New System.Windows.Forms.TreeView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnUnmatchCollapse = New System.Windows.Forms.Button()
        Me.btnUnmatchExpand = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnCharacter = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.SplitContainer_Result_Character = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tlContent = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn175 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn176 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn177 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn5 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tlCharacter = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.SplitContainer_Result_Character, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_Result_Character.Panel1.SuspendLayout()
        Me.SplitContainer_Result_Character.Panel2.SuspendLayout()
        Me.SplitContainer_Result_Character.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.tlContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.tlCharacter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Size = New System.Drawing.Size(882, 526)
        Me.SplitContainer1.SplitterDistance = 192
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 520)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "构件类型"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnCollapse)
        Me.Panel2.Controls.Add(Me.btnExpand)
        Me.Panel2.Location = New System.Drawing.Point(3, 487)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(185, 33)
        Me.Panel2.TabIndex = 1
        '
        'btnCollapse
        '
        Me.btnCollapse.Location = New System.Drawing.Point(98, 5)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapse.TabIndex = 1
        Me.btnCollapse.Text = "收 缩"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(17, 5)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand.TabIndex = 0
        Me.btnExpand.Text = "展 开"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.tvClassname)
        Me.Panel1.Location = New System.Drawing.Point(3, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(183, 466)
        Me.Panel1.TabIndex = 0
        '
        'tvClassname
        '
        Me.tvClassname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvClassname.Location = New System.Drawing.Point(0, 0)
        Me.tvClassname.Name = "tvClassname"
        Me.tvClassname.Size = New System.Drawing.Size(183, 466)
        Me.tvClassname.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.btnUnmatchCollapse)
        Me.Panel4.Controls.Add(Me.btnUnmatchExpand)
        Me.Panel4.Controls.Add(Me.btnClose)
        Me.Panel4.Controls.Add(Me.btnCharacter)
        Me.Panel4.Location = New System.Drawing.Point(3, 490)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(695, 33)
        Me.Panel4.TabIndex = 1
        '
        'btnUnmatchCollapse
        '
        Me.btnUnmatchCollapse.Location = New System.Drawing.Point(89, 5)
        Me.btnUnmatchCollapse.Name = "btnUnmatchCollapse"
        Me.btnUnmatchCollapse.Size = New System.Drawing.Size(75, 23)
        Me.btnUnmatchCollapse.TabIndex = 3
        Me.btnUnmatchCollapse.Text = "收 缩"
        Me.btnUnmatchCollapse.UseVisualStyleBackColor = True
        '
        'btnUnmatchExpand
        '
        Me.btnUnmatchExpand.Location = New System.Drawing.Point(7, 5)
        Me.btnUnmatchExpand.Name = "btnUnmatchExpand"
        Me.btnUnmatchExpand.Size = New System.Drawing.Size(75, 23)
        Me.btnUnmatchExpand.TabIndex = 2
        Me.btnUnmatchExpand.Text = "展 开"
        Me.btnUnmatchExpand.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(608, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "关 闭"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnCharacter
        '
        Me.btnCharacter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCharacter.Location = New System.Drawing.Point(524, 5)
        Me.btnCharacter.Name = "btnCharacter"
        Me.btnCharacter.Size = New System.Drawing.Size(75, 23)
        Me.btnCharacter.TabIndex = 1
        Me.btnCharacter.Text = "特征查看"
        Me.btnCharacter.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.SplitContainer_Result_Character)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(692, 486)
        Me.Panel3.TabIndex = 0
        '
        'SplitContainer_Result_Character
        '
        Me.SplitContainer_Result_Character.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_Result_Character.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_Result_Character.Name = "SplitContainer_Result_Character"
        '
        'SplitContainer_Result_Character.Panel1
        '
        Me.SplitContainer_Result_Character.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer_Result_Character.Panel2
        '
        Me.SplitContainer_Result_Character.Panel2.Controls.Add(Me.GroupBox3)
        Me.SplitContainer_Result_Character.Panel2Collapsed = True
        Me.SplitContainer_Result_Character.Size = New System.Drawing.Size(692, 486)
        Me.SplitContainer_Result_Character.SplitterDistance = 419
        Me.SplitContainer_Result_Character.SplitterWidth = 1
        Me.SplitContainer_Result_Character.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tlContent)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(686, 483)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "未匹配清单构件"
        '
        'tlContent
        '
        Me.tlContent.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn175, Me.TreeListColumn176, Me.TreeListColumn177, Me.TreeListColumn3, Me.TreeListColumn4, Me.TreeListColumn5})
        Me.tlContent.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlContent.Location = New System.Drawing.Point(3, 17)
        Me.tlContent.Name = "tlContent"
        Me.tlContent.OptionsFilter.AllowFilterEditor = False
        Me.tlContent.OptionsView.ShowIndicator = False
        Me.tlContent.Size = New System.Drawing.Size(680, 463)
        Me.tlContent.TabIndex = 5
        '
        'TreeListColumn175
        '
        Me.TreeListColumn175.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn175.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn175.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn175.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn175.Caption = "序号"
        Me.TreeListColumn175.FieldName = "序号"
        Me.TreeListColumn175.Name = "TreeListColumn175"
        Me.TreeListColumn175.OptionsColumn.AllowEdit = False
        Me.TreeListColumn175.OptionsColumn.AllowMove = False
        Me.TreeListColumn175.OptionsColumn.AllowSort = False
        Me.TreeListColumn175.OptionsColumn.FixedWidth = True
        Me.TreeListColumn175.OptionsColumn.ReadOnly = True
        Me.TreeListColumn175.OptionsFilter.AllowFilter = False
        Me.TreeListColumn175.Visible = True
        Me.TreeListColumn175.VisibleIndex = 0
        Me.TreeListColumn175.Width = 60
        '
        'TreeListColumn176
        '
        Me.TreeListColumn176.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn176.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn176.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn176.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn176.Caption = "构件类型/构件位置"
        Me.TreeListColumn176.FieldName = "构件类型/构件位置"
        Me.TreeListColumn176.Name = "TreeListColumn176"
        Me.TreeListColumn176.OptionsColumn.AllowEdit = False
        Me.TreeListColumn176.OptionsColumn.AllowMove = False
        Me.TreeListColumn176.OptionsColumn.AllowSort = False
        Me.TreeListColumn176.OptionsColumn.FixedWidth = True
        Me.TreeListColumn176.OptionsColumn.ReadOnly = True
        Me.TreeListColumn176.OptionsFilter.AllowFilter = False
        Me.TreeListColumn176.Visible = True
        Me.TreeListColumn176.VisibleIndex = 1
        Me.TreeListColumn176.Width = 206
        '
        'TreeListColumn177
        '
        Me.TreeListColumn177.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn177.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn177.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn177.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn177.Caption = "算量类型"
        Me.TreeListColumn177.FieldName = "算量类型"
        Me.TreeListColumn177.Name = "TreeListColumn177"
        Me.TreeListColumn177.OptionsColumn.AllowEdit = False
        Me.TreeListColumn177.OptionsColumn.AllowMove = False
        Me.TreeListColumn177.OptionsColumn.AllowSort = False
        Me.TreeListColumn177.OptionsColumn.FixedWidth = True
        Me.TreeListColumn177.OptionsColumn.ReadOnly = True
        Me.TreeListColumn177.OptionsFilter.AllowFilter = False
        Me.TreeListColumn177.Visible = True
        Me.TreeListColumn177.VisibleIndex = 2
        Me.TreeListColumn177.Width = 142
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "类型id"
        Me.TreeListColumn3.FieldName = "类型id"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "实例id"
        Me.TreeListColumn4.FieldName = "实例id"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        '
        'TreeListColumn5
        '
        Me.TreeListColumn5.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.Caption = "单体名称"
        Me.TreeListColumn5.FieldName = "单体名称"
        Me.TreeListColumn5.Name = "TreeListColumn5"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tlCharacter)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(96, 100)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "项目特征"
        '
        'tlCharacter
        '
        Me.tlCharacter.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2})
        Me.tlCharacter.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCharacter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCharacter.Location = New System.Drawing.Point(3, 17)
        Me.tlCharacter.Name = "tlCharacter"
        Me.tlCharacter.OptionsView.ShowIndicator = False
        Me.tlCharacter.Size = New System.Drawing.Size(90, 80)
        Me.tlCharacter.TabIndex = 6
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = "特征"
        Me.TreeListColumn1.FieldName = "特征"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 105
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.Caption = "内容"
        Me.TreeListColumn2.FieldName = "内容"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 129
        '
        'ReportCheckFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 526)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ReportCheckFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报表核查"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.SplitContainer_Result_Character.Panel1.ResumeLayout(False)
        Me.SplitContainer_Result_Character.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer_Result_Character, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_Result_Character.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.tlContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.tlCharacter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btnCollapse As Button
    Friend WithEvents btnExpand As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents SplitContainer_Result_Character As SplitContainer
    Friend WithEvents tvClassname As TreeView
    Friend WithEvents Panel4 As Panel
    Friend WithEvents btnClose As Button
    Friend WithEvents btnCharacter As Button
    Friend WithEvents Panel3 As Panel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Private WithEvents tlContent As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn175 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn176 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn177 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents tlCharacter As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents btnUnmatchCollapse As Button
    Friend WithEvents btnUnmatchExpand As Button
    Friend WithEvents TreeListColumn5 As DevExpress.XtraTreeList.Columns.TreeListColumn
End Class
