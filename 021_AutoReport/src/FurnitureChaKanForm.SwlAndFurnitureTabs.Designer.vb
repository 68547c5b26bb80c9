Partial Class FurnitureChaKanForm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        'TreeListColumn155
        'TreeListColumn156
        '
        TreeListColumn155.Name = "Up后缀"
        TreeListColumn156.Caption = "上层"
        TreeListColumn156.FieldName = "上层"
        TreeListColumn156.Name = "Treelist_Zong"
        '
        'qddegj
        '
        qddegj.Controls.Add(ssQddemx)
        qddegj.Controls.Add(Panel1)
        qddegj.Controls.Add(tvQddemx)
        qddegj.Location = New System.Drawing.Point(4, 76)
        qddegj.Name = "qddegj"
        qddegj.Padding = New System.Windows.Forms.Padding(3)
        qddegj.Size = New System.Drawing.Size(282, 147)
        qddegj.TabIndex = 0
        qddegj.Text = "起点端"
        qddegj.UseVisualStyleBackColor = True
        '
        'ssQddemx
        '
        ssQddemx.BackColor = System.Drawing.Color.WhiteSmoke
        ssQddemx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tlStatusQddemx})
        ssQddemx.Location = New System.Drawing.Point(3, 122)
        ssQddemx.Name = "ssQddemx"
        ssQddemx.Size = New System.Drawing.Size(276, 22)
        ssQddemx.TabIndex = 6
        ssQddemx.Text = "StatusStrip1"
        '
        'tlStatusQddemx
        '
        tlStatusQddemx.Name = "tlStatusQddemx"
        tlStatusQddemx.Size = New System.Drawing.Size(0, 17)
        '
        'Panel1
        '
        Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Panel1.Controls.Add(tlQddemx)
        Panel1.Location = New System.Drawing.Point(199, 0)
        Panel1.Name = "Panel1"
        Panel1.Size = New System.Drawing.Size(1181, 549)
        Panel1.TabIndex = 1
        '
        'tlQddemx
        '
        tlQddemx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        tlQddemx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        tlQddemx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {TreeListColumn1, TreeListColumn2, TreeListColumn3, TreeListColumn4, TreeListColumn5, TreeListColumn6, TreeListColumn7})
        tlQddemx.ContextMenuStrip = cmUnion
        tlQddemx.Cursor = System.Windows.Forms.Cursors.Default
        tlQddemx.Location = New System.Drawing.Point(0, 0)
        tlQddemx.Name = "tlQddemx"
        tlQddemx.OptionsSelection.MultiSelect = True
        tlQddemx.Size = New System.Drawing.Size(1181, 521)
        tlQddemx.TabIndex = 2
        tlQddemx.TreeLevelWidth = 12
        '
        'TreeListColumn1
        '
        TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn1.Caption = "序号"
        TreeListColumn1.FieldName = "序号"
        TreeListColumn1.MinWidth = 16
        TreeListColumn1.Name = "序号"
        TreeListColumn1.OptionsColumn.AllowEdit = False
        TreeListColumn1.OptionsColumn.AllowMove = False
        TreeListColumn1.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn1.OptionsColumn.AllowSort = False
        TreeListColumn1.OptionsColumn.FixedWidth = True
        TreeListColumn1.OptionsColumn.ReadOnly = True
        TreeListColumn1.Visible = True
        TreeListColumn1.VisibleIndex = 0
        TreeListColumn1.Width = 60
        '
        'TreeListColumn2
        '
        TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn2.Caption = "类别"
        TreeListColumn2.FieldName = "类别"
        TreeListColumn2.Name = "类别"
        TreeListColumn2.OptionsColumn.AllowEdit = False
        TreeListColumn2.OptionsColumn.AllowMove = False
        TreeListColumn2.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn2.OptionsColumn.AllowSort = False
        TreeListColumn2.OptionsColumn.FixedWidth = True
        TreeListColumn2.OptionsColumn.ReadOnly = True
        TreeListColumn2.Visible = True
        TreeListColumn2.VisibleIndex = 1
        TreeListColumn2.Width = 200
        '
        'TreeListColumn3
        '
        TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn3.Caption = "数量"
        TreeListColumn3.FieldName = "数量"
        TreeListColumn3.MinWidth = 16
        TreeListColumn3.Name = "数量"
        TreeListColumn3.OptionsColumn.AllowEdit = False
        TreeListColumn3.OptionsColumn.AllowMove = False
        TreeListColumn3.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn3.OptionsColumn.AllowSort = False
        TreeListColumn3.OptionsColumn.FixedWidth = True
        TreeListColumn3.OptionsColumn.ReadOnly = True
        TreeListColumn3.Visible = True
        TreeListColumn3.VisibleIndex = 2
        TreeListColumn3.Width = 50
        '
        'TreeListColumn4
        '
        TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn4.Caption = "备注"
        TreeListColumn4.FieldName = "备注"
        TreeListColumn4.MinWidth = 16
        TreeListColumn4.Name = "备注"
        TreeListColumn4.OptionsColumn.AllowEdit = False
        TreeListColumn4.OptionsColumn.AllowMove = False
        TreeListColumn4.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn4.OptionsColumn.AllowSort = False
        TreeListColumn4.OptionsColumn.FixedWidth = True
        TreeListColumn4.OptionsColumn.ReadOnly = True
        TreeListColumn4.Visible = True
        TreeListColumn4.VisibleIndex = 3
        TreeListColumn4.Width = 100
        '
        'TreeListColumn5
        '
        TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn5.Caption = "清单名称"
        TreeListColumn5.FieldName = "清单名称"
        TreeListColumn5.Name = "清单名称"
        TreeListColumn5.OptionsColumn.AllowEdit = False
        TreeListColumn5.OptionsColumn.AllowMove = False
        TreeListColumn5.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn5.OptionsColumn.AllowSort = False
        TreeListColumn5.OptionsColumn.ReadOnly = True
        TreeListColumn5.Visible = True
        TreeListColumn5.VisibleIndex = 4
        '
        'TreeListColumn6
        '
        TreeListColumn6.Caption = "工作集"
        TreeListColumn6.FieldName = "工作集"
        TreeListColumn6.Name = "工作集"
        TreeListColumn6.OptionsColumn.AllowMove = False
        TreeListColumn6.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn7
        '
        TreeListColumn7.Caption = "上层"
        TreeListColumn7.FieldName = "上层"
        TreeListColumn7.Name = "上层"
        TreeListColumn7.OptionsColumn.AllowMove = False
        TreeListColumn7.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'tvQddemx
        '
        tvQddemx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        tvQddemx.Location = New System.Drawing.Point(0, 0)
        tvQddemx.Name = "tvQddemx"
        tvQddemx.Size = New System.Drawing.Size(193, 521)
        tvQddemx.TabIndex = 0
        '
        'swlgcl
        '
        swlgcl.Controls.Add(Panel12)
        swlgcl.Controls.Add(ssSwlhz)
        swlgcl.Controls.Add(tlSwlhz)
        swlgcl.Location = New System.Drawing.Point(4, 76)
        swlgcl.Name = "swlgcl"
        swlgcl.Size = New System.Drawing.Size(282, 147)
        swlgcl.TabIndex = 7
        swlgcl.Text = "数量统计"
        swlgcl.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Panel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel12.BackColor = System.Drawing.Color.Transparent
        Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel12.Controls.Add(rbtnDEHz)
        Panel12.Controls.Add(rbtnQDHz)
        Panel12.Location = New System.Drawing.Point(0, 0)
        Panel12.Name = "Panel12"
        Panel12.Size = New System.Drawing.Size(1379, 29)
        Panel12.TabIndex = 9
        '
        'rbtnDEHz
        '
        rbtnDEHz.AutoSize = True
        rbtnDEHz.Location = New System.Drawing.Point(85, 5)
        rbtnDEHz.Name = "rbtnDEHz"
        rbtnDEHz.Size = New System.Drawing.Size(71, 16)
        rbtnDEHz.TabIndex = 33
        rbtnDEHz.Text = "德恩清单"
        rbtnDEHz.UseVisualStyleBackColor = True
        '
        'rbtnQDHz
        '
        rbtnQDHz.AutoSize = True
        rbtnQDHz.Checked = True
        rbtnQDHz.Location = New System.Drawing.Point(8, 5)
        rbtnQDHz.Name = "rbtnQDHz"
        rbtnQDHz.Size = New System.Drawing.Size(71, 16)
        rbtnQDHz.TabIndex = 32
        rbtnQDHz.TabStop = True
        rbtnQDHz.Text = "清单汇总"
        rbtnQDHz.UseVisualStyleBackColor = True
        '
        'ssSwlhz
        '
        ssSwlhz.BackColor = System.Drawing.Color.WhiteSmoke
        ssSwlhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tlStatusSwlhz})
        ssSwlhz.Location = New System.Drawing.Point(0, 125)
        ssSwlhz.Name = "ssSwlhz"
        ssSwlhz.Size = New System.Drawing.Size(282, 22)
        ssSwlhz.TabIndex = 8
        ssSwlhz.Text = "StatusStrip1"
        '
        'tlStatusSwlhz
        '
        tlStatusSwlhz.Name = "tlStatusSwlhz"
        tlStatusSwlhz.Size = New System.Drawing.Size(0, 17)
        '
        'tlSwlhz
        '
        tlSwlhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        tlSwlhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {TreeListColumn118, TreeListColumn119, TreeListColumn120, TreeListColumn121, TreeListColumn122, TreeListColumn123, TreeListColumn124, TreeListColumn125})
        tlSwlhz.Cursor = System.Windows.Forms.Cursors.Default
        tlSwlhz.Location = New System.Drawing.Point(0, 28)
        tlSwlhz.Name = "tlSwlhz"
        tlSwlhz.Size = New System.Drawing.Size(1379, 496)
        tlSwlhz.TabIndex = 7
        '
        'TreeListColumn118
        '
        TreeListColumn118.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn118.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn118.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn118.Caption = "序号"
        TreeListColumn118.FieldName = "序号"
        TreeListColumn118.Name = "汇总序号"
        TreeListColumn118.OptionsColumn.AllowEdit = False
        TreeListColumn118.OptionsColumn.AllowMove = False
        TreeListColumn118.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn118.OptionsColumn.AllowSort = False
        TreeListColumn118.OptionsColumn.FixedWidth = True
        TreeListColumn118.OptionsColumn.ReadOnly = True
        TreeListColumn118.Visible = True
        TreeListColumn118.VisibleIndex = 0
        TreeListColumn118.Width = 60
        '
        'TreeListColumn119
        '
        TreeListColumn119.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn119.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn119.Caption = "一级"
        TreeListColumn119.FieldName = "一级"
        TreeListColumn119.Name = "一级"
        TreeListColumn119.OptionsColumn.AllowEdit = False
        TreeListColumn119.OptionsColumn.AllowMove = False
        TreeListColumn119.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn119.OptionsColumn.AllowSort = False
        TreeListColumn119.OptionsColumn.FixedWidth = True
        TreeListColumn119.OptionsColumn.ReadOnly = True
        TreeListColumn119.Visible = True
        TreeListColumn119.VisibleIndex = 1
        TreeListColumn119.Width = 150
        '
        'TreeListColumn120
        '
        TreeListColumn120.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn120.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn120.Caption = "二级"
        TreeListColumn120.FieldName = "二级"
        TreeListColumn120.Name = "二级"
        TreeListColumn120.OptionsColumn.AllowEdit = False
        TreeListColumn120.OptionsColumn.AllowMove = False
        TreeListColumn120.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn120.OptionsColumn.AllowSort = False
        TreeListColumn120.OptionsColumn.FixedWidth = True
        TreeListColumn120.OptionsColumn.ReadOnly = True
        TreeListColumn120.Visible = True
        TreeListColumn120.VisibleIndex = 2
        TreeListColumn120.Width = 150
        '
        'TreeListColumn121
        '
        TreeListColumn121.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn121.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn121.Caption = "三级"
        TreeListColumn121.FieldName = "三级"
        TreeListColumn121.Name = "三级"
        TreeListColumn121.OptionsColumn.AllowEdit = False
        TreeListColumn121.OptionsColumn.AllowMove = False
        TreeListColumn121.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn121.OptionsColumn.AllowSort = False
        TreeListColumn121.OptionsColumn.FixedWidth = True
        TreeListColumn121.OptionsColumn.ReadOnly = True
        TreeListColumn121.Visible = True
        TreeListColumn121.VisibleIndex = 3
        TreeListColumn121.Width = 150
        '
        'TreeListColumn122
        '
        TreeListColumn122.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn122.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn122.Caption = "数量"
        TreeListColumn122.FieldName = "数量"
        TreeListColumn122.Name = "数量"
        TreeListColumn122.OptionsColumn.AllowEdit = False
        TreeListColumn122.OptionsColumn.AllowMove = False
        TreeListColumn122.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn122.OptionsColumn.AllowSort = False
        TreeListColumn122.OptionsColumn.FixedWidth = True
        TreeListColumn122.OptionsColumn.ReadOnly = True
        TreeListColumn122.Visible = True
        TreeListColumn122.VisibleIndex = 4
        TreeListColumn122.Width = 50
        '
        'TreeListColumn123
        '
        TreeListColumn123.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn123.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn123.Caption = "备注"
        TreeListColumn123.FieldName = "备注"
        TreeListColumn123.Name = "备注"
        TreeListColumn123.OptionsColumn.AllowEdit = False
        TreeListColumn123.OptionsColumn.AllowMove = False
        TreeListColumn123.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn123.OptionsColumn.AllowSort = False
        TreeListColumn123.OptionsColumn.ReadOnly = True
        TreeListColumn123.Visible = True
        TreeListColumn123.VisibleIndex = 5
        TreeListColumn123.Width = 527
        '
        'TreeListColumn124
        '
        TreeListColumn124.Caption = "总价"
        TreeListColumn124.FieldName = "总价"
        TreeListColumn124.Name = "总价"
        TreeListColumn124.OptionsColumn.AllowMove = False
        TreeListColumn124.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn125
        '
        TreeListColumn125.Caption = "代码"
        TreeListColumn125.FieldName = "代码"
        TreeListColumn125.Name = "代码"
        TreeListColumn125.OptionsColumn.AllowMove = False
        TreeListColumn125.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'swlgj
        '
        swlgj.Controls.Add(tlSwlmx)
        swlgj.Controls.Add(Panel11)
        swlgj.Controls.Add(ssSwlmx)
        swlgj.Controls.Add(tvSwlmx)
        swlgj.Location = New System.Drawing.Point(4, 76)
        swlgj.Name = "swlgj"
        swlgj.Size = New System.Drawing.Size(282, 147)
        swlgj.TabIndex = 6
        swlgj.Text = "数量规则"
        swlgj.UseVisualStyleBackColor = True
        '
        'tlSwlmx
        '
        tlSwlmx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        tlSwlmx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        tlSwlmx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {TreeListColumn69, TreeListColumn70, TreeListColumn71, TreeListColumn72, TreeListColumn73, TreeListColumn74, TreeListColumn75})
        tlSwlmx.ContextMenuStrip = cmUnion
        tlSwlmx.Cursor = System.Windows.Forms.Cursors.Default
        tlSwlmx.Location = New System.Drawing.Point(199, 31)
        tlSwlmx.Name = "tlSwlmx"
        tlSwlmx.OptionsSelection.MultiSelect = True
        tlSwlmx.OptionsView.ShowIndicator = False
        tlSwlmx.Size = New System.Drawing.Size(0, 0)
        tlSwlmx.TabIndex = 4
        tlSwlmx.TreeLevelWidth = 12
        '
        'TreeListColumn69
        '
        TreeListColumn69.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn69.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn69.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn69.Caption = "序号"
        TreeListColumn69.FieldName = "序号"
        TreeListColumn69.MinWidth = 16
        TreeListColumn69.Name = "序号"
        TreeListColumn69.OptionsColumn.AllowEdit = False
        TreeListColumn69.OptionsColumn.AllowMove = False
        TreeListColumn69.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn69.OptionsColumn.AllowSort = False
        TreeListColumn69.OptionsColumn.FixedWidth = True
        TreeListColumn69.OptionsColumn.ReadOnly = True
        TreeListColumn69.Visible = True
        TreeListColumn69.VisibleIndex = 0
        TreeListColumn69.Width = 60
        '
        'TreeListColumn70
        '
        TreeListColumn70.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn70.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn70.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn70.Caption = "类别"
        TreeListColumn70.FieldName = "类别"
        TreeListColumn70.Name = "类别"
        TreeListColumn70.OptionsColumn.AllowEdit = False
        TreeListColumn70.OptionsColumn.AllowMove = False
        TreeListColumn70.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn70.OptionsColumn.AllowSort = False
        TreeListColumn70.OptionsColumn.FixedWidth = True
        TreeListColumn70.OptionsColumn.ReadOnly = True
        TreeListColumn70.Visible = True
        TreeListColumn70.VisibleIndex = 1
        TreeListColumn70.Width = 200
        '
        'TreeListColumn71
        '
        TreeListColumn71.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn71.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn71.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn71.Caption = "数量"
        TreeListColumn71.FieldName = "数量"
        TreeListColumn71.MinWidth = 16
        TreeListColumn71.Name = "数量"
        TreeListColumn71.OptionsColumn.AllowEdit = False
        TreeListColumn71.OptionsColumn.AllowMove = False
        TreeListColumn71.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn71.OptionsColumn.AllowSort = False
        TreeListColumn71.OptionsColumn.FixedWidth = True
        TreeListColumn71.OptionsColumn.ReadOnly = True
        TreeListColumn71.Visible = True
        TreeListColumn71.VisibleIndex = 2
        TreeListColumn71.Width = 50
        '
        'TreeListColumn72
        '
        TreeListColumn72.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn72.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn72.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn72.Caption = "备注"
        TreeListColumn72.FieldName = "备注"
        TreeListColumn72.MinWidth = 16
        TreeListColumn72.Name = "备注"
        TreeListColumn72.OptionsColumn.AllowEdit = False
        TreeListColumn72.OptionsColumn.AllowMove = False
        TreeListColumn72.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn72.OptionsColumn.AllowSort = False
        TreeListColumn72.OptionsColumn.FixedWidth = True
        TreeListColumn72.OptionsColumn.ReadOnly = True
        TreeListColumn72.Visible = True
        TreeListColumn72.VisibleIndex = 3
        TreeListColumn72.Width = 100
        '
        'TreeListColumn73
        '
        TreeListColumn73.AppearanceHeader.Options.UseTextOptions = True
        TreeListColumn73.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        TreeListColumn73.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        TreeListColumn73.Caption = "清单名称"
        TreeListColumn73.FieldName = "清单名称"
        TreeListColumn73.Name = "清单名称"
        TreeListColumn73.OptionsColumn.AllowEdit = False
        TreeListColumn73.OptionsColumn.AllowMove = False
        TreeListColumn73.OptionsColumn.AllowMoveToCustomizationForm = False
        TreeListColumn73.OptionsColumn.AllowSort = False
        TreeListColumn73.OptionsColumn.ReadOnly = True
        TreeListColumn73.Visible = True
        TreeListColumn73.VisibleIndex = 4
        '
        'TreeListColumn74
        '
        TreeListColumn74.Caption = "工作集"
        TreeListColumn74.FieldName = "工作集"
        TreeListColumn74.Name = "工作集"
        TreeListColumn74.OptionsColumn.AllowMove = False
        TreeListColumn74.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn75
        '
        TreeListColumn75.Caption = "上层"
        TreeListColumn75.FieldName = "上层"
        TreeListColumn75.Name = "上层"
        TreeListColumn75.OptionsColumn.AllowMove = False
        TreeListColumn75.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'Panel11
        '
        Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Panel11.BackColor = System.Drawing.Color.Transparent
        Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel11.Controls.Add(rbtnDERule)
        Panel11.Controls.Add(rbtnQDRule)
        Panel11.Location = New System.Drawing.Point(199, 3)
        Panel11.Name = "Panel11"
        Panel11.Size = New System.Drawing.Size(0, 29)
        Panel11.TabIndex = 8
        '
        'rbtnDERule
        '
        rbtnDERule.AutoSize = True
        rbtnDERule.Location = New System.Drawing.Point(85, 5)
        rbtnDERule.Name = "rbtnDERule"
        rbtnDERule.Size = New System.Drawing.Size(71, 16)
        rbtnDERule.TabIndex = 33
        rbtnDERule.Text = "德恩清单"
        rbtnDERule.UseVisualStyleBackColor = True
        '
        'rbtnQDRule
        '
        rbtnQDRule.AutoSize = True
        rbtnQDRule.Checked = True
        rbtnQDRule.Location = New System.Drawing.Point(8, 5)
        rbtnQDRule.Name = "rbtnQDRule"
        rbtnQDRule.Size = New System.Drawing.Size(71, 16)
        rbtnQDRule.TabIndex = 32
        rbtnQDRule.TabStop = True
        rbtnQDRule.Text = "清单汇总"
        rbtnQDRule.UseVisualStyleBackColor = True
        '
        'ssSwlmx
        '
        ssSwlmx.BackColor = System.Drawing.Color.WhiteSmoke
        ssSwlmx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tlStatusSwlmx})
        ssSwlmx.Location = New System.Drawing.Point(0, 125)
        ssSwlmx.Name = "ssSwlmx"
        ssSwlmx.Size = New System.Drawing.Size(282, 22)
        ssSwlmx.TabIndex = 5
        ssSwlmx.Text = "StatusStrip1"
        '
        'tlStatusSwlmx
        '
        tlStatusSwlmx.Name = "tlStatusSwlmx"
        tlStatusSwlmx.Size = New System.Drawing.Size(0, 17)
        '
        'tvSwlmx
        '
        tvSwlmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        tvSwlmx.Location = New System.Drawing.Point(0, 0)
        tvSwlmx.Name = "tvSwlmx"
        tvSwlmx.Size = New System.Drawing.Size(193, 0)
        tvSwlmx.TabIndex = 3
        '
        'TabZong
        '
        TabZong.Controls.Add(swlgj)
        TabZong.Controls.Add(swlgcl)
        TabZong.Controls.Add(qddegj)
        TabZong.Controls.Add(qddefbfx)
        TabZong.Controls.Add(qddecsqd)
        TabZong.Controls.Add(zdyhzb)
        TabZong.Controls.Add(qddegcl)
        TabZong.Controls.Add(qddezshz)
        TabZong.Controls.Add(qddemcdhz)
        TabZong.Controls.Add(zbhz)
        TabZong.Dock = System.Windows.Forms.DockStyle.Fill
        TabZong.Location = New System.Drawing.Point(0, 0)
        TabZong.Multiline = True
        TabZong.Name = "TabZong"
        TabZong.SelectedIndex = 0
        TabZong.Size = New System.Drawing.Size(290, 227)
        TabZong.TabIndex = 4
        TabZong.Visible = False
        '
        'SplitContainer_auto_all
        '
        SplitContainer_auto_all.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        SplitContainer_auto_all.Location = New System.Drawing.Point(800, 98)
        SplitContainer_auto_all.Name = "SplitContainer_auto_all"
        '
        'SplitContainer_auto_all.Panel1
        '
        SplitContainer_auto_all.Panel1.Controls.Add(GroupBox_FBName_auto)
        '
        'SplitContainer_auto_all.Panel2
        '
        SplitContainer_auto_all.Panel2.Controls.Add(SplitContainer2)
        SplitContainer_auto_all.Size = New System.Drawing.Size(464, 454)
        SplitContainer_auto_all.SplitterDistance = 170
        SplitContainer_auto_all.TabIndex = 6
        '
        'SplitContainer2
        '
        SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer2.Location = New System.Drawing.Point(0, 0)
        SplitContainer2.Name = "SplitContainer2"
        SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        SplitContainer2.Panel1.Controls.Add(GroupBox_FBFXQD_auto)
        '
        'SplitContainer2.Panel2
        '
        SplitContainer2.Panel2.Controls.Add(TabZong)
        SplitContainer2.Size = New System.Drawing.Size(290, 454)
        SplitContainer2.SplitterDistance = 223
        SplitContainer2.TabIndex = 0
        '
        'Panel15
        '
        Panel15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Panel15.Controls.Add(tabControlFurniture)
        Panel15.Location = New System.Drawing.Point(0, 33)
        Panel15.Name = "Panel15"
        Panel15.Size = New System.Drawing.Size(1387, 571)
        Panel15.TabIndex = 7
        '
        'tabControlFurniture
        '
        tabControlFurniture.Controls.Add(tabdq)
        tabControlFurniture.Controls.Add(tabdqfc)
        tabControlFurniture.Controls.Add(tabjj)
        tabControlFurniture.Controls.Add(tabcl)
        tabControlFurniture.Controls.Add(tabznms)
        tabControlFurniture.Controls.Add(tabmp)
        tabControlFurniture.Controls.Add(tabmt)
        tabControlFurniture.Controls.Add(tabwq)
        tabControlFurniture.Controls.Add(tabznsdb)
        tabControlFurniture.Controls.Add(Tabztwy)
        tabControlFurniture.Controls.Add(TabFireExtinguisher)
        tabControlFurniture.Dock = System.Windows.Forms.DockStyle.Fill
        tabControlFurniture.Location = New System.Drawing.Point(0, 0)
        tabControlFurniture.Name = "tabControlFurniture"
        tabControlFurniture.SelectedIndex = 0
        tabControlFurniture.Size = New System.Drawing.Size(1387, 571)
        tabControlFurniture.TabIndex = 0
        '
        'tabdq
        '
        tabdq.Controls.Add(tldq)
        tabdq.Location = New System.Drawing.Point(4, 22)
        tabdq.Name = "tabdq"
        tabdq.Padding = New System.Windows.Forms.Padding(3)
        tabdq.Size = New System.Drawing.Size(1379, 545)
        tabdq.TabIndex = 0
        tabdq.Text = "地漆"
        tabdq.UseVisualStyleBackColor = True
        '
        'tldq
        '
        tldq.Dock = System.Windows.Forms.DockStyle.Fill
        tldq.Location = New System.Drawing.Point(3, 3)
        tldq.Name = "tldq"
        tldq.Size = New System.Drawing.Size(1373, 539)
        tldq.TabIndex = 0
        '
        'tabdqfc
        '
        tabdqfc.Controls.Add(tldqfc)
        tabdqfc.Location = New System.Drawing.Point(4, 22)
        tabdqfc.Name = "tabdqfc"
        tabdqfc.Padding = New System.Windows.Forms.Padding(3)
        tabdqfc.Size = New System.Drawing.Size(1379, 545)
        tabdqfc.TabIndex = 1
        tabdqfc.Text = "地漆非常"
        tabdqfc.UseVisualStyleBackColor = True
        '
        'tldqfc
        '
        tldqfc.Cursor = System.Windows.Forms.Cursors.Default
        tldqfc.Dock = System.Windows.Forms.DockStyle.Fill
        tldqfc.Location = New System.Drawing.Point(3, 3)
        tldqfc.Name = "tldqfc"
        tldqfc.Size = New System.Drawing.Size(1373, 539)
        tldqfc.TabIndex = 11
        '
        'tabjj
        '
        tabjj.Controls.Add(SplitContainer3)
        tabjj.Location = New System.Drawing.Point(4, 22)
        tabjj.Name = "tabjj"
        tabjj.Size = New System.Drawing.Size(1379, 545)
        tabjj.TabIndex = 2
        tabjj.Text = "家具"
        tabjj.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer3.Location = New System.Drawing.Point(0, 0)
        SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        SplitContainer3.Panel1.Controls.Add(tvFurniture)
        '
        'SplitContainer3.Panel2
        '
        SplitContainer3.Panel2.Controls.Add(tljj)
        SplitContainer3.Size = New System.Drawing.Size(1379, 545)
        SplitContainer3.SplitterDistance = 243
        SplitContainer3.SplitterWidth = 1
        SplitContainer3.TabIndex = 0
        '
        'tvFurniture
        '
        tvFurniture.Dock = System.Windows.Forms.DockStyle.Fill
        tvFurniture.ItemHeight = 20
        tvFurniture.Location = New System.Drawing.Point(0, 0)
        tvFurniture.Name = "tvFurniture"
        tvFurniture.Size = New System.Drawing.Size(243, 545)
        tvFurniture.TabIndex = 1
        '
        'tljj
        '
        tljj.Cursor = System.Windows.Forms.Cursors.Default
        tljj.Dock = System.Windows.Forms.DockStyle.Fill
        tljj.Location = New System.Drawing.Point(0, 0)
        tljj.Name = "tljj"
        tljj.Size = New System.Drawing.Size(1135, 545)
        tljj.TabIndex = 9
        '
        'tabcl
        '
        tabcl.Controls.Add(tlZdyhzb)
        tabcl.Controls.Add(Panel10)
        tabcl.Location = New System.Drawing.Point(4, 22)
        tabcl.Name = "tabcl"
        tabcl.Size = New System.Drawing.Size(1379, 545)
        tabcl.TabIndex = 3
        tabcl.Text = "车辆"
        tabcl.UseVisualStyleBackColor = True
        '
        'tabznms
        '
        tabznms.Controls.Add(tlznms)
        tabznms.Location = New System.Drawing.Point(4, 22)
        tabznms.Name = "tabznms"
        tabznms.Size = New System.Drawing.Size(1379, 545)
        tabznms.TabIndex = 4
        tabznms.Text = "照明灯具"
        tabznms.UseVisualStyleBackColor = True
        '
        'tlznms
        '
        tlznms.Cursor = System.Windows.Forms.Cursors.Default
        tlznms.Dock = System.Windows.Forms.DockStyle.Fill
        tlznms.Location = New System.Drawing.Point(0, 0)
        tlznms.Name = "tlznms"
        tlznms.Size = New System.Drawing.Size(1379, 545)
        tlznms.TabIndex = 11
        '
        'tabmp
        '
        tabmp.Controls.Add(tlmp)
        tabmp.Location = New System.Drawing.Point(4, 22)
        tabmp.Name = "tabmp"
        tabmp.Size = New System.Drawing.Size(1379, 545)
        tabmp.TabIndex = 5
        tabmp.Text = "喷淋末端(前端设置)"
        tabmp.UseVisualStyleBackColor = True
        '
        'tlmp
        '
        tlmp.Cursor = System.Windows.Forms.Cursors.Default
        tlmp.Dock = System.Windows.Forms.DockStyle.Fill
        tlmp.Location = New System.Drawing.Point(0, 0)
        tlmp.Name = "tlmp"
        tlmp.Size = New System.Drawing.Size(1379, 545)
        tlmp.TabIndex = 11
        '
        'tabmt
        '
        tabmt.Controls.Add(tlmt)
        tabmt.Location = New System.Drawing.Point(4, 22)
        tabmt.Name = "tabmt"
        tabmt.Size = New System.Drawing.Size(1379, 545)
        tabmt.TabIndex = 6
        tabmt.Text = "喷淋末端(智能审查)"
        tabmt.UseVisualStyleBackColor = True
        '
        'tlmt
        '
        tlmt.Cursor = System.Windows.Forms.Cursors.Default
        tlmt.Dock = System.Windows.Forms.DockStyle.Fill
        tlmt.Location = New System.Drawing.Point(0, 0)
        tlmt.Name = "tlmt"
        tlmt.Size = New System.Drawing.Size(1379, 545)
        tlmt.TabIndex = 11
        '
        'tabwq
        '
        tabwq.Controls.Add(tlwq)
        tabwq.Location = New System.Drawing.Point(4, 22)
        tabwq.Name = "tabwq"
        tabwq.Size = New System.Drawing.Size(1379, 545)
        tabwq.TabIndex = 7
        tabwq.Text = "烟感末端(前端设置)"
        tabwq.UseVisualStyleBackColor = True
        '
        'tlwq
        '
        tlwq.Cursor = System.Windows.Forms.Cursors.Default
        tlwq.Dock = System.Windows.Forms.DockStyle.Fill
        tlwq.Location = New System.Drawing.Point(0, 0)
        tlwq.Name = "tlwq"
        tlwq.Size = New System.Drawing.Size(1379, 545)
        tlwq.TabIndex = 11
        '
        'tabznsdb
        '
        tabznsdb.Controls.Add(tlznsdb)
        tabznsdb.Location = New System.Drawing.Point(4, 22)
        tabznsdb.Name = "tabznsdb"
        tabznsdb.Size = New System.Drawing.Size(1379, 545)
        tabznsdb.TabIndex = 8
        tabznsdb.Text = "智能烟感探测器"
        tabznsdb.UseVisualStyleBackColor = True
        '
        'tlznsdb
        '
        tlznsdb.Cursor = System.Windows.Forms.Cursors.Default
        tlznsdb.Dock = System.Windows.Forms.DockStyle.Fill
        tlznsdb.Location = New System.Drawing.Point(0, 0)
        tlznsdb.Name = "tlznsdb"
        tlznsdb.Size = New System.Drawing.Size(1379, 545)
        tlznsdb.TabIndex = 11
        '
        'Tabztwy
        '
        Tabztwy.Controls.Add(tlztwy)
    End Sub

End Class
