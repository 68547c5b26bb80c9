Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Me.SplitContainer2.Size = New System.Drawing.Size(96, 100)
        Me.SplitContainer2.SplitterDistance = 74
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 0
        '
        'GroupBox_Fbfxqdmx
        '
        Me.GroupBox_Fbfxqdmx.Controls.Add(Me.tlFbfxqdmx)
        Me.GroupBox_Fbfxqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_Fbfxqdmx.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_Fbfxqdmx.Name = "GroupBox_Fbfxqdmx"
        Me.GroupBox_Fbfxqdmx.Size = New System.Drawing.Size(96, 74)
        Me.GroupBox_Fbfxqdmx.TabIndex = 0
        Me.GroupBox_Fbfxqdmx.TabStop = False
        Me.GroupBox_Fbfxqdmx.Text = "单位工程信息"
        '
        'tlFbfxqdmx
        '
        Me.tlFbfxqdmx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn211, Me.TreeListColumn212, Me.TreeListColumn213})
        Me.tlFbfxqdmx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlFbfxqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlFbfxqdmx.Location = New System.Drawing.Point(3, 17)
        Me.tlFbfxqdmx.Name = "tlFbfxqdmx"
        Me.tlFbfxqdmx.OptionsView.ShowIndicator = False
        Me.tlFbfxqdmx.Size = New System.Drawing.Size(90, 54)
        Me.tlFbfxqdmx.TabIndex = 0
        '
        'TreeListColumn211
        '
        Me.TreeListColumn211.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn211.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn211.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn211.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn211.Caption = "工程名称"
        Me.TreeListColumn211.FieldName = "工程名称"
        Me.TreeListColumn211.Name = "TreeListColumn211"
        Me.TreeListColumn211.OptionsColumn.AllowEdit = False
        Me.TreeListColumn211.OptionsColumn.AllowMove = False
        Me.TreeListColumn211.OptionsColumn.AllowSort = False
        Me.TreeListColumn211.OptionsFilter.AllowFilter = False
        Me.TreeListColumn211.Visible = True
        Me.TreeListColumn211.VisibleIndex = 0
        Me.TreeListColumn211.Width = 90
        '
        'TreeListColumn212
        '
        Me.TreeListColumn212.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn212.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn212.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn212.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn212.Caption = "单位"
        Me.TreeListColumn212.FieldName = "单位"
        Me.TreeListColumn212.Name = "TreeListColumn212"
        Me.TreeListColumn212.OptionsColumn.AllowEdit = False
        Me.TreeListColumn212.OptionsColumn.AllowMove = False
        Me.TreeListColumn212.OptionsColumn.AllowSort = False
        Me.TreeListColumn212.OptionsFilter.AllowFilter = False
        Me.TreeListColumn212.Visible = True
        Me.TreeListColumn212.VisibleIndex = 1
        Me.TreeListColumn212.Width = 50
        '
        'TreeListColumn213
        '
        Me.TreeListColumn213.Caption = "构件数目"
        Me.TreeListColumn213.FieldName = "构件数目"
        Me.TreeListColumn213.Name = "TreeListColumn213"
        '
        'btnCollapseFbfxqdmx
        '
        Me.btnCollapseFbfxqdmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollapseFbfxqdmx.Location = New System.Drawing.Point(120, 7)
        Me.btnCollapseFbfxqdmx.Name = "btnCollapseFbfxqdmx"
        Me.btnCollapseFbfxqdmx.Size = New System.Drawing.Size(75, 25)
        Me.btnCollapseFbfxqdmx.TabIndex = 4
        Me.btnCollapseFbfxqdmx.Text = "折叠"
        Me.btnCollapseFbfxqdmx.UseVisualStyleBackColor = True
        '
        'btnExpandFbfxqdmx
        '
        Me.btnExpandFbfxqdmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpandFbfxqdmx.Location = New System.Drawing.Point(26, 7)
        Me.btnExpandFbfxqdmx.Name = "btnExpandFbfxqdmx"
        Me.btnExpandFbfxqdmx.Size = New System.Drawing.Size(75, 25)
        Me.btnExpandFbfxqdmx.TabIndex = 3
        Me.btnExpandFbfxqdmx.Text = "展开"
        Me.btnExpandFbfxqdmx.UseVisualStyleBackColor = True
        '
        'ssFBFXQD_auto
        '
        Me.ssFBFXQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFBFXQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusFBFXQD_auto})
        Me.ssFBFXQD_auto.Location = New System.Drawing.Point(3, 499)
        Me.ssFBFXQD_auto.Name = "ssFBFXQD_auto"
        Me.ssFBFXQD_auto.Size = New System.Drawing.Size(1145, 22)
        Me.ssFBFXQD_auto.TabIndex = 7
        Me.ssFBFXQD_auto.Text = "ssFBFXQD_auto"
        Me.ssFBFXQD_auto.Visible = False
        '
        'tlstatusFBFXQD_auto
        '
        Me.tlstatusFBFXQD_auto.Name = "tlstatusFBFXQD_auto"
        Me.tlstatusFBFXQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.StatusStrip2)
        Me.TabPage2.Controls.Add(Me.TreeList3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "消声器"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 499)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(1145, 22)
        Me.StatusStrip2.TabIndex = 8
        Me.StatusStrip2.Text = "ssFBFXQD_auto"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList3
        '
        Me.TreeList3.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn165, Me.TreeListColumn166, Me.TreeListColumn167, Me.TreeListColumn168, Me.TreeListColumn169, Me.TreeListColumn170, Me.TreeListColumn171, Me.TreeListColumn172, Me.TreeListColumn173, Me.TreeListColumn174})
        Me.TreeList3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList3.Location = New System.Drawing.Point(3, 3)
        Me.TreeList3.Name = "TreeList3"
        Me.TreeList3.Size = New System.Drawing.Size(1145, 518)
        Me.TreeList3.TabIndex = 5
        '
        'TreeListColumn165
        '
        Me.TreeListColumn165.Caption = "序号"
        Me.TreeListColumn165.FieldName = "序号"
        Me.TreeListColumn165.Name = "TreeListColumn165"
        Me.TreeListColumn165.OptionsColumn.AllowEdit = False
        Me.TreeListColumn165.OptionsColumn.AllowSort = False
        Me.TreeListColumn165.OptionsColumn.FixedWidth = True
        Me.TreeListColumn165.OptionsColumn.ReadOnly = True
        Me.TreeListColumn165.Visible = True
        Me.TreeListColumn165.VisibleIndex = 0
        Me.TreeListColumn165.Width = 60
        '
        'TreeListColumn166
        '
        Me.TreeListColumn166.Caption = "构件编号"
        Me.TreeListColumn166.FieldName = "构件编号"
        Me.TreeListColumn166.Name = "TreeListColumn166"
        Me.TreeListColumn166.OptionsColumn.AllowEdit = False
        Me.TreeListColumn166.OptionsColumn.AllowSort = False
        Me.TreeListColumn166.OptionsColumn.FixedWidth = True
        Me.TreeListColumn166.OptionsColumn.ReadOnly = True
        Me.TreeListColumn166.Visible = True
        Me.TreeListColumn166.VisibleIndex = 1
        Me.TreeListColumn166.Width = 150
        '
        'TreeListColumn167
        '
        Me.TreeListColumn167.Caption = "系统名称"
        Me.TreeListColumn167.FieldName = "系统名称"
        Me.TreeListColumn167.Name = "TreeListColumn167"
        Me.TreeListColumn167.OptionsColumn.AllowEdit = False
        Me.TreeListColumn167.OptionsColumn.AllowSort = False
        Me.TreeListColumn167.OptionsColumn.FixedWidth = True
        Me.TreeListColumn167.OptionsColumn.ReadOnly = True
        Me.TreeListColumn167.Visible = True
        Me.TreeListColumn167.VisibleIndex = 2
        Me.TreeListColumn167.Width = 150
        '
        'TreeListColumn168
        '
        Me.TreeListColumn168.Caption = "类型名称"
        Me.TreeListColumn168.FieldName = "类型名称"
        Me.TreeListColumn168.Name = "TreeListColumn168"
        Me.TreeListColumn168.OptionsColumn.AllowEdit = False
        Me.TreeListColumn168.OptionsColumn.AllowSort = False
        Me.TreeListColumn168.OptionsColumn.FixedWidth = True
        Me.TreeListColumn168.OptionsColumn.ReadOnly = True
        Me.TreeListColumn168.Visible = True
        Me.TreeListColumn168.VisibleIndex = 3
        Me.TreeListColumn168.Width = 546
        '
        'TreeListColumn169
        '
        Me.TreeListColumn169.Caption = "数量"
        Me.TreeListColumn169.FieldName = "数量"
        Me.TreeListColumn169.Name = "TreeListColumn169"
        Me.TreeListColumn169.OptionsColumn.AllowEdit = False
        Me.TreeListColumn169.OptionsColumn.AllowSort = False
        Me.TreeListColumn169.OptionsColumn.FixedWidth = True
        Me.TreeListColumn169.OptionsColumn.ReadOnly = True
        Me.TreeListColumn169.Visible = True
        Me.TreeListColumn169.VisibleIndex = 4
        Me.TreeListColumn169.Width = 93
        '
        'TreeListColumn170
        '
        Me.TreeListColumn170.Caption = "单位"
        Me.TreeListColumn170.FieldName = "单位"
        Me.TreeListColumn170.Name = "TreeListColumn170"
        Me.TreeListColumn170.OptionsColumn.AllowEdit = False
        Me.TreeListColumn170.OptionsColumn.AllowSort = False
        Me.TreeListColumn170.OptionsColumn.ReadOnly = True
        Me.TreeListColumn170.Visible = True
        Me.TreeListColumn170.VisibleIndex = 5
        Me.TreeListColumn170.Width = 163
        '
        'TreeListColumn171
        '
        Me.TreeListColumn171.Caption = "长(m)"
        Me.TreeListColumn171.FieldName = "长(m)"
        Me.TreeListColumn171.Name = "TreeListColumn171"
        '
        'TreeListColumn172
        '
        Me.TreeListColumn172.Caption = "宽(m)"
        Me.TreeListColumn172.FieldName = "宽(m)"
        Me.TreeListColumn172.Name = "TreeListColumn172"
        '
        'TreeListColumn173
        '
        Me.TreeListColumn173.Caption = "高(m)"
        Me.TreeListColumn173.FieldName = "高(m)"
        Me.TreeListColumn173.Name = "TreeListColumn173"
        Me.TreeListColumn173.OptionsColumn.AllowEdit = False
        Me.TreeListColumn173.OptionsColumn.AllowMove = False
        Me.TreeListColumn173.OptionsColumn.AllowSort = False
        Me.TreeListColumn173.OptionsColumn.ReadOnly = True
        Me.TreeListColumn173.Width = 162
        '
        'TreeListColumn174
        '
        Me.TreeListColumn174.Caption = "直"
        Me.TreeListColumn174.FieldName = "直"
        Me.TreeListColumn174.Name = "TreeListColumn174"
        Me.TreeListColumn174.OptionsColumn.AllowEdit = False
        Me.TreeListColumn174.OptionsColumn.AllowMove = False
        Me.TreeListColumn174.OptionsColumn.AllowSort = False
        Me.TreeListColumn174.OptionsColumn.ReadOnly = True
        Me.TreeListColumn174.Width = 162
        '
        'tabCSQD_auto
        '
        Me.tabCSQD_auto.Controls.Add(Me.SplitContainer_csqdmx)
        Me.tabCSQD_auto.Controls.Add(Me.ssCSQD_auto)
        Me.tabCSQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabCSQD_auto.Name = "tabCSQD_auto"
        Me.tabCSQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tabCSQD_auto.TabIndex = 2
        Me.tabCSQD_auto.Text = "彩钢瓦"
        Me.tabCSQD_auto.UseVisualStyleBackColor = True
        '
        'SplitContainer_csqdmx
        '
        Me.SplitContainer_csqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer_csqdmx.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer_csqdmx.Name = "SplitContainer_csqdmx"
        '
        'SplitContainer_csqdmx.Panel1
        '
        Me.SplitContainer_csqdmx.Panel1.Controls.Add(Me.tlCSQD_auto)
        '
        'SplitContainer_csqdmx.Panel2
        '
        Me.SplitContainer_csqdmx.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer_csqdmx.Panel2Collapsed = True
        Me.SplitContainer_csqdmx.Size = New System.Drawing.Size(1151, 524)
        Me.SplitContainer_csqdmx.SplitterDistance = 932
        Me.SplitContainer_csqdmx.SplitterWidth = 1
        Me.SplitContainer_csqdmx.TabIndex = 9
        '
        'tlCSQD_auto
        '
        Me.tlCSQD_auto.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn175, Me.TreeListColumn176, Me.TreeListColumn177, Me.TreeListColumn178, Me.TreeListColumn179, Me.TreeListColumn180, Me.TreeListColumn181, Me.TreeListColumn182, Me.TreeListColumn209, Me.TreeListColumn217, Me.TreeListColumn218, Me.TreeListColumn219, Me.TreeListColumn220, Me.TreeListColumn210})
        Me.tlCSQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCSQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlCSQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.tlCSQD_auto.Name = "tlCSQD_auto"
        Me.tlCSQD_auto.Size = New System.Drawing.Size(1151, 524)
        Me.tlCSQD_auto.TabIndex = 4
        '
        'TreeListColumn175
        '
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
        Me.TreeListColumn175.Visible = True
        Me.TreeListColumn175.VisibleIndex = 0
        Me.TreeListColumn175.Width = 44
        '
        'TreeListColumn176
        '
        Me.TreeListColumn176.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn176.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn176.Caption = "系统缩写"
        Me.TreeListColumn176.FieldName = "系统缩写"
        Me.TreeListColumn176.Name = "TreeListColumn176"
        Me.TreeListColumn176.OptionsColumn.AllowEdit = False
        Me.TreeListColumn176.OptionsColumn.AllowMove = False
        Me.TreeListColumn176.OptionsColumn.AllowSort = False
        Me.TreeListColumn176.OptionsColumn.FixedWidth = True
        Me.TreeListColumn176.OptionsColumn.ReadOnly = True
        Me.TreeListColumn176.Visible = True
        Me.TreeListColumn176.VisibleIndex = 1
        Me.TreeListColumn176.Width = 92
        '
        'TreeListColumn177
        '
        Me.TreeListColumn177.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn177.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn177.Caption = "系统名称"
        Me.TreeListColumn177.FieldName = "系统名称"
        Me.TreeListColumn177.Name = "TreeListColumn177"
        Me.TreeListColumn177.OptionsColumn.AllowEdit = False
        Me.TreeListColumn177.OptionsColumn.AllowMove = False
        Me.TreeListColumn177.OptionsColumn.AllowSort = False
        Me.TreeListColumn177.OptionsColumn.FixedWidth = True
        Me.TreeListColumn177.OptionsColumn.ReadOnly = True
        Me.TreeListColumn177.Visible = True
        Me.TreeListColumn177.VisibleIndex = 2
        Me.TreeListColumn177.Width = 94
        '
        'TreeListColumn178
        '
        Me.TreeListColumn178.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn178.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn178.Caption = "数量"
        Me.TreeListColumn178.FieldName = "数量"
        Me.TreeListColumn178.Name = "TreeListColumn178"
        Me.TreeListColumn178.OptionsColumn.AllowEdit = False
        Me.TreeListColumn178.OptionsColumn.AllowMove = False
        Me.TreeListColumn178.OptionsColumn.AllowSort = False
        Me.TreeListColumn178.OptionsColumn.FixedWidth = True
        Me.TreeListColumn178.OptionsColumn.ReadOnly = True
        Me.TreeListColumn178.Visible = True
        Me.TreeListColumn178.VisibleIndex = 3
        Me.TreeListColumn178.Width = 47
        '
        'TreeListColumn179
        '
        Me.TreeListColumn179.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn179.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn179.Caption = "名称"
        Me.TreeListColumn179.FieldName = "名称"
        Me.TreeListColumn179.Name = "TreeListColumn179"
        Me.TreeListColumn179.OptionsColumn.AllowEdit = False
        Me.TreeListColumn179.OptionsColumn.AllowMove = False
        Me.TreeListColumn179.OptionsColumn.AllowSort = False
        Me.TreeListColumn179.OptionsColumn.FixedWidth = True
        Me.TreeListColumn179.OptionsColumn.ReadOnly = True
        Me.TreeListColumn179.Visible = True
        Me.TreeListColumn179.VisibleIndex = 4
        Me.TreeListColumn179.Width = 207
        '
        'TreeListColumn180
        '
        Me.TreeListColumn180.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn180.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn180.Caption = "厚度(高度)"
        Me.TreeListColumn180.FieldName = "厚度(高度)"
        Me.TreeListColumn180.Name = "TreeListColumn180"
        Me.TreeListColumn180.OptionsColumn.AllowEdit = False
        Me.TreeListColumn180.OptionsColumn.AllowMove = False
        Me.TreeListColumn180.OptionsColumn.AllowSort = False
        Me.TreeListColumn180.OptionsColumn.FixedWidth = True
        Me.TreeListColumn180.OptionsColumn.ReadOnly = True
        Me.TreeListColumn180.Visible = True
        Me.TreeListColumn180.VisibleIndex = 5
        Me.TreeListColumn180.Width = 138
        '
        'TreeListColumn181
        '
        Me.TreeListColumn181.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn181.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn181.Caption = "单位"
        Me.TreeListColumn181.FieldName = "单位"
        Me.TreeListColumn181.Name = "TreeListColumn181"
        Me.TreeListColumn181.OptionsColumn.AllowEdit = False
        Me.TreeListColumn181.OptionsColumn.AllowMove = False
        Me.TreeListColumn181.OptionsColumn.AllowSort = False
        Me.TreeListColumn181.OptionsColumn.FixedWidth = True
        Me.TreeListColumn181.Visible = True
        Me.TreeListColumn181.VisibleIndex = 6
        Me.TreeListColumn181.Width = 63
        '
        'TreeListColumn182
        '
        Me.TreeListColumn182.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn182.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn182.Caption = "长(m)"
        Me.TreeListColumn182.FieldName = "长(m)"
        Me.TreeListColumn182.Name = "TreeListColumn182"
        Me.TreeListColumn182.OptionsColumn.AllowEdit = False
        Me.TreeListColumn182.OptionsColumn.AllowMove = False
        Me.TreeListColumn182.OptionsColumn.AllowSort = False
        Me.TreeListColumn182.OptionsColumn.FixedWidth = True
        Me.TreeListColumn182.Visible = True
        Me.TreeListColumn182.VisibleIndex = 7
        Me.TreeListColumn182.Width = 80
        '
        'TreeListColumn209
        '
        Me.TreeListColumn209.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn209.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn209.Caption = "宽"
        Me.TreeListColumn209.FieldName = "宽"
        Me.TreeListColumn209.Name = "TreeListColumn209"
        Me.TreeListColumn209.OptionsColumn.AllowEdit = False
        Me.TreeListColumn209.OptionsColumn.AllowMove = False
        Me.TreeListColumn209.OptionsColumn.AllowSort = False
        Me.TreeListColumn209.OptionsColumn.FixedWidth = True
        Me.TreeListColumn209.Visible = True
        Me.TreeListColumn209.VisibleIndex = 8
        Me.TreeListColumn209.Width = 58
        '
        'TreeListColumn217
        '
        Me.TreeListColumn217.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn217.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn217.Caption = "面积(m²)"
        Me.TreeListColumn217.FieldName = "面积(m²)"
        Me.TreeListColumn217.Name = "TreeListColumn217"
        Me.TreeListColumn217.OptionsColumn.AllowEdit = False
        Me.TreeListColumn217.OptionsColumn.AllowMove = False
        Me.TreeListColumn217.OptionsColumn.AllowSort = False
        Me.TreeListColumn217.OptionsColumn.FixedWidth = True
        Me.TreeListColumn217.Visible = True
        Me.TreeListColumn217.VisibleIndex = 9
        Me.TreeListColumn217.Width = 59
        '
        'TreeListColumn218
        '
        Me.TreeListColumn218.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn218.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn218.Caption = "投影长"
        Me.TreeListColumn218.FieldName = "投影长"
        Me.TreeListColumn218.Name = "TreeListColumn218"
        Me.TreeListColumn218.OptionsColumn.AllowEdit = False
        Me.TreeListColumn218.OptionsColumn.AllowMove = False
        Me.TreeListColumn218.OptionsColumn.AllowSort = False
        Me.TreeListColumn218.OptionsColumn.FixedWidth = True
        Me.TreeListColumn218.Visible = True
        Me.TreeListColumn218.VisibleIndex = 10
        Me.TreeListColumn218.Width = 57
        '
        'TreeListColumn219
        '
        Me.TreeListColumn219.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn219.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn219.Caption = "投影宽"
        Me.TreeListColumn219.FieldName = "投影宽"
        Me.TreeListColumn219.Name = "TreeListColumn219"
        Me.TreeListColumn219.OptionsColumn.AllowEdit = False
        Me.TreeListColumn219.OptionsColumn.AllowMove = False
        Me.TreeListColumn219.OptionsColumn.AllowSort = False
        Me.TreeListColumn219.OptionsColumn.FixedWidth = True
        Me.TreeListColumn219.Visible = True
        Me.TreeListColumn219.VisibleIndex = 11
        Me.TreeListColumn219.Width = 61
        '
        'TreeListColumn220
        '
        Me.TreeListColumn220.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn220.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn220.Caption = "投影面积(m²)"
        Me.TreeListColumn220.FieldName = "投影面积(m²)"
        Me.TreeListColumn220.Name = "TreeListColumn220"
        Me.TreeListColumn220.OptionsColumn.AllowEdit = False
        Me.TreeListColumn220.OptionsColumn.AllowMove = False
        Me.TreeListColumn220.OptionsColumn.AllowSort = False
        Me.TreeListColumn220.OptionsColumn.FixedWidth = True
        Me.TreeListColumn220.Visible = True
        Me.TreeListColumn220.VisibleIndex = 12
        Me.TreeListColumn220.Width = 63
        '
        'TreeListColumn210
        '
        Me.TreeListColumn210.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn210.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn210.Caption = "投影重量(kg)"
        Me.TreeListColumn210.FieldName = "投影重量(kg)"
        Me.TreeListColumn210.Name = "TreeListColumn210"
        Me.TreeListColumn210.OptionsColumn.AllowEdit = False
        Me.TreeListColumn210.OptionsColumn.AllowMove = False
        Me.TreeListColumn210.OptionsColumn.AllowSort = False
        Me.TreeListColumn210.OptionsColumn.FixedWidth = True
        Me.TreeListColumn210.Visible = True
        Me.TreeListColumn210.VisibleIndex = 13
        Me.TreeListColumn210.Width = 70
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox_csqdmx)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnCollapseCsqdmx)
        Me.SplitContainer3.Panel2.Controls.Add(Me.btnExpandCsqdmx)
        Me.SplitContainer3.Size = New System.Drawing.Size(96, 100)
        Me.SplitContainer3.SplitterDistance = 74
        Me.SplitContainer3.SplitterWidth = 1
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox_csqdmx
        '
        Me.GroupBox_csqdmx.Controls.Add(Me.tlcsqdmx)
        Me.GroupBox_csqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_csqdmx.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_csqdmx.Name = "GroupBox_csqdmx"
        Me.GroupBox_csqdmx.Size = New System.Drawing.Size(96, 74)
        Me.GroupBox_csqdmx.TabIndex = 1
        Me.GroupBox_csqdmx.TabStop = False
        Me.GroupBox_csqdmx.Text = "单位工程信息"
        '
        'tlcsqdmx
        '
        Me.tlcsqdmx.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn214, Me.TreeListColumn215, Me.TreeListColumn216})
        Me.tlcsqdmx.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlcsqdmx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlcsqdmx.Location = New System.Drawing.Point(3, 17)
        Me.tlcsqdmx.Name = "tlcsqdmx"
        Me.tlcsqdmx.OptionsView.ShowIndicator = False
        Me.tlcsqdmx.Size = New System.Drawing.Size(90, 54)
        Me.tlcsqdmx.TabIndex = 0
        '
        'TreeListColumn214
        '
        Me.TreeListColumn214.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn214.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn214.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn214.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn214.Caption = "工程名称"
        Me.TreeListColumn214.FieldName = "工程名"
        Me.TreeListColumn214.Name = "TreeListColumn214"
        Me.TreeListColumn214.OptionsColumn.AllowEdit = False
        Me.TreeListColumn214.OptionsColumn.AllowMove = False
        Me.TreeListColumn214.OptionsColumn.AllowSort = False
        Me.TreeListColumn214.OptionsFilter.AllowFilter = False
        Me.TreeListColumn214.Visible = True
        Me.TreeListColumn214.VisibleIndex = 0
        Me.TreeListColumn214.Width = 90
        '
        'TreeListColumn215
        '
        Me.TreeListColumn215.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn215.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn215.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn215.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn215.Caption = "单位"
        Me.TreeListColumn215.FieldName = "单位"
        Me.TreeListColumn215.Name = "TreeListColumn215"
        Me.TreeListColumn215.OptionsColumn.AllowEdit = False
        Me.TreeListColumn215.OptionsColumn.AllowMove = False
        Me.TreeListColumn215.OptionsColumn.AllowSort = False
        Me.TreeListColumn215.OptionsFilter.AllowFilter = False
        Me.TreeListColumn215.Visible = True
        Me.TreeListColumn215.VisibleIndex = 1
        Me.TreeListColumn215.Width = 50
        '
        'TreeListColumn216
        '
        Me.TreeListColumn216.Caption = "构件数目"
        Me.TreeListColumn216.FieldName = "构件数目"
        Me.TreeListColumn216.Name = "TreeListColumn216"
        '
        'btnCollapseCsqdmx
        '
        Me.btnCollapseCsqdmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCollapseCsqdmx.Location = New System.Drawing.Point(119, 8)
        Me.btnCollapseCsqdmx.Name = "btnCollapseCsqdmx"
        Me.btnCollapseCsqdmx.Size = New System.Drawing.Size(75, 25)
        Me.btnCollapseCsqdmx.TabIndex = 4
        Me.btnCollapseCsqdmx.Text = "折叠"
        Me.btnCollapseCsqdmx.UseVisualStyleBackColor = True
        '
        'btnExpandCsqdmx
        '
        Me.btnExpandCsqdmx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpandCsqdmx.Location = New System.Drawing.Point(25, 8)
        Me.btnExpandCsqdmx.Name = "btnExpandCsqdmx"
        Me.btnExpandCsqdmx.Size = New System.Drawing.Size(75, 25)
        Me.btnExpandCsqdmx.TabIndex = 3
        Me.btnExpandCsqdmx.Text = "展开"
        Me.btnExpandCsqdmx.UseVisualStyleBackColor = True
        '
        'ssCSQD_auto
        '
        Me.ssCSQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCSQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusCSQD_auto})
        Me.ssCSQD_auto.Location = New System.Drawing.Point(0, 502)
        Me.ssCSQD_auto.Name = "ssCSQD_auto"
        Me.ssCSQD_auto.Size = New System.Drawing.Size(1151, 22)
        Me.ssCSQD_auto.TabIndex = 8
        Me.ssCSQD_auto.Text = "ssFBFXQD_auto"
        Me.ssCSQD_auto.Visible = False
        '
        'tlstatusCSQD_auto
        '
        Me.tlstatusCSQD_auto.Name = "tlstatusCSQD_auto"
        Me.tlstatusCSQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StatusStrip4)
        Me.TabPage4.Controls.Add(Me.TreeList5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "标准件"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'StatusStrip4
        '
        Me.StatusStrip4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip4.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip4.Name = "StatusStrip4"
        Me.StatusStrip4.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip4.TabIndex = 8
        Me.StatusStrip4.Text = "ssFBFXQD_auto"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList5
        '
        Me.TreeList5.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn183, Me.TreeListColumn184, Me.TreeListColumn185, Me.TreeListColumn186, Me.TreeListColumn187, Me.TreeListColumn188, Me.TreeListColumn189, Me.TreeListColumn190, Me.TreeListColumn191, Me.TreeListColumn192})
        Me.TreeList5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList5.Location = New System.Drawing.Point(0, 0)
        Me.TreeList5.Name = "TreeList5"
        Me.TreeList5.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList5.TabIndex = 5
        '
        'TreeListColumn183
        '
        Me.TreeListColumn183.Caption = "序号"
        Me.TreeListColumn183.FieldName = "序号"
        Me.TreeListColumn183.Name = "TreeListColumn183"
        Me.TreeListColumn183.OptionsColumn.AllowEdit = False
        Me.TreeListColumn183.OptionsColumn.AllowSort = False
        Me.TreeListColumn183.OptionsColumn.FixedWidth = True
        Me.TreeListColumn183.OptionsColumn.ReadOnly = True
        Me.TreeListColumn183.Visible = True
        Me.TreeListColumn183.VisibleIndex = 0
        Me.TreeListColumn183.Width = 60
        '
        'TreeListColumn184
        '
        Me.TreeListColumn184.Caption = "构件编号"
        Me.TreeListColumn184.FieldName = "构件编号"
        Me.TreeListColumn184.Name = "TreeListColumn184"
        Me.TreeListColumn184.OptionsColumn.AllowEdit = False
        Me.TreeListColumn184.OptionsColumn.AllowSort = False
        Me.TreeListColumn184.OptionsColumn.FixedWidth = True
        Me.TreeListColumn184.OptionsColumn.ReadOnly = True
        Me.TreeListColumn184.Visible = True
        Me.TreeListColumn184.VisibleIndex = 1
        Me.TreeListColumn184.Width = 150
        '
        'TreeListColumn185
        '
        Me.TreeListColumn185.Caption = "系统名称"
        Me.TreeListColumn185.FieldName = "系统名称"
        Me.TreeListColumn185.Name = "TreeListColumn185"
        Me.TreeListColumn185.OptionsColumn.AllowEdit = False
        Me.TreeListColumn185.OptionsColumn.AllowSort = False
        Me.TreeListColumn185.OptionsColumn.FixedWidth = True
        Me.TreeListColumn185.OptionsColumn.ReadOnly = True
        Me.TreeListColumn185.Visible = True
        Me.TreeListColumn185.VisibleIndex = 2
        Me.TreeListColumn185.Width = 197
        '
        'TreeListColumn186
        '
        Me.TreeListColumn186.Caption = "类型名称"
        Me.TreeListColumn186.FieldName = "类型名称"
        Me.TreeListColumn186.Name = "TreeListColumn186"
        Me.TreeListColumn186.OptionsColumn.AllowEdit = False
        Me.TreeListColumn186.OptionsColumn.AllowSort = False
        Me.TreeListColumn186.OptionsColumn.FixedWidth = True
        Me.TreeListColumn186.OptionsColumn.ReadOnly = True
        Me.TreeListColumn186.Visible = True
        Me.TreeListColumn186.VisibleIndex = 3
        Me.TreeListColumn186.Width = 431
        '
        'TreeListColumn187
        '
        Me.TreeListColumn187.Caption = "数量"
        Me.TreeListColumn187.FieldName = "数量"
        Me.TreeListColumn187.Name = "TreeListColumn187"
        Me.TreeListColumn187.OptionsColumn.AllowEdit = False
        Me.TreeListColumn187.OptionsColumn.AllowSort = False
        Me.TreeListColumn187.OptionsColumn.FixedWidth = True
        Me.TreeListColumn187.OptionsColumn.ReadOnly = True
        Me.TreeListColumn187.Visible = True
        Me.TreeListColumn187.VisibleIndex = 4
        Me.TreeListColumn187.Width = 123
        '
        'TreeListColumn188
        '
        Me.TreeListColumn188.Caption = "单位"
        Me.TreeListColumn188.FieldName = "单位"
        Me.TreeListColumn188.Name = "TreeListColumn188"
        Me.TreeListColumn188.OptionsColumn.AllowEdit = False
        Me.TreeListColumn188.OptionsColumn.AllowSort = False
        Me.TreeListColumn188.OptionsColumn.ReadOnly = True
        Me.TreeListColumn188.Visible = True
        Me.TreeListColumn188.VisibleIndex = 5
        Me.TreeListColumn188.Width = 178
        '
        'TreeListColumn189
        '
        Me.TreeListColumn189.Caption = "规格1"
        Me.TreeListColumn189.FieldName = "规格1"
        Me.TreeListColumn189.Name = "TreeListColumn189"
        '
        'TreeListColumn190
        '
        Me.TreeListColumn190.Caption = "规格2"
        Me.TreeListColumn190.FieldName = "规格2"
        Me.TreeListColumn190.Name = "TreeListColumn190"
        '
        'TreeListColumn191
        '
        Me.TreeListColumn191.Caption = "高(m)"
        Me.TreeListColumn191.FieldName = "高(m)"
        Me.TreeListColumn191.Name = "TreeListColumn191"
        Me.TreeListColumn191.OptionsColumn.AllowEdit = False
        Me.TreeListColumn191.OptionsColumn.AllowMove = False
        Me.TreeListColumn191.OptionsColumn.AllowSort = False
        Me.TreeListColumn191.OptionsColumn.ReadOnly = True
        Me.TreeListColumn191.Width = 177
        '
        'TreeListColumn192
        '
        Me.TreeListColumn192.Caption = "直"
        Me.TreeListColumn192.FieldName = "直"
        Me.TreeListColumn192.Name = "TreeListColumn192"
        Me.TreeListColumn192.OptionsColumn.AllowEdit = False
        Me.TreeListColumn192.OptionsColumn.AllowMove = False
        Me.TreeListColumn192.OptionsColumn.AllowSort = False
        Me.TreeListColumn192.OptionsColumn.ReadOnly = True
        Me.TreeListColumn192.Width = 176
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.StatusStrip5)
        Me.TabPage5.Controls.Add(Me.TreeList6)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "配件"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'StatusStrip5
        '
        Me.StatusStrip5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel5})
        Me.StatusStrip5.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip5.Name = "StatusStrip5"
        Me.StatusStrip5.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip5.TabIndex = 8
        Me.StatusStrip5.Text = "ssFBFXQD_auto"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList6
        '
        Me.TreeList6.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn193, Me.TreeListColumn194, Me.TreeListColumn195, Me.TreeListColumn196, Me.TreeListColumn197, Me.TreeListColumn198, Me.TreeListColumn199})
        Me.TreeList6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList6.Location = New System.Drawing.Point(0, 0)
        Me.TreeList6.Name = "TreeList6"
        Me.TreeList6.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList6.TabIndex = 6
        '
        'TreeListColumn193
        '
        Me.TreeListColumn193.Caption = "序号"
        Me.TreeListColumn193.FieldName = "序号"
        Me.TreeListColumn193.Name = "TreeListColumn193"
        Me.TreeListColumn193.OptionsColumn.AllowEdit = False
        Me.TreeListColumn193.OptionsColumn.AllowSort = False
        Me.TreeListColumn193.OptionsColumn.FixedWidth = True
        Me.TreeListColumn193.OptionsColumn.ReadOnly = True
        Me.TreeListColumn193.Visible = True
        Me.TreeListColumn193.VisibleIndex = 0
        Me.TreeListColumn193.Width = 60
        '
        'TreeListColumn194
        '
        Me.TreeListColumn194.Caption = "构件编号"
        Me.TreeListColumn194.FieldName = "构件编号"
        Me.TreeListColumn194.Name = "TreeListColumn194"
        Me.TreeListColumn194.OptionsColumn.AllowEdit = False
        Me.TreeListColumn194.OptionsColumn.AllowSort = False
        Me.TreeListColumn194.OptionsColumn.FixedWidth = True
        Me.TreeListColumn194.OptionsColumn.ReadOnly = True
        Me.TreeListColumn194.Visible = True
        Me.TreeListColumn194.VisibleIndex = 1
        Me.TreeListColumn194.Width = 150
        '
        'TreeListColumn195
        '
        Me.TreeListColumn195.Caption = "系统名称"
        Me.TreeListColumn195.FieldName = "系统名称"
        Me.TreeListColumn195.Name = "TreeListColumn195"
        Me.TreeListColumn195.OptionsColumn.AllowEdit = False
        Me.TreeListColumn195.OptionsColumn.AllowSort = False
        Me.TreeListColumn195.OptionsColumn.FixedWidth = True
        Me.TreeListColumn195.OptionsColumn.ReadOnly = True
        Me.TreeListColumn195.Visible = True
        Me.TreeListColumn195.VisibleIndex = 2
        Me.TreeListColumn195.Width = 150
        '
        'TreeListColumn196
        '
        Me.TreeListColumn196.Caption = "数量"
        Me.TreeListColumn196.FieldName = "数量"
        Me.TreeListColumn196.Name = "TreeListColumn196"
        Me.TreeListColumn196.OptionsColumn.AllowEdit = False
        Me.TreeListColumn196.OptionsColumn.AllowSort = False
        Me.TreeListColumn196.OptionsColumn.FixedWidth = True
        Me.TreeListColumn196.OptionsColumn.ReadOnly = True
        Me.TreeListColumn196.Visible = True
        Me.TreeListColumn196.VisibleIndex = 3
        Me.TreeListColumn196.Width = 50
        '
        'TreeListColumn197
        '
        Me.TreeListColumn197.Caption = "单位"
        Me.TreeListColumn197.FieldName = "单位"
        Me.TreeListColumn197.Name = "TreeListColumn197"
        Me.TreeListColumn197.OptionsColumn.AllowEdit = False
        Me.TreeListColumn197.OptionsColumn.AllowSort = False
        Me.TreeListColumn197.OptionsColumn.ReadOnly = True
        Me.TreeListColumn197.Visible = True
        Me.TreeListColumn197.VisibleIndex = 4
        '
        'TreeListColumn198
        '
        Me.TreeListColumn198.Caption = "规格1"
        Me.TreeListColumn198.FieldName = "规格1"
        Me.TreeListColumn198.Name = "TreeListColumn198"
        '
        'TreeListColumn199
        '
        Me.TreeListColumn199.Caption = "规格2"
        Me.TreeListColumn199.FieldName = "规格2"
        Me.TreeListColumn199.Name = "TreeListColumn199"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.StatusStrip6)
        Me.TabPage6.Controls.Add(Me.TreeList7)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(1151, 524)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "包装件"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'StatusStrip6
        '
        Me.StatusStrip6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel6})
        Me.StatusStrip6.Location = New System.Drawing.Point(0, 502)
        Me.StatusStrip6.Name = "StatusStrip6"
        Me.StatusStrip6.Size = New System.Drawing.Size(1151, 22)
        Me.StatusStrip6.TabIndex = 8
        Me.StatusStrip6.Text = "ssFBFXQD_auto"
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList7
        '
        Me.TreeList7.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn200, Me.TreeListColumn201, Me.TreeListColumn202, Me.TreeListColumn203, Me.TreeListColumn204, Me.TreeListColumn205, Me.TreeListColumn206})
        Me.TreeList7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList7.Location = New System.Drawing.Point(0, 0)
        Me.TreeList7.Name = "TreeList7"
        Me.TreeList7.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList7.TabIndex = 7
        '
        'TreeListColumn200
        '
        Me.TreeListColumn200.Caption = "序号"
        Me.TreeListColumn200.FieldName = "序号"
        Me.TreeListColumn200.Name = "TreeListColumn200"
        Me.TreeListColumn200.OptionsColumn.AllowEdit = False
        Me.TreeListColumn200.OptionsColumn.AllowSort = False
        Me.TreeListColumn200.OptionsColumn.FixedWidth = True
        Me.TreeListColumn200.OptionsColumn.ReadOnly = True
        Me.TreeListColumn200.Visible = True
        Me.TreeListColumn200.VisibleIndex = 0
        Me.TreeListColumn200.Width = 60
        '
        'TreeListColumn201
        '
        Me.TreeListColumn201.Caption = "构件编号"
        Me.TreeListColumn201.FieldName = "构件编号"
        Me.TreeListColumn201.Name = "TreeListColumn201"
        Me.TreeListColumn201.OptionsColumn.AllowEdit = False
    End Sub
End Class
