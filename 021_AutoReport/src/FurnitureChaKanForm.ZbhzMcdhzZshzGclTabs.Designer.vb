Partial Class FurnitureChaKanForm
    Inherits System.Windows.Forms.Form

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        '
        'TreeListColumn193
        '
        Me.TreeListColumn193.Visible = True
        Me.TreeListColumn193.VisibleIndex = 0
        Me.TreeListColumn193.Width = 60
        '
        'TreeListColumn194
        '
        Me.TreeListColumn194.Caption = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn194.FieldName = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn194.Name = StringResources.StringTable.GetString(15696)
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
        Me.TreeListColumn195.Caption = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn195.FieldName = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn195.Name = StringResources.StringTable.GetString(15734)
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
        Me.TreeListColumn196.Caption = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn196.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn196.Name = StringResources.StringTable.GetString(15772)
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
        Me.TreeListColumn197.Caption = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn197.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn197.Name = StringResources.StringTable.GetString(15810)
        Me.TreeListColumn197.OptionsColumn.AllowEdit = False
        Me.TreeListColumn197.OptionsColumn.AllowSort = False
        Me.TreeListColumn197.OptionsColumn.ReadOnly = True
        Me.TreeListColumn197.Visible = True
        Me.TreeListColumn197.VisibleIndex = 4
        '
        'TreeListColumn198
        '
        Me.TreeListColumn198.Caption = StringResources.StringTable.GetString(5916)
        Me.TreeListColumn198.FieldName = StringResources.StringTable.GetString(5916)
        Me.TreeListColumn198.Name = StringResources.StringTable.GetString(15848)
        '
        'TreeListColumn199
        '
        Me.TreeListColumn199.Caption = StringResources.StringTable.GetString(5954)
        Me.TreeListColumn199.FieldName = StringResources.StringTable.GetString(5954)
        Me.TreeListColumn199.Name = StringResources.StringTable.GetString(15886)
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.StatusStrip6)
        Me.TabPage6.Controls.Add(Me.TreeList7)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = StringResources.StringTable.GetString(15924)
        Me.TabPage6.Size = New System.Drawing.Size(278, 174)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = StringResources.StringTable.GetString(6016)
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'StatusStrip6
        '
        Me.StatusStrip6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel6})
        Me.StatusStrip6.Location = New System.Drawing.Point(0, 152)
        Me.StatusStrip6.Name = StringResources.StringTable.GetString(15944)
        Me.StatusStrip6.Size = New System.Drawing.Size(278, 22)
        Me.StatusStrip6.TabIndex = 8
        Me.StatusStrip6.Text = StringResources.StringTable.GetString(2202)
        Me.StatusStrip6.Visible = False
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = StringResources.StringTable.GetString(15972)
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(0, 17)
        '
        'TreeList7
        '
        Me.TreeList7.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn200, Me.TreeListColumn201, Me.TreeListColumn202, Me.TreeListColumn203, Me.TreeListColumn204, Me.TreeListColumn205, Me.TreeListColumn206})
        Me.TreeList7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList7.Location = New System.Drawing.Point(0, 0)
        Me.TreeList7.Name = StringResources.StringTable.GetString(16018)
        Me.TreeList7.Size = New System.Drawing.Size(1151, 524)
        Me.TreeList7.TabIndex = 7
        '
        'TreeListColumn200
        '
        Me.TreeListColumn200.Caption = StringResources.StringTable.GetString(58)
        Me.TreeListColumn200.FieldName = StringResources.StringTable.GetString(58)
        Me.TreeListColumn200.Name = StringResources.StringTable.GetString(16040)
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
        Me.TreeListColumn201.Caption = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn201.FieldName = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn201.Name = StringResources.StringTable.GetString(16078)
        Me.TreeListColumn201.OptionsColumn.AllowEdit = False
        Me.TreeListColumn201.OptionsColumn.AllowSort = False
        Me.TreeListColumn201.OptionsColumn.FixedWidth = True
        Me.TreeListColumn201.OptionsColumn.ReadOnly = True
        Me.TreeListColumn201.Visible = True
        Me.TreeListColumn201.VisibleIndex = 1
        Me.TreeListColumn201.Width = 200
        '
        'TreeListColumn202
        '
        Me.TreeListColumn202.Caption = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn202.FieldName = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn202.Name = StringResources.StringTable.GetString(16116)
        Me.TreeListColumn202.OptionsColumn.AllowEdit = False
        Me.TreeListColumn202.OptionsColumn.AllowSort = False
        Me.TreeListColumn202.OptionsColumn.FixedWidth = True
        Me.TreeListColumn202.OptionsColumn.ReadOnly = True
        Me.TreeListColumn202.Visible = True
        Me.TreeListColumn202.VisibleIndex = 2
        Me.TreeListColumn202.Width = 200
        '
        'TreeListColumn203
        '
        Me.TreeListColumn203.Caption = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn203.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn203.Name = StringResources.StringTable.GetString(16154)
        Me.TreeListColumn203.OptionsColumn.AllowEdit = False
        Me.TreeListColumn203.OptionsColumn.AllowSort = False
        Me.TreeListColumn203.OptionsColumn.FixedWidth = True
        Me.TreeListColumn203.OptionsColumn.ReadOnly = True
        Me.TreeListColumn203.Visible = True
        Me.TreeListColumn203.VisibleIndex = 3
        Me.TreeListColumn203.Width = 50
        '
        'TreeListColumn204
        '
        Me.TreeListColumn204.Caption = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn204.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn204.Name = StringResources.StringTable.GetString(16192)
        Me.TreeListColumn204.OptionsColumn.AllowEdit = False
        Me.TreeListColumn204.OptionsColumn.AllowSort = False
        Me.TreeListColumn204.OptionsColumn.ReadOnly = True
        Me.TreeListColumn204.Visible = True
        Me.TreeListColumn204.VisibleIndex = 4
        '
        'TreeListColumn205
        '
        Me.TreeListColumn205.Caption = StringResources.StringTable.GetString(6290)
        Me.TreeListColumn205.FieldName = StringResources.StringTable.GetString(6290)
        Me.TreeListColumn205.Name = StringResources.StringTable.GetString(16230)
        '
        'TreeListColumn206
        '
        Me.TreeListColumn206.Caption = StringResources.StringTable.GetString(6328)
        Me.TreeListColumn206.FieldName = StringResources.StringTable.GetString(6328)
        Me.TreeListColumn206.Name = StringResources.StringTable.GetString(16268)
        '
        'zbhz
        '
        Me.zbhz.Controls.Add(Me.SplitContainer1)
        Me.zbhz.Location = New System.Drawing.Point(4, 76)
        Me.zbhz.Name = StringResources.StringTable.GetString(1782)
        Me.zbhz.Size = New System.Drawing.Size(282, 147)
        Me.zbhz.TabIndex = 8
        Me.zbhz.Text = StringResources.StringTable.GetString(1794)
        Me.zbhz.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = StringResources.StringTable.GetString(1806)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel9)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ssZbhz)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tlZbhz)
        Me.SplitContainer1.Size = New System.Drawing.Size(282, 147)
        Me.SplitContainer1.SplitterDistance = 207
        Me.SplitContainer1.TabIndex = 1
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.SystemColors.Control
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel9.Controls.Add(Me.BtnExcelOutPut)
        Me.Panel9.Controls.Add(Me.DataGridView1)
        Me.Panel9.Controls.Add(Me.TextBoxJZMJ)
        Me.Panel9.Controls.Add(Me.Label2)
        Me.Panel9.Controls.Add(Me.BtnYesLook)
        Me.Panel9.Controls.Add(Me.GroupBox1)
        Me.Panel9.Controls.Add(Me.BtnSetType)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = StringResources.StringTable.GetString(1840)
        Me.Panel9.Size = New System.Drawing.Size(207, 147)
        Me.Panel9.TabIndex = 1
        '
        'BtnExcelOutPut
        '
        Me.BtnExcelOutPut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutPut.Location = New System.Drawing.Point(2, 142)
        Me.BtnExcelOutPut.Name = StringResources.StringTable.GetString(1856)
        Me.BtnExcelOutPut.Size = New System.Drawing.Size(303, 23)
        Me.BtnExcelOutPut.TabIndex = 32
        Me.BtnExcelOutPut.Text = StringResources.StringTable.GetString(894)
        Me.BtnExcelOutPut.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridView1.Location = New System.Drawing.Point(8, 171)
        Me.DataGridView1.Name = StringResources.StringTable.GetString(1888)
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(296, 247)
        Me.DataGridView1.TabIndex = 31
        '
        'Column1
        '
        Me.Column1.HeaderText = StringResources.StringTable.GetString(1918)
        Me.Column1.Name = StringResources.StringTable.GetString(1926)
        '
        'Column2
        '
        Me.Column2.HeaderText = StringResources.StringTable.GetString(1944)
        Me.Column2.Name = StringResources.StringTable.GetString(1956)
        '
        'TextBoxJZMJ
        '
        Me.TextBoxJZMJ.Location = New System.Drawing.Point(89, 11)
        Me.TextBoxJZMJ.Name = StringResources.StringTable.GetString(1974)
        Me.TextBoxJZMJ.Size = New System.Drawing.Size(97, 21)
        Me.TextBoxJZMJ.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 14)
        Me.Label2.Name = StringResources.StringTable.GetString(2000)
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = StringResources.StringTable.GetString(2016)
        '
        'BtnYesLook
        '
        Me.BtnYesLook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesLook.Location = New System.Drawing.Point(2, 90)
        Me.BtnYesLook.Name = StringResources.StringTable.GetString(2038)
        Me.BtnYesLook.Size = New System.Drawing.Size(305, 23)
        Me.BtnYesLook.TabIndex = 1
        Me.BtnYesLook.Text = StringResources.StringTable.GetString(2062)
        Me.BtnYesLook.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboBoxType)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 38)
        Me.GroupBox1.Name = StringResources.StringTable.GetString(2078)
        Me.GroupBox1.Size = New System.Drawing.Size(305, 49)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringResources.StringTable.GetString(2100)
        '
        'ComboBoxType
        '
        Me.ComboBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.FormattingEnabled = True
        Me.ComboBoxType.Location = New System.Drawing.Point(6, 20)
        Me.ComboBoxType.MaxDropDownItems = 9
        Me.ComboBoxType.Name = StringResources.StringTable.GetString(2118)
        Me.ComboBoxType.Size = New System.Drawing.Size(297, 20)
        Me.ComboBoxType.TabIndex = 20
        '
        'BtnSetType
        '
        Me.BtnSetType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSetType.Location = New System.Drawing.Point(2, 118)
        Me.BtnSetType.Name = StringResources.StringTable.GetString(2146)
        Me.BtnSetType.Size = New System.Drawing.Size(303, 23)
        Me.BtnSetType.TabIndex = 1
        Me.BtnSetType.Text = StringResources.StringTable.GetString(2170)
        Me.BtnSetType.UseVisualStyleBackColor = True
        '
        'ssZbhz
        '
        Me.ssZbhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZbhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZbhz})
        Me.ssZbhz.Location = New System.Drawing.Point(0, 125)
        Me.ssZbhz.Name = StringResources.StringTable.GetString(2186)
        Me.ssZbhz.Size = New System.Drawing.Size(71, 22)
        Me.ssZbhz.TabIndex = 6
        Me.ssZbhz.Text = StringResources.StringTable.GetString(2202)
        Me.ssZbhz.Visible = False
        '
        'tlStatusZbhz
        '
        Me.tlStatusZbhz.Name = StringResources.StringTable.GetString(2230)
        Me.tlStatusZbhz.Size = New System.Drawing.Size(0, 17)
        '
        'tlZbhz
        '
        Me.tlZbhz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZbhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn126, Me.TreeListColumn127, Me.TreeListColumn128, Me.TreeListColumn129, Me.TreeListColumn130, Me.TreeListColumn131, Me.TreeListColumn132})
        Me.tlZbhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZbhz.Location = New System.Drawing.Point(3, 0)
        Me.tlZbhz.Name = StringResources.StringTable.GetString(2258)
        Me.tlZbhz.OptionsView.ShowIndicator = False
        Me.tlZbhz.Size = New System.Drawing.Size(1180, 147)
        Me.tlZbhz.TabIndex = 0
        '
        'TreeListColumn126
        '
        Me.TreeListColumn126.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn126.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn126.Caption = StringResources.StringTable.GetString(58)
        Me.TreeListColumn126.FieldName = StringResources.StringTable.GetString(58)
        Me.TreeListColumn126.Name = StringResources.StringTable.GetString(2274)
        Me.TreeListColumn126.OptionsColumn.AllowEdit = False
        Me.TreeListColumn126.OptionsColumn.AllowMove = False
        Me.TreeListColumn126.Visible = True
        Me.TreeListColumn126.VisibleIndex = 0
        Me.TreeListColumn126.Width = 95
        '
        'TreeListColumn127
        '
        Me.TreeListColumn127.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn127.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn127.Caption = StringResources.StringTable.GetString(2312)
        Me.TreeListColumn127.FieldName = StringResources.StringTable.GetString(2312)
        Me.TreeListColumn127.Name = StringResources.StringTable.GetString(2324)
        Me.TreeListColumn127.OptionsColumn.AllowEdit = False
        Me.TreeListColumn127.OptionsColumn.AllowMove = False
        Me.TreeListColumn127.Visible = True
        Me.TreeListColumn127.VisibleIndex = 1
        Me.TreeListColumn127.Width = 120
        '
        'TreeListColumn128
        '
        Me.TreeListColumn128.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn128.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn128.Caption = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn128.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn128.Name = StringResources.StringTable.GetString(2362)
        Me.TreeListColumn128.OptionsColumn.AllowEdit = False
        Me.TreeListColumn128.OptionsColumn.AllowMove = False
        Me.TreeListColumn128.Visible = True
        Me.TreeListColumn128.VisibleIndex = 2
        Me.TreeListColumn128.Width = 60
        '
        'TreeListColumn129
        '
        Me.TreeListColumn129.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn129.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn129.Caption = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn129.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn129.Name = StringResources.StringTable.GetString(2400)
        Me.TreeListColumn129.OptionsColumn.AllowEdit = False
        Me.TreeListColumn129.OptionsColumn.AllowMove = False
        Me.TreeListColumn129.Visible = True
        Me.TreeListColumn129.VisibleIndex = 3
        Me.TreeListColumn129.Width = 60
        '
        'TreeListColumn130
        '
        Me.TreeListColumn130.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn130.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn130.Caption = StringResources.StringTable.GetString(2438)
        Me.TreeListColumn130.FieldName = StringResources.StringTable.GetString(2438)
        Me.TreeListColumn130.Name = StringResources.StringTable.GetString(2450)
        Me.TreeListColumn130.OptionsColumn.AllowEdit = False
        Me.TreeListColumn130.OptionsColumn.AllowMove = False
        Me.TreeListColumn130.Visible = True
        Me.TreeListColumn130.VisibleIndex = 4
        Me.TreeListColumn130.Width = 120
        '
        'TreeListColumn131
        '
        Me.TreeListColumn131.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn131.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn131.Caption = StringResources.StringTable.GetString(2488)
        Me.TreeListColumn131.FieldName = StringResources.StringTable.GetString(2488)
        Me.TreeListColumn131.Name = StringResources.StringTable.GetString(2500)
        Me.TreeListColumn131.OptionsColumn.AllowEdit = False
        Me.TreeListColumn131.OptionsColumn.AllowMove = False
        Me.TreeListColumn131.Visible = True
        Me.TreeListColumn131.VisibleIndex = 5
        Me.TreeListColumn131.Width = 120
        '
        'TreeListColumn132
        '
        Me.TreeListColumn132.Caption = StringResources.StringTable.GetString(2538)
        Me.TreeListColumn132.FieldName = StringResources.StringTable.GetString(2538)
        Me.TreeListColumn132.Name = StringResources.StringTable.GetString(2550)
        Me.TreeListColumn132.OptionsColumn.AllowEdit = False
        Me.TreeListColumn132.OptionsColumn.AllowMove = False
        Me.TreeListColumn132.Visible = True
        Me.TreeListColumn132.VisibleIndex = 6
        Me.TreeListColumn132.Width = 557
        '
        'qddemcdhz
        '
        Me.qddemcdhz.Controls.Add(Me.ssMcdhz)
        Me.qddemcdhz.Controls.Add(Me.tlMcdhz)
        Me.qddemcdhz.Controls.Add(Me.Panel8)
        Me.qddemcdhz.Location = New System.Drawing.Point(4, 76)
        Me.qddemcdhz.Name = StringResources.StringTable.GetString(2588)
        Me.qddemcdhz.Size = New System.Drawing.Size(282, 147)
        Me.qddemcdhz.TabIndex = 5
        Me.qddemcdhz.Text = StringResources.StringTable.GetString(2610)
        Me.qddemcdhz.UseVisualStyleBackColor = True
        '
        'ssMcdhz
        '
        Me.ssMcdhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssMcdhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusMcdhz})
        Me.ssMcdhz.Location = New System.Drawing.Point(0, 527)
        Me.ssMcdhz.Name = StringResources.StringTable.GetString(2624)
        Me.ssMcdhz.Size = New System.Drawing.Size(1379, 22)
        Me.ssMcdhz.TabIndex = 8
        Me.ssMcdhz.Text = StringResources.StringTable.GetString(2202)
        Me.ssMcdhz.Visible = False
        '
        'tlStatusMcdhz
        '
        Me.tlStatusMcdhz.Name = StringResources.StringTable.GetString(2642)
        Me.tlStatusMcdhz.Size = New System.Drawing.Size(0, 17)
        '
        'tlMcdhz
        '
        Me.tlMcdhz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlMcdhz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn59, Me.TreeListColumn60, Me.TreeListColumn61, Me.TreeListColumn62, Me.TreeListColumn63, Me.TreeListColumn111, Me.TreeListColumn112})
        Me.tlMcdhz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlMcdhz.Location = New System.Drawing.Point(149, 0)
        Me.tlMcdhz.Name = StringResources.StringTable.GetString(2672)
        Me.tlMcdhz.Size = New System.Drawing.Size(1234, 546)
        Me.tlMcdhz.TabIndex = 7
        '
        'TreeListColumn59
        '
        Me.TreeListColumn59.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn59.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn59.Caption = StringResources.StringTable.GetString(58)
        Me.TreeListColumn59.FieldName = StringResources.StringTable.GetString(58)
        Me.TreeListColumn59.Name = StringResources.StringTable.GetString(2690)
        Me.TreeListColumn59.OptionsColumn.AllowEdit = False
        Me.TreeListColumn59.OptionsColumn.AllowMove = False
        Me.TreeListColumn59.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn59.OptionsColumn.AllowSort = False
        Me.TreeListColumn59.OptionsColumn.FixedWidth = True
        Me.TreeListColumn59.OptionsColumn.ReadOnly = True
        Me.TreeListColumn59.Visible = True
        Me.TreeListColumn59.VisibleIndex = 0
        Me.TreeListColumn59.Width = 60
        '
        'TreeListColumn60
        '
        Me.TreeListColumn60.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn60.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn60.Caption = StringResources.StringTable.GetString(1710)
        Me.TreeListColumn60.FieldName = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn60.Name = StringResources.StringTable.GetString(2726)
        Me.TreeListColumn60.OptionsColumn.AllowEdit = False
        Me.TreeListColumn60.OptionsColumn.AllowMove = False
        Me.TreeListColumn60.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn60.OptionsColumn.AllowSort = False
        Me.TreeListColumn60.OptionsColumn.FixedWidth = True
        Me.TreeListColumn60.OptionsColumn.ReadOnly = True
        Me.TreeListColumn60.Visible = True
        Me.TreeListColumn60.VisibleIndex = 1
        Me.TreeListColumn60.Width = 200
        '
        'TreeListColumn61
        '
        Me.TreeListColumn61.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn61.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn61.Caption = StringResources.StringTable.GetString(1728)
        Me.TreeListColumn61.FieldName = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn61.Name = StringResources.StringTable.GetString(2762)
        Me.TreeListColumn61.OptionsColumn.AllowEdit = False
        Me.TreeListColumn61.OptionsColumn.AllowMove = False
        Me.TreeListColumn61.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn61.OptionsColumn.AllowSort = False
        Me.TreeListColumn61.OptionsColumn.FixedWidth = True
        Me.TreeListColumn61.OptionsColumn.ReadOnly = True
        Me.TreeListColumn61.Visible = True
        Me.TreeListColumn61.VisibleIndex = 2
        Me.TreeListColumn61.Width = 200
        '
        'TreeListColumn62
        '
        Me.TreeListColumn62.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn62.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn62.Caption = StringResources.StringTable.GetString(1744)
        Me.TreeListColumn62.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn62.Name = StringResources.StringTable.GetString(2798)
        Me.TreeListColumn62.OptionsColumn.AllowEdit = False
        Me.TreeListColumn62.OptionsColumn.AllowMove = False
        Me.TreeListColumn62.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn62.OptionsColumn.AllowSort = False
        Me.TreeListColumn62.OptionsColumn.FixedWidth = True
        Me.TreeListColumn62.OptionsColumn.ReadOnly = True
        Me.TreeListColumn62.Visible = True
        Me.TreeListColumn62.VisibleIndex = 3
        '
        'TreeListColumn63
        '
        Me.TreeListColumn63.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn63.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn63.Caption = StringResources.StringTable.GetString(1752)
        Me.TreeListColumn63.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn63.Name = StringResources.StringTable.GetString(2834)
        Me.TreeListColumn63.OptionsColumn.AllowEdit = False
        Me.TreeListColumn63.OptionsColumn.AllowMove = False
        Me.TreeListColumn63.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn63.OptionsColumn.AllowSort = False
        Me.TreeListColumn63.OptionsColumn.ReadOnly = True
        Me.TreeListColumn63.Visible = True
        Me.TreeListColumn63.VisibleIndex = 4
        '
        'TreeListColumn111
        '
        Me.TreeListColumn111.Caption = StringResources.StringTable.GetString(2870)
        Me.TreeListColumn111.FieldName = StringResources.StringTable.GetString(2870)
        Me.TreeListColumn111.Name = StringResources.StringTable.GetString(2870)
        Me.TreeListColumn111.OptionsColumn.AllowMove = False
        Me.TreeListColumn111.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn112
        '
        Me.TreeListColumn112.Caption = StringResources.StringTable.GetString(2908)
        Me.TreeListColumn112.FieldName = StringResources.StringTable.GetString(2908)
        Me.TreeListColumn112.Name = StringResources.StringTable.GetString(2908)
        Me.TreeListColumn112.OptionsColumn.AllowMove = False
        Me.TreeListColumn112.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel8.Controls.Add(Me.tvMcdhz)
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = StringResources.StringTable.GetString(2946)
        Me.Panel8.Size = New System.Drawing.Size(140, 543)
        Me.Panel8.TabIndex = 5
        '
        'tvMcdhz
        '
        Me.tvMcdhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvMcdhz.Location = New System.Drawing.Point(-3, 3)
        Me.tvMcdhz.Name = StringResources.StringTable.GetString(2962)
        Me.tvMcdhz.Size = New System.Drawing.Size(143, 537)
        Me.tvMcdhz.TabIndex = 0
        '
        'qddezshz
        '
        Me.qddezshz.Controls.Add(Me.ssZshz)
        Me.qddezshz.Controls.Add(Me.tlZshz)
        Me.qddezshz.Controls.Add(Me.tvZshz)
        Me.qddezshz.Location = New System.Drawing.Point(4, 76)
        Me.qddezshz.Name = StringResources.StringTable.GetString(2980)
        Me.qddezshz.Size = New System.Drawing.Size(282, 147)
        Me.qddezshz.TabIndex = 4
        Me.qddezshz.Text = StringResources.StringTable.GetString(3000)
        Me.qddezshz.UseVisualStyleBackColor = True
        '
        'ssZshz
        '
        Me.ssZshz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZshz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZshz})
        Me.ssZshz.Location = New System.Drawing.Point(0, 527)
        Me.ssZshz.Name = StringResources.StringTable.GetString(3014)
        Me.ssZshz.Size = New System.Drawing.Size(1379, 22)
        Me.ssZshz.TabIndex = 9
        Me.ssZshz.Text = StringResources.StringTable.GetString(2202)
        Me.ssZshz.Visible = False
        '
        'tlStatusZshz
        '
        Me.tlStatusZshz.Name = StringResources.StringTable.GetString(3030)
        Me.tlStatusZshz.Size = New System.Drawing.Size(0, 17)
        '
        'tlZshz
        '
        Me.tlZshz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZshz.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn64, Me.TreeListColumn65, Me.TreeListColumn66, Me.TreeListColumn67, Me.TreeListColumn68, Me.TreeListColumn109, Me.TreeListColumn110})
        Me.tlZshz.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZshz.Location = New System.Drawing.Point(189, 3)
        Me.tlZshz.Name = StringResources.StringTable.GetString(3058)
        Me.tlZshz.Size = New System.Drawing.Size(1188, 543)
        Me.tlZshz.TabIndex = 8
        '
        'TreeListColumn64
        '
        Me.TreeListColumn64.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn64.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn64.Caption = StringResources.StringTable.GetString(58)
        Me.TreeListColumn64.FieldName = StringResources.StringTable.GetString(58)
        Me.TreeListColumn64.Name = StringResources.StringTable.GetString(3074)
        Me.TreeListColumn64.OptionsColumn.AllowEdit = False
        Me.TreeListColumn64.OptionsColumn.AllowMove = False
        Me.TreeListColumn64.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn64.OptionsColumn.AllowSort = False
        Me.TreeListColumn64.OptionsColumn.FixedWidth = True
        Me.TreeListColumn64.OptionsColumn.ReadOnly = True
        Me.TreeListColumn64.Visible = True
        Me.TreeListColumn64.VisibleIndex = 0
        Me.TreeListColumn64.Width = 60
        '
        'TreeListColumn65
        '
        Me.TreeListColumn65.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn65.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn65.Caption = StringResources.StringTable.GetString(3110)
        Me.TreeListColumn65.FieldName = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn65.Name = StringResources.StringTable.GetString(3132)
        Me.TreeListColumn65.OptionsColumn.AllowEdit = False
        Me.TreeListColumn65.OptionsColumn.AllowMove = False
        Me.TreeListColumn65.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn65.OptionsColumn.AllowSort = False
        Me.TreeListColumn65.OptionsColumn.FixedWidth = True
        Me.TreeListColumn65.OptionsColumn.ReadOnly = True
        Me.TreeListColumn65.Visible = True
        Me.TreeListColumn65.VisibleIndex = 1
        Me.TreeListColumn65.Width = 200
        '
        'TreeListColumn66
        '
        Me.TreeListColumn66.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn66.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn66.Caption = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn66.FieldName = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn66.Name = StringResources.StringTable.GetString(3168)
        Me.TreeListColumn66.OptionsColumn.AllowEdit = False
        Me.TreeListColumn66.OptionsColumn.AllowMove = False
        Me.TreeListColumn66.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn66.OptionsColumn.AllowSort = False
        Me.TreeListColumn66.OptionsColumn.FixedWidth = True
        Me.TreeListColumn66.OptionsColumn.ReadOnly = True
        Me.TreeListColumn66.Visible = True
        Me.TreeListColumn66.VisibleIndex = 2
        Me.TreeListColumn66.Width = 150
        '
        'TreeListColumn67
        '
        Me.TreeListColumn67.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn67.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn67.Caption = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn67.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn67.Name = StringResources.StringTable.GetString(3204)
        Me.TreeListColumn67.OptionsColumn.AllowEdit = False
        Me.TreeListColumn67.OptionsColumn.AllowMove = False
        Me.TreeListColumn67.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn67.OptionsColumn.AllowSort = False
        Me.TreeListColumn67.OptionsColumn.FixedWidth = True
        Me.TreeListColumn67.OptionsColumn.ReadOnly = True
        Me.TreeListColumn67.Visible = True
        Me.TreeListColumn67.VisibleIndex = 3
        Me.TreeListColumn67.Width = 50
        '
        'TreeListColumn68
        '
        Me.TreeListColumn68.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn68.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn68.Caption = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn68.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn68.Name = StringResources.StringTable.GetString(3240)
        Me.TreeListColumn68.OptionsColumn.AllowEdit = False
        Me.TreeListColumn68.OptionsColumn.AllowMove = False
        Me.TreeListColumn68.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn68.OptionsColumn.AllowSort = False
        Me.TreeListColumn68.OptionsColumn.ReadOnly = True
        Me.TreeListColumn68.Visible = True
        Me.TreeListColumn68.VisibleIndex = 4
        '
        'TreeListColumn109
        '
        Me.TreeListColumn109.Caption = StringResources.StringTable.GetString(3276)
        Me.TreeListColumn109.FieldName = StringResources.StringTable.GetString(3276)
        Me.TreeListColumn109.Name = StringResources.StringTable.GetString(3276)
        Me.TreeListColumn109.OptionsColumn.AllowMove = False
        Me.TreeListColumn109.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn110
        '
        Me.TreeListColumn110.Caption = StringResources.StringTable.GetString(3314)
        Me.TreeListColumn110.FieldName = StringResources.StringTable.GetString(3314)
        Me.TreeListColumn110.Name = StringResources.StringTable.GetString(3314)
        Me.TreeListColumn110.OptionsColumn.AllowMove = False
        Me.TreeListColumn110.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'tvZshz
        '
        Me.tvZshz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvZshz.Location = New System.Drawing.Point(5, 5)
        Me.tvZshz.Name = StringResources.StringTable.GetString(3352)
        Me.tvZshz.Size = New System.Drawing.Size(178, 541)
        Me.tvZshz.TabIndex = 0
        '
        'qddegcl
        '
        Me.qddegcl.Controls.Add(Me.GRBDorletor)
        Me.qddegcl.Controls.Add(Me.Panel6)
        Me.qddegcl.Controls.Add(Me.TabDORLETOR)
        Me.qddegcl.Location = New System.Drawing.Point(4, 76)
        Me.qddegcl.Name = StringResources.StringTable.GetString(3368)
        Me.qddegcl.Size = New System.Drawing.Size(282, 147)
        Me.qddegcl.TabIndex = 3
        Me.qddegcl.Text = StringResources.StringTable.GetString(3386)
        Me.qddegcl.UseVisualStyleBackColor = True
        '
        'GRBDorletor
        '
        Me.GRBDorletor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBDorletor.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBDorletor.Location = New System.Drawing.Point(137, 2)
        Me.GRBDorletor.Name = StringResources.StringTable.GetString(3404)
        Me.GRBDorletor.Size = New System.Drawing.Size(1239, 22)
        Me.GRBDorletor.TabIndex = 6
        Me.GRBDorletor.TabStop = False
        Me.GRBDorletor.Text = StringResources.StringTable.GetString(3420)
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = StringResources.StringTable.GetString(3450)
        Me.Panel6.Size = New System.Drawing.Size(135, 542)
        Me.Panel6.TabIndex = 5
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel7.Controls.Add(Me.Btncsde)
        Me.Panel7.Controls.Add(Me.Btnfbde)
        Me.Panel7.Controls.Add(Me.BtnCsQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnCsQdDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDeDORLETOR)
        Me.Panel7.Controls.Add(Me.BtnFbQdDORLETOR)
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Name = StringResources.StringTable.GetString(3466)
        Me.Panel7.Size = New System.Drawing.Size(132, 536)
        Me.Panel7.TabIndex = 3
        '
        'Btncsde
        '
        Me.Btncsde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btncsde.Location = New System.Drawing.Point(0, 115)
        Me.Btncsde.Name = StringResources.StringTable.GetString(3482)
        Me.Btncsde.Size = New System.Drawing.Size(132, 23)
        Me.Btncsde.TabIndex = 8
        Me.Btncsde.Text = StringResources.StringTable.GetString(3500)
        Me.Btncsde.UseVisualStyleBackColor = True
        '
        'Btnfbde
        '
        Me.Btnfbde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btnfbde.Location = New System.Drawing.Point(0, 92)
        Me.Btnfbde.Name = StringResources.StringTable.GetString(3512)
        Me.Btnfbde.Size = New System.Drawing.Size(132, 23)
        Me.Btnfbde.TabIndex = 7
        Me.Btnfbde.Text = StringResources.StringTable.GetString(3530)
        Me.Btnfbde.UseVisualStyleBackColor = True
        '
        'BtnCsQdDeDORLETOR
        '
        Me.BtnCsQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDeDORLETOR.Location = New System.Drawing.Point(0, 69)
        Me.BtnCsQdDeDORLETOR.Name = StringResources.StringTable.GetString(3542)
        Me.BtnCsQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDeDORLETOR.TabIndex = 6
        Me.BtnCsQdDeDORLETOR.Text = StringResources.StringTable.GetString(3570)
        Me.BtnCsQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnCsQdDORLETOR
        '
        Me.BtnCsQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDORLETOR.Location = New System.Drawing.Point(0, 46)
        Me.BtnCsQdDORLETOR.Name = StringResources.StringTable.GetString(3588)
        Me.BtnCsQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDORLETOR.TabIndex = 5
        Me.BtnCsQdDORLETOR.Text = StringResources.StringTable.GetString(3612)
        Me.BtnCsQdDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDeDORLETOR
        '
        Me.BtnFbQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDeDORLETOR.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDeDORLETOR.Name = StringResources.StringTable.GetString(3624)
        Me.BtnFbQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDeDORLETOR.TabIndex = 4
        Me.BtnFbQdDeDORLETOR.Text = StringResources.StringTable.GetString(3652)
        Me.BtnFbQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDORLETOR
        '
        Me.BtnFbQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDORLETOR.Location = New System.Drawing.Point(0, 0)
        Me.BtnFbQdDORLETOR.Name = StringResources.StringTable.GetString(3670)
        Me.BtnFbQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDORLETOR.TabIndex = 3
        Me.BtnFbQdDORLETOR.Text = StringResources.StringTable.GetString(3694)
        Me.BtnFbQdDORLETOR.UseVisualStyleBackColor = True
        '
        'TabDORLETOR
        '
        Me.TabDORLETOR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabDORLETOR.Controls.Add(Me.FBQdResult)
        Me.TabDORLETOR.Controls.Add(Me.FBNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSNoDe)
        Me.TabDORLETOR.Controls.Add(Me.CSHaveDe)
        Me.TabDORLETOR.Controls.Add(Me.DEResult)
        Me.TabDORLETOR.Controls.Add(Me.CSDeResult)
        Me.TabDORLETOR.Location = New System.Drawing.Point(137, 0)
        Me.TabDORLETOR.Name = StringResources.StringTable.GetString(3706)
        Me.TabDORLETOR.SelectedIndex = 0
        Me.TabDORLETOR.Size = New System.Drawing.Size(1246, 546)
        Me.TabDORLETOR.TabIndex = 1
        '
        'FBQdResult
        '
        Me.FBQdResult.Controls.Add(Me.ssGclqd)
        Me.FBQdResult.Controls.Add(Me.tlGclqd)
        Me.FBQdResult.Location = New System.Drawing.Point(4, 22)
        Me.FBQdResult.Name = StringResources.StringTable.GetString(3722)
        Me.FBQdResult.Padding = New System.Windows.Forms.Padding(3)
        Me.FBQdResult.Size = New System.Drawing.Size(1238, 520)
        Me.FBQdResult.TabIndex = 0
        Me.FBQdResult.Text = StringResources.StringTable.GetString(3746)
        Me.FBQdResult.UseVisualStyleBackColor = True
        '
        'ssGclqd
        '
        Me.ssGclqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclqd})
        Me.ssGclqd.Location = New System.Drawing.Point(3, 495)
        Me.ssGclqd.Name = StringResources.StringTable.GetString(3780)
        Me.ssGclqd.Size = New System.Drawing.Size(1232, 22)
        Me.ssGclqd.TabIndex = 7
        Me.ssGclqd.Text = StringResources.StringTable.GetString(2202)
        '
        'tlStatusGclqd
        '
        Me.tlStatusGclqd.Name = StringResources.StringTable.GetString(3798)
        Me.tlStatusGclqd.Size = New System.Drawing.Size(0, 17)
        '
        'tlGclqd
        '
        Me.tlGclqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlGclqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn39, Me.TreeListColumn40, Me.TreeListColumn41, Me.TreeListColumn113, Me.TreeListColumn42, Me.TreeListColumn43, Me.TreeListColumn97, Me.TreeListColumn98})
        Me.tlGclqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlGclqd.Location = New System.Drawing.Point(-4, 3)
        Me.tlGclqd.Name = StringResources.StringTable.GetString(3828)
        Me.tlGclqd.Size = New System.Drawing.Size(1242, 489)
        Me.tlGclqd.TabIndex = 6
        '
        'TreeListColumn39
        '
        Me.TreeListColumn39.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn39.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn39.Caption = StringResources.StringTable.GetString(58)
        Me.TreeListColumn39.FieldName = StringResources.StringTable.GetString(58)
        Me.TreeListColumn39.Name = StringResources.StringTable.GetString(3846)
        Me.TreeListColumn39.OptionsColumn.AllowEdit = False
        Me.TreeListColumn39.OptionsColumn.AllowMove = False
        Me.TreeListColumn39.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn39.OptionsColumn.AllowSort = False
        Me.TreeListColumn39.OptionsColumn.FixedWidth = True
        Me.TreeListColumn39.OptionsColumn.ReadOnly = True
        Me.TreeListColumn39.Visible = True
        Me.TreeListColumn39.VisibleIndex = 0
        Me.TreeListColumn39.Width = 60
        '
        'TreeListColumn40
        '
        Me.TreeListColumn40.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn40.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn40.Caption = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn40.FieldName = StringResources.StringTable.GetString(1668)
        Me.TreeListColumn40.Name = StringResources.StringTable.GetString(3882)
        Me.TreeListColumn40.OptionsColumn.AllowEdit = False
        Me.TreeListColumn40.OptionsColumn.AllowMove = False
        Me.TreeListColumn40.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn40.OptionsColumn.AllowSort = False
        Me.TreeListColumn40.OptionsColumn.FixedWidth = True
        Me.TreeListColumn40.OptionsColumn.ReadOnly = True
        Me.TreeListColumn40.Visible = True
        Me.TreeListColumn40.VisibleIndex = 1
        Me.TreeListColumn40.Width = 150
        '
        'TreeListColumn41
        '
        Me.TreeListColumn41.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn41.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn41.Caption = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn41.FieldName = StringResources.StringTable.GetString(1680)
        Me.TreeListColumn41.Name = StringResources.StringTable.GetString(3918)
        Me.TreeListColumn41.OptionsColumn.AllowEdit = False
        Me.TreeListColumn41.OptionsColumn.AllowMove = False
        Me.TreeListColumn41.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn41.OptionsColumn.AllowSort = False
        Me.TreeListColumn41.OptionsColumn.FixedWidth = True
        Me.TreeListColumn41.OptionsColumn.ReadOnly = True
        Me.TreeListColumn41.Visible = True
        Me.TreeListColumn41.VisibleIndex = 2
        Me.TreeListColumn41.Width = 150
        '
        'TreeListColumn113
        '
        Me.TreeListColumn113.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn113.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn113.Caption = StringResources.StringTable.GetString(3954)
        Me.TreeListColumn113.FieldName = StringResources.StringTable.GetString(3954)
        Me.TreeListColumn113.Name = StringResources.StringTable.GetString(3966)
        Me.TreeListColumn113.OptionsColumn.AllowEdit = False
        Me.TreeListColumn113.OptionsColumn.AllowMove = False
        Me.TreeListColumn113.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn113.OptionsColumn.AllowSort = False
        Me.TreeListColumn113.OptionsColumn.FixedWidth = True
        Me.TreeListColumn113.OptionsColumn.ReadOnly = True
        Me.TreeListColumn113.Visible = True
        Me.TreeListColumn113.VisibleIndex = 3
        Me.TreeListColumn113.Width = 150
        '
        'TreeListColumn42
        '
        Me.TreeListColumn42.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn42.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn42.Caption = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn42.FieldName = StringResources.StringTable.GetString(1692)
        Me.TreeListColumn42.Name = StringResources.StringTable.GetString(4004)
        Me.TreeListColumn42.OptionsColumn.AllowEdit = False
        Me.TreeListColumn42.OptionsColumn.AllowMove = False
        Me.TreeListColumn42.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn42.OptionsColumn.AllowSort = False
        Me.TreeListColumn42.OptionsColumn.FixedWidth = True
        Me.TreeListColumn42.OptionsColumn.ReadOnly = True
        Me.TreeListColumn42.Visible = True
        Me.TreeListColumn42.VisibleIndex = 4
        Me.TreeListColumn42.Width = 50
        '
        'TreeListColumn43
        '
        Me.TreeListColumn43.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn43.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn43.Caption = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn43.FieldName = StringResources.StringTable.GetString(1700)
        Me.TreeListColumn43.Name = StringResources.StringTable.GetString(4040)
        Me.TreeListColumn43.OptionsColumn.AllowEdit = False
        Me.TreeListColumn43.OptionsColumn.AllowMove = False
        Me.TreeListColumn43.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn43.OptionsColumn.AllowSort = False
        Me.TreeListColumn43.OptionsColumn.ReadOnly = True
        Me.TreeListColumn43.Visible = True
        Me.TreeListColumn43.VisibleIndex = 5
        Me.TreeListColumn43.Width = 527
        '
        'TreeListColumn97
        '
        Me.TreeListColumn97.Caption = StringResources.StringTable.GetString(4076)
        Me.TreeListColumn97.FieldName = StringResources.StringTable.GetString(4076)
        Me.TreeListColumn97.Name = StringResources.StringTable.GetString(4076)
        Me.TreeListColumn97.OptionsColumn.AllowMove = False
        Me.TreeListColumn97.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn98
        '
        Me.TreeListColumn98.Caption = StringResources.StringTable.GetString(4112)
        Me.TreeListColumn98.FieldName = StringResources.StringTable.GetString(4112)
        Me.TreeListColumn98.Name = StringResources.StringTable.GetString(4112)
        Me.TreeListColumn98.OptionsColumn.AllowMove = False
        Me.TreeListColumn98.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'FBNoDe
        '
        Me.FBNoDe.Controls.Add(Me.ssGclqdde)
    End Sub
End Class
