Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.TreeListColumn154.VisibleIndex = 4
        Me.TreeListColumn154.Width = 100
        '
        'TreeListColumn155
        '
        Me.TreeListColumn155.Caption = "单品"
        Me.TreeListColumn155.FieldName = "单品"
        Me.TreeListColumn155.Name = "TreeListColumn155"
        '
        'TreeListColumn156
        '
        Me.TreeListColumn156.Caption = "金额"
        Me.TreeListColumn156.FieldName = "金额"
        Me.TreeListColumn156.Name = "TreeListColumn156"
        '
        'qddegj
        '
        Me.qddegj.Controls.Add(Me.ssQddemx)
        Me.qddegj.Controls.Add(Me.Panel1)
        Me.qddegj.Controls.Add(Me.tvQddemx)
        Me.qddegj.Location = New System.Drawing.Point(4, 184)
        Me.qddegj.Name = "qddegj"
        Me.qddegj.Padding = New System.Windows.Forms.Padding(3)
        Me.qddegj.Size = New System.Drawing.Size(110, 0)
        Me.qddegj.TabIndex = 0
        Me.qddegj.Text = "清单工料明细表"
        Me.qddegj.UseVisualStyleBackColor = True
        '
        'ssQddemx
        '
        Me.ssQddemx.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssQddemx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusQddemx})
        Me.ssQddemx.Location = New System.Drawing.Point(3, -25)
        Me.ssQddemx.Name = "ssQddemx"
        Me.ssQddemx.Size = New System.Drawing.Size(104, 22)
        Me.ssQddemx.TabIndex = 6
        Me.ssQddemx.Text = "StatusStrip1"
        '
        'tlStatusQddemx
        '
        Me.tlStatusQddemx.Name = "tlStatusQddemx"
        Me.tlStatusQddemx.Size = New System.Drawing.Size(0, 17)
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.tlQddemx)
        Me.Panel1.Location = New System.Drawing.Point(199, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1181, 549)
        Me.Panel1.TabIndex = 1
        '
        'tlQddemx
        '
        Me.tlQddemx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlQddemx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlQddemx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3, Me.TreeListColumn4, Me.TreeListColumn5, Me.TreeListColumn6, Me.TreeListColumn7})
        Me.tlQddemx.ContextMenuStrip = Me.cmUnion
        Me.tlQddemx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlQddemx.Location = New System.Drawing.Point(0, 0)
        Me.tlQddemx.Name = "tlQddemx"
        Me.tlQddemx.OptionsSelection.MultiSelect = True
        Me.tlQddemx.Size = New System.Drawing.Size(1181, 521)
        Me.tlQddemx.TabIndex = 2
        Me.tlQddemx.TreeLevelWidth = 12
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = "序号"
        Me.TreeListColumn1.FieldName = "Qddemxxh"
        Me.TreeListColumn1.MinWidth = 16
        Me.TreeListColumn1.Name = "Qddemxxh"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.FixedWidth = True
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 60
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn2.Caption = "定额编号"
        Me.TreeListColumn2.FieldName = "定额编号"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.FixedWidth = True
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 200
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn3.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn3.Caption = "单位"
        Me.TreeListColumn3.FieldName = "单位"
        Me.TreeListColumn3.MinWidth = 16
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowMove = False
        Me.TreeListColumn3.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.FixedWidth = True
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 2
        Me.TreeListColumn3.Width = 50
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn4.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn4.Caption = "数量"
        Me.TreeListColumn4.FieldName = "数量"
        Me.TreeListColumn4.MinWidth = 16
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn4.OptionsColumn.AllowEdit = False
        Me.TreeListColumn4.OptionsColumn.AllowMove = False
        Me.TreeListColumn4.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.FixedWidth = True
        Me.TreeListColumn4.OptionsColumn.ReadOnly = True
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 3
        Me.TreeListColumn4.Width = 100
        '
        'TreeListColumn5
        '
        Me.TreeListColumn5.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn5.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn5.Caption = "单价"
        Me.TreeListColumn5.FieldName = "单价"
        Me.TreeListColumn5.Name = "TreeListColumn5"
        Me.TreeListColumn5.OptionsColumn.AllowEdit = False
        Me.TreeListColumn5.OptionsColumn.AllowMove = False
        Me.TreeListColumn5.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn5.OptionsColumn.AllowSort = False
        Me.TreeListColumn5.OptionsColumn.ReadOnly = True
        Me.TreeListColumn5.Visible = True
        Me.TreeListColumn5.VisibleIndex = 4
        '
        'TreeListColumn6
        '
        Me.TreeListColumn6.Caption = "单品"
        Me.TreeListColumn6.FieldName = "单品"
        Me.TreeListColumn6.Name = "单品"
        Me.TreeListColumn6.OptionsColumn.AllowMove = False
        Me.TreeListColumn6.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn7
        '
        Me.TreeListColumn7.Caption = "金额"
        Me.TreeListColumn7.FieldName = "金额"
        Me.TreeListColumn7.Name = "金额"
        Me.TreeListColumn7.OptionsColumn.AllowMove = False
        Me.TreeListColumn7.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'tvQddemx
        '
        Me.tvQddemx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvQddemx.Location = New System.Drawing.Point(0, 0)
        Me.tvQddemx.Name = "tvQddemx"
        Me.tvQddemx.Size = New System.Drawing.Size(193, 521)
        Me.tvQddemx.TabIndex = 0
        '
        'swlgcl
        '
        Me.swlgcl.Controls.Add(Me.Panel12)
        Me.swlgcl.Controls.Add(Me.ssSwlhz)
        Me.swlgcl.Controls.Add(Me.tlSwlhz)
        Me.swlgcl.Location = New System.Drawing.Point(4, 184)
        Me.swlgcl.Name = "swlgcl"
        Me.swlgcl.Size = New System.Drawing.Size(110, 0)
        Me.swlgcl.TabIndex = 7
        Me.swlgcl.Text = "省外量工程量"
        Me.swlgcl.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel12.BackColor = System.Drawing.Color.Transparent
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.rbtnDEHz)
        Me.Panel12.Controls.Add(Me.rbtnQDHz)
        Me.Panel12.Location = New System.Drawing.Point(0, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1379, 29)
        Me.Panel12.TabIndex = 9
        '
        'rbtnDEHz
        '
        Me.rbtnDEHz.AutoSize = True
        Me.rbtnDEHz.Location = New System.Drawing.Point(85, 5)
        Me.rbtnDEHz.Name = "rbtnDEHz"
        Me.rbtnDEHz.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDEHz.TabIndex = 33
        Me.rbtnDEHz.Text = "定额汇总"
        Me.rbtnDEHz.UseVisualStyleBackColor = True
        '
        'rbtnQDHz
        '
        Me.rbtnQDHz.AutoSize = True
        Me.rbtnQDHz.Checked = True
        Me.rbtnQDHz.Location = New System.Drawing.Point(8, 5)
        Me.rbtnQDHz.Name = "rbtnQDHz"
        Me.rbtnQDHz.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDHz.TabIndex = 32
        Me.rbtnQDHz.TabStop = True
        Me.rbtnQDHz.Text = "清单汇总"
        Me.rbtnQDHz.UseVisualStyleBackColor = True
        '
        'ssSwlhz
        '
        Me.ssSwlhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssSwlhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusSwlhz})
        Me.ssSwlhz.Location = New System.Drawing.Point(0, -22)
        Me.ssSwlhz.Name = "ssSwlhz"
        Me.ssSwlhz.Size = New System.Drawing.Size(110, 22)
        Me.ssSwlhz.TabIndex = 8
        Me.ssSwlhz.Text = "StatusStrip1"
        '
        'tlStatusSwlhz
        '
        Me.tlStatusSwlhz.Name = "tlStatusSwlhz"
        Me.tlStatusSwlhz.Size = New System.Drawing.Size(0, 17)
        '
        'tlSwlhz
        '
        Me.tlSwlhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlSwlhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn118, Me.TreeListColumn119, Me.TreeListColumn120, Me.TreeListColumn121, Me.TreeListColumn122, Me.TreeListColumn123, Me.TreeListColumn124, Me.TreeListColumn125})
        Me.tlSwlhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlhz.Location = New System.Drawing.Point(0, 28)
        Me.tlSwlhz.Name = "tlSwlhz"
        Me.tlSwlhz.Size = New System.Drawing.Size(1379, 496)
        Me.tlSwlhz.TabIndex = 7
        '
        'TreeListColumn118
        '
        Me.TreeListColumn118.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn118.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn118.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn118.Caption = "序号"
        Me.TreeListColumn118.FieldName = "序号"
        Me.TreeListColumn118.Name = "TreeListColumn118"
        Me.TreeListColumn118.OptionsColumn.AllowEdit = False
        Me.TreeListColumn118.OptionsColumn.AllowMove = False
        Me.TreeListColumn118.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn118.OptionsColumn.AllowSort = False
        Me.TreeListColumn118.OptionsColumn.FixedWidth = True
        Me.TreeListColumn118.OptionsColumn.ReadOnly = True
        Me.TreeListColumn118.Visible = True
        Me.TreeListColumn118.VisibleIndex = 0
        Me.TreeListColumn118.Width = 60
        '
        'TreeListColumn119
        '
        Me.TreeListColumn119.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn119.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn119.Caption = "编号"
        Me.TreeListColumn119.FieldName = "编号"
        Me.TreeListColumn119.Name = "TreeListColumn119"
        Me.TreeListColumn119.OptionsColumn.AllowEdit = False
        Me.TreeListColumn119.OptionsColumn.AllowMove = False
        Me.TreeListColumn119.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn119.OptionsColumn.AllowSort = False
        Me.TreeListColumn119.OptionsColumn.FixedWidth = True
        Me.TreeListColumn119.OptionsColumn.ReadOnly = True
        Me.TreeListColumn119.Visible = True
        Me.TreeListColumn119.VisibleIndex = 1
        Me.TreeListColumn119.Width = 150
        '
        'TreeListColumn120
        '
        Me.TreeListColumn120.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn120.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn120.Caption = "名称"
        Me.TreeListColumn120.FieldName = "名称"
        Me.TreeListColumn120.Name = "TreeListColumn120"
        Me.TreeListColumn120.OptionsColumn.AllowEdit = False
        Me.TreeListColumn120.OptionsColumn.AllowMove = False
        Me.TreeListColumn120.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn120.OptionsColumn.AllowSort = False
        Me.TreeListColumn120.OptionsColumn.FixedWidth = True
        Me.TreeListColumn120.OptionsColumn.ReadOnly = True
        Me.TreeListColumn120.Visible = True
        Me.TreeListColumn120.VisibleIndex = 2
        Me.TreeListColumn120.Width = 150
        '
        'TreeListColumn121
        '
        Me.TreeListColumn121.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn121.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn121.Caption = "规格型号"
        Me.TreeListColumn121.FieldName = "规格型号"
        Me.TreeListColumn121.Name = "TreeListColumn121"
        Me.TreeListColumn121.OptionsColumn.AllowEdit = False
        Me.TreeListColumn121.OptionsColumn.AllowMove = False
        Me.TreeListColumn121.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn121.OptionsColumn.AllowSort = False
        Me.TreeListColumn121.OptionsColumn.FixedWidth = True
        Me.TreeListColumn121.OptionsColumn.ReadOnly = True
        Me.TreeListColumn121.Visible = True
        Me.TreeListColumn121.VisibleIndex = 3
        Me.TreeListColumn121.Width = 150
        '
        'TreeListColumn122
        '
        Me.TreeListColumn122.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn122.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn122.Caption = "单位"
        Me.TreeListColumn122.FieldName = "单位"
        Me.TreeListColumn122.Name = "TreeListColumn122"
        Me.TreeListColumn122.OptionsColumn.AllowEdit = False
        Me.TreeListColumn122.OptionsColumn.AllowMove = False
        Me.TreeListColumn122.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn122.OptionsColumn.AllowSort = False
        Me.TreeListColumn122.OptionsColumn.FixedWidth = True
        Me.TreeListColumn122.OptionsColumn.ReadOnly = True
        Me.TreeListColumn122.Visible = True
        Me.TreeListColumn122.VisibleIndex = 4
        Me.TreeListColumn122.Width = 50
        '
        'TreeListColumn123
        '
        Me.TreeListColumn123.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn123.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn123.Caption = "数量"
        Me.TreeListColumn123.FieldName = "数量"
        Me.TreeListColumn123.Name = "TreeListColumn123"
        Me.TreeListColumn123.OptionsColumn.AllowEdit = False
        Me.TreeListColumn123.OptionsColumn.AllowMove = False
        Me.TreeListColumn123.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn123.OptionsColumn.AllowSort = False
        Me.TreeListColumn123.OptionsColumn.ReadOnly = True
        Me.TreeListColumn123.Visible = True
        Me.TreeListColumn123.VisibleIndex = 5
        Me.TreeListColumn123.Width = 527
        '
        'TreeListColumn124
        '
        Me.TreeListColumn124.Caption = "单品"
        Me.TreeListColumn124.FieldName = "单品"
        Me.TreeListColumn124.Name = "TreeListColumn124"
        Me.TreeListColumn124.OptionsColumn.AllowMove = False
        Me.TreeListColumn124.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn125
        '
        Me.TreeListColumn125.Caption = "金额"
        Me.TreeListColumn125.FieldName = "金额"
        Me.TreeListColumn125.Name = "TreeListColumn125"
        Me.TreeListColumn125.OptionsColumn.AllowMove = False
        Me.TreeListColumn125.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'swlgj
        '
        Me.swlgj.Controls.Add(Me.tlSwlmx)
        Me.swlgj.Controls.Add(Me.Panel11)
        Me.swlgj.Controls.Add(Me.ssSwlmx)
        Me.swlgj.Controls.Add(Me.tvSwlmx)
        Me.swlgj.Location = New System.Drawing.Point(4, 184)
        Me.swlgj.Name = "swlgj"
        Me.swlgj.Size = New System.Drawing.Size(110, 0)
        Me.swlgj.TabIndex = 6
        Me.swlgj.Text = "省外量工料明细表"
        Me.swlgj.UseVisualStyleBackColor = True
        '
        'tlSwlmx
        '
        Me.tlSwlmx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlSwlmx.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.tlSwlmx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn69, Me.TreeListColumn70, Me.TreeListColumn71, Me.TreeListColumn72, Me.TreeListColumn73, Me.TreeListColumn74, Me.TreeListColumn75})
        Me.tlSwlmx.ContextMenuStrip = Me.cmUnion
        Me.tlSwlmx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlSwlmx.Location = New System.Drawing.Point(199, 31)
        Me.tlSwlmx.Name = "tlSwlmx"
        Me.tlSwlmx.OptionsSelection.MultiSelect = True
        Me.tlSwlmx.OptionsView.ShowIndicator = False
        Me.tlSwlmx.Size = New System.Drawing.Size(0, 0)
        Me.tlSwlmx.TabIndex = 4
        Me.tlSwlmx.TreeLevelWidth = 12
        '
        'TreeListColumn69
        '
        Me.TreeListColumn69.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn69.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn69.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn69.Caption = "序号"
        Me.TreeListColumn69.FieldName = "序号"
        Me.TreeListColumn69.MinWidth = 16
        Me.TreeListColumn69.Name = "TreeListColumn69"
        Me.TreeListColumn69.OptionsColumn.AllowEdit = False
        Me.TreeListColumn69.OptionsColumn.AllowMove = False
        Me.TreeListColumn69.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn69.OptionsColumn.AllowSort = False
        Me.TreeListColumn69.OptionsColumn.FixedWidth = True
        Me.TreeListColumn69.OptionsColumn.ReadOnly = True
        Me.TreeListColumn69.Visible = True
        Me.TreeListColumn69.VisibleIndex = 0
        Me.TreeListColumn69.Width = 60
        '
        'TreeListColumn70
        '
        Me.TreeListColumn70.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn70.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn70.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn70.Caption = "定额编号"
        Me.TreeListColumn70.FieldName = "定额编号"
        Me.TreeListColumn70.Name = "TreeListColumn70"
        Me.TreeListColumn70.OptionsColumn.AllowEdit = False
        Me.TreeListColumn70.OptionsColumn.AllowMove = False
        Me.TreeListColumn70.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn70.OptionsColumn.AllowSort = False
        Me.TreeListColumn70.OptionsColumn.FixedWidth = True
        Me.TreeListColumn70.OptionsColumn.ReadOnly = True
        Me.TreeListColumn70.Visible = True
        Me.TreeListColumn70.VisibleIndex = 1
        Me.TreeListColumn70.Width = 200
        '
        'TreeListColumn71
        '
        Me.TreeListColumn71.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn71.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn71.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn71.Caption = "单位"
        Me.TreeListColumn71.FieldName = "单位"
        Me.TreeListColumn71.MinWidth = 16
        Me.TreeListColumn71.Name = "TreeListColumn71"
        Me.TreeListColumn71.OptionsColumn.AllowEdit = False
        Me.TreeListColumn71.OptionsColumn.AllowMove = False
        Me.TreeListColumn71.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn71.OptionsColumn.AllowSort = False
        Me.TreeListColumn71.OptionsColumn.FixedWidth = True
        Me.TreeListColumn71.OptionsColumn.ReadOnly = True
        Me.TreeListColumn71.Visible = True
        Me.TreeListColumn71.VisibleIndex = 2
        Me.TreeListColumn71.Width = 50
        '
        'TreeListColumn72
        '
        Me.TreeListColumn72.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn72.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn72.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn72.Caption = "数量"
        Me.TreeListColumn72.FieldName = "数量"
        Me.TreeListColumn72.MinWidth = 16
        Me.TreeListColumn72.Name = "TreeListColumn72"
        Me.TreeListColumn72.OptionsColumn.AllowEdit = False
        Me.TreeListColumn72.OptionsColumn.AllowMove = False
        Me.TreeListColumn72.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn72.OptionsColumn.AllowSort = False
        Me.TreeListColumn72.OptionsColumn.FixedWidth = True
        Me.TreeListColumn72.OptionsColumn.ReadOnly = True
        Me.TreeListColumn72.Visible = True
        Me.TreeListColumn72.VisibleIndex = 3
        Me.TreeListColumn72.Width = 100
        '
        'TreeListColumn73
        '
        Me.TreeListColumn73.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn73.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn73.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.TreeListColumn73.Caption = "单价"
        Me.TreeListColumn73.FieldName = "单价"
        Me.TreeListColumn73.Name = "TreeListColumn73"
        Me.TreeListColumn73.OptionsColumn.AllowEdit = False
        Me.TreeListColumn73.OptionsColumn.AllowMove = False
        Me.TreeListColumn73.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn73.OptionsColumn.AllowSort = False
        Me.TreeListColumn73.OptionsColumn.ReadOnly = True
        Me.TreeListColumn73.Visible = True
        Me.TreeListColumn73.VisibleIndex = 4
        '
        'TreeListColumn74
        '
        Me.TreeListColumn74.Caption = "单品"
        Me.TreeListColumn74.FieldName = "单品"
        Me.TreeListColumn74.Name = "TreeListColumn74"
        Me.TreeListColumn74.OptionsColumn.AllowMove = False
        Me.TreeListColumn74.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn75
        '
        Me.TreeListColumn75.Caption = "金额"
        Me.TreeListColumn75.FieldName = "金额"
        Me.TreeListColumn75.Name = "TreeListColumn75"
        Me.TreeListColumn75.OptionsColumn.AllowMove = False
        Me.TreeListColumn75.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'Panel11
        '
        Me.Panel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.BackColor = System.Drawing.Color.Transparent
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.rbtnDERule)
        Me.Panel11.Controls.Add(Me.rbtnQDRule)
        Me.Panel11.Location = New System.Drawing.Point(199, 3)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(0, 29)
        Me.Panel11.TabIndex = 8
        '
        'rbtnDERule
        '
        Me.rbtnDERule.AutoSize = True
        Me.rbtnDERule.Location = New System.Drawing.Point(85, 5)
        Me.rbtnDERule.Name = "rbtnDERule"
        Me.rbtnDERule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDERule.TabIndex = 33
        Me.rbtnDERule.Text = "定额汇总"
        Me.rbtnDERule.UseVisualStyleBackColor = True
        '
        'rbtnQDRule
        '
        Me.rbtnQDRule.AutoSize = True
        Me.rbtnQDRule.Checked = True
        Me.rbtnQDRule.Location = New System.Drawing.Point(8, 5)
        Me.rbtnQDRule.Name = "rbtnQDRule"
        Me.rbtnQDRule.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDRule.TabIndex = 32
        Me.rbtnQDRule.TabStop = True
        Me.rbtnQDRule.Text = "清单汇总"
        Me.rbtnQDRule.UseVisualStyleBackColor = True
        '
        'ssSwlmx
        '
        Me.ssSwlmx.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssSwlmx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusSwlmx})
        Me.ssSwlmx.Location = New System.Drawing.Point(0, -22)
        Me.ssSwlmx.Name = "ssSwlmx"
        Me.ssSwlmx.Size = New System.Drawing.Size(110, 22)
        Me.ssSwlmx.TabIndex = 5
        Me.ssSwlmx.Text = "StatusStrip1"
        '
        'tlStatusSwlmx
        '
        Me.tlStatusSwlmx.Name = "tlStatusSwlmx"
        Me.tlStatusSwlmx.Size = New System.Drawing.Size(0, 17)
        '
        'tvSwlmx
        '
        Me.tvSwlmx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvSwlmx.Location = New System.Drawing.Point(0, 0)
        Me.tvSwlmx.Name = "tvSwlmx"
        Me.tvSwlmx.Size = New System.Drawing.Size(193, 0)
        Me.tvSwlmx.TabIndex = 3
        '
        'TabZong
        '
        Me.TabZong.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabZong.Controls.Add(Me.swlgj)
        Me.TabZong.Controls.Add(Me.swlgcl)
        Me.TabZong.Controls.Add(Me.qddegj)
        Me.TabZong.Controls.Add(Me.qddefbfx)
        Me.TabZong.Controls.Add(Me.qddecsqd)
        Me.TabZong.Controls.Add(Me.zdyhzb)
        Me.TabZong.Controls.Add(Me.qddegcl)
        Me.TabZong.Controls.Add(Me.qddezshz)
        Me.TabZong.Controls.Add(Me.qddemcdhz)
        Me.TabZong.Controls.Add(Me.zbhz)
        Me.TabZong.Location = New System.Drawing.Point(990, 289)
        Me.TabZong.Multiline = True
        Me.TabZong.Name = "TabZong"
        Me.TabZong.SelectedIndex = 0
        Me.TabZong.Size = New System.Drawing.Size(118, 50)
        Me.TabZong.TabIndex = 4
        Me.TabZong.Visible = False
        '
        'SplitContainer_auto_all
        '
        Me.SplitContainer_auto_all.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer_auto_all.Location = New System.Drawing.Point(0, 33)
        Me.SplitContainer_auto_all.Name = "SplitContainer_auto_all"
        '
        'SplitContainer_auto_all.Panel1
        '
        Me.SplitContainer_auto_all.Panel1.Controls.Add(Me.GroupBox_FBName_auto)
        '
        'SplitContainer_auto_all.Panel2
        '
        Me.SplitContainer_auto_all.Panel2.Controls.Add(Me.GroupBox_FBFXQD_auto)
        Me.SplitContainer_auto_all.Size = New System.Drawing.Size(1387, 573)
        Me.SplitContainer_auto_all.SplitterDistance = 220
        Me.SplitContainer_auto_all.TabIndex = 6
        '
        'GroupBox_FBName_auto
        '
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel13)
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel_ExpandOrCollapse_auto)
        Me.GroupBox_FBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBName_auto.Name = "GroupBox_FBName_auto"
        Me.GroupBox_FBName_auto.Size = New System.Drawing.Size(220, 573)
        Me.GroupBox_FBName_auto.TabIndex = 0
        Me.GroupBox_FBName_auto.TabStop = False
        Me.GroupBox_FBName_auto.Text = "分部"
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel13.Controls.Add(Me.tvFBName_auto)
        Me.Panel13.Location = New System.Drawing.Point(7, 20)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(209, 513)
        Me.Panel13.TabIndex = 1
        '
        'tvFBName_auto
        '
        Me.tvFBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFBName_auto.ItemHeight = 20
        Me.tvFBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.tvFBName_auto.Name = "tvFBName_auto"
        Me.tvFBName_auto.Size = New System.Drawing.Size(209, 513)
        Me.tvFBName_auto.TabIndex = 0
        '
        'Panel_ExpandOrCollapse_auto
        '
        Me.Panel_ExpandOrCollapse_auto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnCollapse_auto)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnExpand_auto)
        Me.Panel_ExpandOrCollapse_auto.Location = New System.Drawing.Point(1, 536)
        Me.Panel_ExpandOrCollapse_auto.Name = "Panel_ExpandOrCollapse_auto"
        Me.Panel_ExpandOrCollapse_auto.Size = New System.Drawing.Size(217, 34)
        Me.Panel_ExpandOrCollapse_auto.TabIndex = 0
        '
        'btnCollapse_auto
        '
        Me.btnCollapse_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse_auto.Location = New System.Drawing.Point(138, 5)
        Me.btnCollapse_auto.Name = "btnCollapse_auto"
        Me.btnCollapse_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapse_auto.TabIndex = 2
        Me.btnCollapse_auto.Text = "折叠"
        Me.btnCollapse_auto.UseVisualStyleBackColor = True
        '
        'btnExpand_auto
        '
        Me.btnExpand_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand_auto.Location = New System.Drawing.Point(44, 5)
        Me.btnExpand_auto.Name = "btnExpand_auto"
        Me.btnExpand_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand_auto.TabIndex = 1
        Me.btnExpand_auto.Text = "展开"
        Me.btnExpand_auto.UseVisualStyleBackColor = True
        '
        'GroupBox_FBFXQD_auto
        '
        Me.GroupBox_FBFXQD_auto.Controls.Add(Me.tabControlFBFXQD_auto)
        Me.GroupBox_FBFXQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBFXQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBFXQD_auto.Name = "GroupBox_FBFXQD_auto"
        Me.GroupBox_FBFXQD_auto.Size = New System.Drawing.Size(1163, 573)
        Me.GroupBox_FBFXQD_auto.TabIndex = 0
        Me.GroupBox_FBFXQD_auto.TabStop = False
        Me.GroupBox_FBFXQD_auto.Text = "工料机汇总表"
        '
        'tabControlFBFXQD_auto
        '
        Me.tabControlFBFXQD_auto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabFBFXQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage2)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabCSQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage4)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage5)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage6)
        Me.tabControlFBFXQD_auto.Location = New System.Drawing.Point(3, 20)
        Me.tabControlFBFXQD_auto.Name = "tabControlFBFXQD_auto"
        Me.tabControlFBFXQD_auto.SelectedIndex = 0
        Me.tabControlFBFXQD_auto.Size = New System.Drawing.Size(1159, 550)
        Me.tabControlFBFXQD_auto.TabIndex = 32
        '
        'tabFBFXQD_auto
        '
        Me.tabFBFXQD_auto.Controls.Add(Me.SplitContainer_fbfxqdmx)
        Me.tabFBFXQD_auto.Controls.Add(Me.ssFBFXQD_auto)
        Me.tabFBFXQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabFBFXQD_auto.Name = "tabFBFXQD_auto"
        Me.tabFBFXQD_auto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFBFXQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabFBFXQD_auto.TabIndex = 0
        Me.tabFBFXQD_auto.Text = "工料机汇总表"
        Me.tabFBFXQD_auto.UseVisualStyleBackColor = True
        '
        'SplitContainer_fbfxqdmx
        '
        Me.SplitContainer_fbfxqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_fbfxqdmx.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer_fbfxqdmx.Name = "SplitContainer_fbfxqdmx"
        '
        'SplitContainer_fbfxqdmx.Panel1
        '
        Me.SplitContainer_fbfxqdmx.Panel1.Controls.Add(Me.tlFBFXGCLQD_auto)
        '
        'SplitContainer_fbfxqdmx.Panel2
        '
        Me.SplitContainer_fbfxqdmx.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer_fbfxqdmx.Panel2Collapsed = True
        Me.SplitContainer_fbfxqdmx.Size = New System.Drawing.Size(1145, 518)
        Me.SplitContainer_fbfxqdmx.SplitterDistance = 923
        Me.SplitContainer_fbfxqdmx.SplitterWidth = 1
        Me.SplitContainer_fbfxqdmx.TabIndex = 8
        '
        'tlFBFXGCLQD_auto
        '
        Me.tlFBFXGCLQD_auto.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn157, Me.TreeListColumn158, Me.TreeListColumn159, Me.TreeListColumn160, Me.TreeListColumn161, Me.TreeListColumn162, Me.TreeListColumn163, Me.TreeListColumn164, Me.TreeListColumn207, Me.TreeListColumn221, Me.TreeListColumn222, Me.TreeListColumn223, Me.TreeListColumn224, Me.TreeListColumn208})
        Me.tlFBFXGCLQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlFBFXGCLQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlFBFXGCLQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.tlFBFXGCLQD_auto.Name = "tlFBFXGCLQD_auto"
        Me.tlFBFXGCLQD_auto.Size = New System.Drawing.Size(1145, 518)
        Me.tlFBFXGCLQD_auto.TabIndex = 8
        '
        'TreeListColumn157
        '
        Me.TreeListColumn157.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn157.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn157.Caption = "序号"
        Me.TreeListColumn157.FieldName = "序号"
        Me.TreeListColumn157.Name = "TreeListColumn157"
        Me.TreeListColumn157.OptionsColumn.AllowEdit = False
        Me.TreeListColumn157.OptionsColumn.AllowMove = False
        Me.TreeListColumn157.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn157.OptionsColumn.AllowSort = False
        Me.TreeListColumn157.OptionsColumn.FixedWidth = True
        Me.TreeListColumn157.OptionsColumn.ReadOnly = True
        Me.TreeListColumn157.Visible = True
        Me.TreeListColumn157.VisibleIndex = 0
        Me.TreeListColumn157.Width = 46
        '
        'TreeListColumn158
        '
        Me.TreeListColumn158.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn158.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn158.Caption = "编号"
        Me.TreeListColumn158.FieldName = "编号"
        Me.TreeListColumn158.Name = "TreeListColumn158"
        Me.TreeListColumn158.OptionsColumn.AllowEdit = False
        Me.TreeListColumn158.OptionsColumn.AllowMove = False
        Me.TreeListColumn158.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn158.OptionsColumn.AllowSort = False
        Me.TreeListColumn158.OptionsColumn.FixedWidth = True
        Me.TreeListColumn158.OptionsColumn.ReadOnly = True
        Me.TreeListColumn158.Visible = True
        Me.TreeListColumn158.VisibleIndex = 1
        Me.TreeListColumn158.Width = 81
        '
        'TreeListColumn159
        '
        Me.TreeListColumn159.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn159.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn159.Caption = "名称"
        Me.TreeListColumn159.FieldName = "名称"
        Me.TreeListColumn159.Name = "TreeListColumn159"
        Me.TreeListColumn159.OptionsColumn.AllowEdit = False
        Me.TreeListColumn159.OptionsColumn.AllowMove = False
        Me.TreeListColumn159.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn159.OptionsColumn.AllowSort = False
        Me.TreeListColumn159.OptionsColumn.FixedWidth = True
        Me.TreeListColumn159.OptionsColumn.ReadOnly = True
        Me.TreeListColumn159.Visible = True
        Me.TreeListColumn159.VisibleIndex = 2
        Me.TreeListColumn159.Width = 82
        '
        'TreeListColumn160
        '
        Me.TreeListColumn160.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn160.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn160.Caption = "单位"
        Me.TreeListColumn160.FieldName = "单位"
        Me.TreeListColumn160.Name = "TreeListColumn160"
        Me.TreeListColumn160.OptionsColumn.AllowEdit = False
        Me.TreeListColumn160.OptionsColumn.AllowMove = False
        Me.TreeListColumn160.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn160.OptionsColumn.AllowSort = False
        Me.TreeListColumn160.OptionsColumn.FixedWidth = True
        Me.TreeListColumn160.OptionsColumn.ReadOnly = True
        Me.TreeListColumn160.Visible = True
        Me.TreeListColumn160.VisibleIndex = 3
        Me.TreeListColumn160.Width = 47
        '
        'TreeListColumn161
        '
        Me.TreeListColumn161.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn161.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn161.Caption = "工程量计算式"
        Me.TreeListColumn161.FieldName = "工程量计算式"
        Me.TreeListColumn161.Name = "TreeListColumn161"
        Me.TreeListColumn161.OptionsColumn.AllowEdit = False
        Me.TreeListColumn161.OptionsColumn.AllowMove = False
        Me.TreeListColumn161.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn161.OptionsColumn.AllowSort = False
        Me.TreeListColumn161.OptionsColumn.FixedWidth = True
        Me.TreeListColumn161.OptionsColumn.ReadOnly = True
        Me.TreeListColumn161.Visible = True
        Me.TreeListColumn161.VisibleIndex = 4
        Me.TreeListColumn161.Width = 204
        '
        'TreeListColumn162
        '
        Me.TreeListColumn162.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn162.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn162.Caption = "工程量"
        Me.TreeListColumn162.FieldName = "工程量"
        Me.TreeListColumn162.Name = "TreeListColumn162"
        Me.TreeListColumn162.OptionsColumn.AllowEdit = False
        Me.TreeListColumn162.OptionsColumn.AllowMove = False
        Me.TreeListColumn162.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn162.OptionsColumn.AllowSort = False
        Me.TreeListColumn162.OptionsColumn.ReadOnly = True
        Me.TreeListColumn162.Visible = True
        Me.TreeListColumn162.VisibleIndex = 5
        Me.TreeListColumn162.Width = 122
        '
        'TreeListColumn163
        '
        Me.TreeListColumn163.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn163.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn163.Caption = "数量"
        Me.TreeListColumn163.FieldName = "数量"
        Me.TreeListColumn163.Name = "TreeListColumn163"
        Me.TreeListColumn163.OptionsColumn.AllowMove = False
        Me.TreeListColumn163.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn163.OptionsColumn.AllowSort = False
        Me.TreeListColumn163.OptionsColumn.ReadOnly = True
        Me.TreeListColumn163.Visible = True
        Me.TreeListColumn163.VisibleIndex = 6
        Me.TreeListColumn163.Width = 62
        '
        'TreeListColumn164
        '
        Me.TreeListColumn164.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn164.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn164.Caption = "合价"
        Me.TreeListColumn164.FieldName = "合价"
        Me.TreeListColumn164.Name = "TreeListColumn164"
        Me.TreeListColumn164.OptionsColumn.AllowEdit = False
        Me.TreeListColumn164.OptionsColumn.AllowMove = False
        Me.TreeListColumn164.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn164.OptionsColumn.AllowSort = False
        Me.TreeListColumn164.OptionsColumn.ReadOnly = True
        Me.TreeListColumn164.Visible = True
        Me.TreeListColumn164.VisibleIndex = 7
        Me.TreeListColumn164.Width = 85
        '
        'TreeListColumn207
        '
        Me.TreeListColumn207.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn207.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn207.Caption = "人工费"
        Me.TreeListColumn207.FieldName = "人工费"
        Me.TreeListColumn207.Name = "TreeListColumn207"
        Me.TreeListColumn207.OptionsColumn.AllowEdit = False
        Me.TreeListColumn207.OptionsColumn.AllowMove = False
        Me.TreeListColumn207.OptionsColumn.AllowSort = False
        Me.TreeListColumn207.OptionsColumn.ReadOnly = True
        Me.TreeListColumn207.Visible = True
        Me.TreeListColumn207.VisibleIndex = 8
        Me.TreeListColumn207.Width = 61
        '
        'TreeListColumn221
        '
        Me.TreeListColumn221.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn221.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn221.Caption = "材料费"
        Me.TreeListColumn221.FieldName = "材料费"
        Me.TreeListColumn221.Name = "TreeListColumn221"
        Me.TreeListColumn221.OptionsColumn.AllowMove = False
        Me.TreeListColumn221.OptionsColumn.AllowSort = False
        Me.TreeListColumn221.OptionsColumn.FixedWidth = True
        Me.TreeListColumn221.Visible = True
        Me.TreeListColumn221.VisibleIndex = 9
        Me.TreeListColumn221.Width = 61
        '
        'TreeListColumn222
        '
        Me.TreeListColumn222.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn222.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn222.Caption = "机械费"
        Me.TreeListColumn222.FieldName = "机械费"
        Me.TreeListColumn222.Name = "TreeListColumn222"
        Me.TreeListColumn222.OptionsColumn.AllowEdit = False
        Me.TreeListColumn222.OptionsColumn.AllowMove = False
        Me.TreeListColumn222.OptionsColumn.AllowSort = False
        Me.TreeListColumn222.OptionsColumn.FixedWidth = True
        Me.TreeListColumn222.Visible = True
        Me.TreeListColumn222.VisibleIndex = 10
        Me.TreeListColumn222.Width = 69
        '
        'TreeListColumn223
        '
        Me.TreeListColumn223.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn223.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn223.Caption = "人工费2"
        Me.TreeListColumn223.FieldName = "人工费2"
        Me.TreeListColumn223.Name = "TreeListColumn223"
        Me.TreeListColumn223.OptionsColumn.AllowEdit = False
        Me.TreeListColumn223.OptionsColumn.AllowMove = False
        Me.TreeListColumn223.OptionsColumn.AllowSort = False
        Me.TreeListColumn223.OptionsColumn.FixedWidth = True
        Me.TreeListColumn223.Visible = True
        Me.TreeListColumn223.VisibleIndex = 11
        Me.TreeListColumn223.Width = 64
        '
        'TreeListColumn224
        '
        Me.TreeListColumn224.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn224.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn224.Caption = "定额人工单价"
        Me.TreeListColumn224.FieldName = "定额人工单价"
        Me.TreeListColumn224.Name = "TreeListColumn224"
        Me.TreeListColumn224.Visible = True
        Me.TreeListColumn224.VisibleIndex = 12
        Me.TreeListColumn224.Width = 61
        '
        'TreeListColumn208
        '
        Me.TreeListColumn208.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn208.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn208.Caption = "备注"
        Me.TreeListColumn208.FieldName = "备注"
        Me.TreeListColumn208.Name = "TreeListColumn208"
        Me.TreeListColumn208.OptionsColumn.AllowEdit = False
        Me.TreeListColumn208.OptionsColumn.AllowMove = False
        Me.TreeListColumn208.OptionsColumn.AllowSort = False
        Me.TreeListColumn208.OptionsColumn.ReadOnly = True
        Me.TreeListColumn208.Visible = True
        Me.TreeListColumn208.VisibleIndex = 13
        Me.TreeListColumn208.Width = 82
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox_Fbfxqdmx)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnCollapseFbfxqdmx)
        Me.SplitContainer2.Panel2.Controls.Add(Me.btnExpandFbfxqdmx)
    End Sub

End Class
