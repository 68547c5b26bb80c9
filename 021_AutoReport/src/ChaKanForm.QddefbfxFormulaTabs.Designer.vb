Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Me.TreeListColumn12.VisibleIndex = 4
        Me.TreeListColumn13.Caption = "所在图形"
        Me.TreeListColumn13.FieldName = "所在图形"
        Me.TreeListColumn13.Name = "TreeListColumn13"
        Me.TreeListColumn13.OptionsColumn.AllowMove = False
        Me.TreeListColumn13.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn14.Caption = "平面布置？"
        Me.TreeListColumn14.FieldName = "平面布置？"
        Me.TreeListColumn14.Name = "TreeListColumn14"
        Me.TreeListColumn14.OptionsColumn.AllowMove = False
        Me.TreeListColumn14.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.TreeCSqdde1)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage9.TabIndex = 1
        Me.TabPage9.Text = "楼层"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'TreeCSqdde1
        '
        Me.TreeCSqdde1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn15, Me.TreeListColumn16, Me.TreeListColumn17, Me.TreeListColumn18, Me.TreeListColumn19, Me.TreeListColumn20, Me.TreeListColumn21})
        Me.TreeCSqdde1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSqdde1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSqdde1.Location = New System.Drawing.Point(3, 3)
        Me.TreeCSqdde1.Name = "TreeCSqdde1"
        Me.TreeCSqdde1.Size = New System.Drawing.Size(1229, 509)
        Me.TreeCSqdde1.TabIndex = 4
        '
        'TreeListColumn15
        '
        Me.TreeListColumn15.Caption = "ID号"
        Me.TreeListColumn15.FieldName = "ID号"
        Me.TreeListColumn15.MinWidth = 16
        Me.TreeListColumn15.Name = "TreeListColumn15"
        Me.TreeListColumn15.OptionsColumn.AllowEdit = False
        Me.TreeListColumn15.OptionsColumn.AllowSort = False
        Me.TreeListColumn15.OptionsColumn.FixedWidth = True
        Me.TreeListColumn15.OptionsColumn.ReadOnly = True
        Me.TreeListColumn15.Visible = True
        Me.TreeListColumn15.VisibleIndex = 0
        Me.TreeListColumn15.Width = 50
        '
        'TreeListColumn16
        '
        Me.TreeListColumn16.Caption = "名称"
        Me.TreeListColumn16.FieldName = "名称"
        Me.TreeListColumn16.Name = "TreeListColumn16"
        Me.TreeListColumn16.OptionsColumn.AllowEdit = False
        Me.TreeListColumn16.OptionsColumn.AllowSort = False
        Me.TreeListColumn16.OptionsColumn.FixedWidth = True
        Me.TreeListColumn16.OptionsColumn.ReadOnly = True
        Me.TreeListColumn16.Visible = True
        Me.TreeListColumn16.VisibleIndex = 1
        Me.TreeListColumn16.Width = 200
        '
        'TreeListColumn17
        '
        Me.TreeListColumn17.Caption = "分区"
        Me.TreeListColumn17.FieldName = "分区"
        Me.TreeListColumn17.Name = "TreeListColumn17"
        Me.TreeListColumn17.OptionsColumn.AllowEdit = False
        Me.TreeListColumn17.OptionsColumn.AllowSort = False
        Me.TreeListColumn17.OptionsColumn.FixedWidth = True
        Me.TreeListColumn17.OptionsColumn.ReadOnly = True
        Me.TreeListColumn17.Visible = True
        Me.TreeListColumn17.VisibleIndex = 2
        Me.TreeListColumn17.Width = 50
        '
        'TreeListColumn18
        '
        Me.TreeListColumn18.Caption = "分区名称"
        Me.TreeListColumn18.FieldName = "分区名称"
        Me.TreeListColumn18.Name = "TreeListColumn18"
        Me.TreeListColumn18.OptionsColumn.AllowEdit = False
        Me.TreeListColumn18.OptionsColumn.AllowSort = False
        Me.TreeListColumn18.OptionsColumn.FixedWidth = True
        Me.TreeListColumn18.OptionsColumn.ReadOnly = True
        Me.TreeListColumn18.Visible = True
        Me.TreeListColumn18.VisibleIndex = 3
        Me.TreeListColumn18.Width = 100
        '
        'TreeListColumn19
        '
        Me.TreeListColumn19.Caption = "电气平面图号"
        Me.TreeListColumn19.FieldName = "电气平面图号"
        Me.TreeListColumn19.Name = "TreeListColumn19"
        Me.TreeListColumn19.OptionsColumn.AllowEdit = False
        Me.TreeListColumn19.OptionsColumn.AllowSort = False
        Me.TreeListColumn19.OptionsColumn.ReadOnly = True
        Me.TreeListColumn19.Visible = True
        Me.TreeListColumn19.VisibleIndex = 4
        '
        'TreeListColumn20
        '
        Me.TreeListColumn20.Caption = "所在图形"
        Me.TreeListColumn20.FieldName = "所在图形"
        Me.TreeListColumn20.Name = "TreeListColumn20"
        '
        'TreeListColumn21
        '
        Me.TreeListColumn21.Caption = "平面布置？"
        Me.TreeListColumn21.FieldName = "平面布置？"
        Me.TreeListColumn21.Name = "TreeListColumn21"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.TreeCSJJ1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage10.TabIndex = 2
        Me.TabPage10.Text = "出图"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'TreeCSJJ1
        '
        Me.TreeCSJJ1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn22, Me.TreeListColumn23, Me.TreeListColumn24, Me.TreeListColumn25, Me.TreeListColumn26, Me.TreeListColumn27, Me.TreeListColumn28})
        Me.TreeCSJJ1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSJJ1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSJJ1.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSJJ1.Name = "TreeCSJJ1"
        Me.TreeCSJJ1.Size = New System.Drawing.Size(1235, 515)
        Me.TreeCSJJ1.TabIndex = 4
        '
        'TreeListColumn22
        '
        Me.TreeListColumn22.Caption = "ID号"
        Me.TreeListColumn22.FieldName = "ID号"
        Me.TreeListColumn22.MinWidth = 16
        Me.TreeListColumn22.Name = "TreeListColumn22"
        Me.TreeListColumn22.OptionsColumn.AllowEdit = False
        Me.TreeListColumn22.OptionsColumn.AllowSort = False
        Me.TreeListColumn22.OptionsColumn.FixedWidth = True
        Me.TreeListColumn22.OptionsColumn.ReadOnly = True
        Me.TreeListColumn22.Visible = True
        Me.TreeListColumn22.VisibleIndex = 0
        Me.TreeListColumn22.Width = 60
        '
        'TreeListColumn23
        '
        Me.TreeListColumn23.Caption = "名称"
        Me.TreeListColumn23.FieldName = "名称"
        Me.TreeListColumn23.Name = "TreeListColumn23"
        Me.TreeListColumn23.OptionsColumn.AllowEdit = False
        Me.TreeListColumn23.OptionsColumn.AllowSort = False
        Me.TreeListColumn23.OptionsColumn.FixedWidth = True
        Me.TreeListColumn23.OptionsColumn.ReadOnly = True
        Me.TreeListColumn23.Visible = True
        Me.TreeListColumn23.VisibleIndex = 1
        Me.TreeListColumn23.Width = 200
        '
        'TreeListColumn24
        '
        Me.TreeListColumn24.Caption = "分区"
        Me.TreeListColumn24.FieldName = "分区"
        Me.TreeListColumn24.Name = "TreeListColumn24"
        Me.TreeListColumn24.OptionsColumn.AllowEdit = False
        Me.TreeListColumn24.OptionsColumn.AllowSort = False
        Me.TreeListColumn24.OptionsColumn.FixedWidth = True
        Me.TreeListColumn24.OptionsColumn.ReadOnly = True
        Me.TreeListColumn24.Visible = True
        Me.TreeListColumn24.VisibleIndex = 2
        Me.TreeListColumn24.Width = 50
        '
        'TreeListColumn25
        '
        Me.TreeListColumn25.Caption = "分区名称"
        Me.TreeListColumn25.FieldName = "分区名称"
        Me.TreeListColumn25.Name = "TreeListColumn25"
        Me.TreeListColumn25.OptionsColumn.AllowEdit = False
        Me.TreeListColumn25.OptionsColumn.AllowSort = False
        Me.TreeListColumn25.OptionsColumn.FixedWidth = True
        Me.TreeListColumn25.OptionsColumn.ReadOnly = True
        Me.TreeListColumn25.Visible = True
        Me.TreeListColumn25.VisibleIndex = 3
        '
        'TreeListColumn26
        '
        Me.TreeListColumn26.Caption = "电气平面图号"
        Me.TreeListColumn26.FieldName = "电气平面图号"
        Me.TreeListColumn26.Name = "TreeListColumn26"
        Me.TreeListColumn26.OptionsColumn.AllowEdit = False
        Me.TreeListColumn26.OptionsColumn.AllowSort = False
        Me.TreeListColumn26.OptionsColumn.ReadOnly = True
        Me.TreeListColumn26.Visible = True
        Me.TreeListColumn26.VisibleIndex = 4
        Me.TreeListColumn26.Width = 100
        '
        'TreeListColumn27
        '
        Me.TreeListColumn27.Caption = "所在图形"
        Me.TreeListColumn27.FieldName = "所在图形"
        Me.TreeListColumn27.Name = "TreeListColumn27"
        '
        'TreeListColumn28
        '
        Me.TreeListColumn28.Caption = "平面布置？"
        Me.TreeListColumn28.FieldName = "平面布置？"
        Me.TreeListColumn28.Name = "TreeListColumn28"
        '
        'fbgs
        '
        Me.qddefbfx.Controls.Add(Me.GRBFbqd)
        Me.qddefbfx.Controls.Add(Me.Panel3)
        Me.qddefbfx.Controls.Add(Me.TabFbFormula)
        Me.qddefbfx.Location = New System.Drawing.Point(4, 184)
        Me.qddefbfx.Name = "fbgs"
        Me.qddefbfx.Padding = New System.Windows.Forms.Padding(3)
        Me.qddefbfx.Size = New System.Drawing.Size(110, 0)
        Me.qddefbfx.TabIndex = 1
        Me.qddefbfx.Text = "分部分项"
        Me.qddefbfx.UseVisualStyleBackColor = True
        '
        'GRBFbqd
        '
        Me.GRBFbqd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBFbqd.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBFbqd.Location = New System.Drawing.Point(134, 1)
        Me.GRBFbqd.Name = "GRBFbqd"
        Me.GRBFbqd.Size = New System.Drawing.Size(1246, 23)
        Me.GRBFbqd.TabIndex = 3
        Me.GRBFbqd.TabStop = False
        Me.GRBFbqd.Text = "已分部-未出清单"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.PanelFb)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(131, 544)
        Me.Panel3.TabIndex = 4
        '
        'PanelFb
        '
        Me.PanelFb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelFb.Controls.Add(Me.btnCsdejj)
        Me.PanelFb.Controls.Add(Me.btnCsqdde)
        Me.PanelFb.Controls.Add(Me.btnCsqd)
        Me.PanelFb.Controls.Add(Me.BtnDeJJ)
        Me.PanelFb.Controls.Add(Me.BtnFbQdDe)
        Me.PanelFb.Controls.Add(Me.BtnFBQd)
        Me.PanelFb.Location = New System.Drawing.Point(0, 3)
        Me.PanelFb.Name = "PanelFb"
        Me.PanelFb.Size = New System.Drawing.Size(128, 541)
        Me.PanelFb.TabIndex = 3
        '
        'btnCsdejj
        '
        Me.btnCsdejj.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsdejj.Location = New System.Drawing.Point(0, 115)
        Me.btnCsdejj.Name = "btnCsdejj"
        Me.btnCsdejj.Size = New System.Drawing.Size(128, 23)
        Me.btnCsdejj.TabIndex = 8
        Me.btnCsdejj.Text = "出图工程量结果"
        Me.btnCsdejj.UseVisualStyleBackColor = True
        '
        'btnCsqdde
        '
        Me.btnCsqdde.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsqdde.Location = New System.Drawing.Point(0, 92)
        Me.btnCsqdde.Name = "btnCsqdde"
        Me.btnCsqdde.Size = New System.Drawing.Size(128, 23)
        Me.btnCsqdde.TabIndex = 7
        Me.btnCsqdde.Text = "出图清单定额表"
        Me.btnCsqdde.UseVisualStyleBackColor = True
        '
        'btnCsqd
        '
        Me.btnCsqd.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCsqd.Location = New System.Drawing.Point(0, 69)
        Me.btnCsqd.Name = "btnCsqd"
        Me.btnCsqd.Size = New System.Drawing.Size(128, 23)
        Me.btnCsqd.TabIndex = 6
        Me.btnCsqd.Text = "出图清单"
        Me.btnCsqd.UseVisualStyleBackColor = True
        '
        'BtnDeJJ
        '
        Me.BtnDeJJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnDeJJ.Location = New System.Drawing.Point(0, 46)
        Me.BtnDeJJ.Name = "BtnDeJJ"
        Me.BtnDeJJ.Size = New System.Drawing.Size(128, 23)
        Me.BtnDeJJ.TabIndex = 5
        Me.BtnDeJJ.Text = "工程量结果"
        Me.BtnDeJJ.UseVisualStyleBackColor = True
        '
        'BtnFbQdDe
        '
        Me.BtnFbQdDe.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDe.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDe.Name = "BtnFbQdDe"
        Me.BtnFbQdDe.Size = New System.Drawing.Size(128, 23)
        Me.BtnFbQdDe.TabIndex = 4
        Me.BtnFbQdDe.Text = "清单定额信息表"
        Me.BtnFbQdDe.UseVisualStyleBackColor = True
        '
        'BtnFBQd
        '
        Me.BtnFBQd.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFBQd.Location = New System.Drawing.Point(0, 0)
        Me.BtnFBQd.Name = "BtnFBQd"
        Me.BtnFBQd.Size = New System.Drawing.Size(128, 23)
        Me.BtnFBQd.TabIndex = 3
        Me.BtnFBQd.Text = "分部清单信息表"
        Me.BtnFBQd.UseVisualStyleBackColor = True
        '
        'TabFbFormula
        '
        Me.TabFbFormula.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabFbFormula.Controls.Add(Me.FBqd)
        Me.TabFbFormula.Controls.Add(Me.FbQdDe)
        Me.TabFbFormula.Controls.Add(Me.FBdejj)
        Me.TabFbFormula.Controls.Add(Me.Csqd)
        Me.TabFbFormula.Controls.Add(Me.Csqdde)
        Me.TabFbFormula.Controls.Add(Me.Csdejj)
        Me.TabFbFormula.Location = New System.Drawing.Point(137, 3)
        Me.TabFbFormula.Name = "TabFbFormula"
        Me.TabFbFormula.SelectedIndex = 0
        Me.TabFbFormula.Size = New System.Drawing.Size(1246, 546)
        Me.TabFbFormula.TabIndex = 0
        '
        'FBqd
        '
        Me.FBqd.Controls.Add(Me.ssFbfxqd)
        Me.FBqd.Controls.Add(Me.tlFbfxqd)
        Me.FBqd.Location = New System.Drawing.Point(4, 22)
        Me.FBqd.Name = "FBqd"
        Me.FBqd.Padding = New System.Windows.Forms.Padding(3)
        Me.FBqd.Size = New System.Drawing.Size(1238, 520)
        Me.FBqd.TabIndex = 0
        Me.FBqd.Text = "分部清单信息表"
        Me.FBqd.UseVisualStyleBackColor = True
        '
        'ssFbfxqd
        '
        Me.ssFbfxqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxqd})
        Me.ssFbfxqd.Location = New System.Drawing.Point(3, 495)
        Me.ssFbfxqd.Name = "ssFbfxqd"
        Me.ssFbfxqd.Size = New System.Drawing.Size(1232, 22)
        Me.ssFbfxqd.TabIndex = 6
        Me.ssFbfxqd.Text = "StatusStrip1"
        '
        'tlStatusFbfxqd
        '
        Me.tlStatusFbfxqd.Name = "tlStatusFbfxqd"
        Me.tlStatusFbfxqd.Size = New System.Drawing.Size(0, 17)
        '
        'tlFbfxqd
        '
        Me.tlFbfxqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlFbfxqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn76, Me.TreeListColumn77, Me.TreeListColumn78, Me.TreeListColumn79, Me.TreeListColumn80, Me.TreeListColumn81, Me.TreeListColumn82})
        Me.tlFbfxqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlFbfxqd.Location = New System.Drawing.Point(-1, 3)
        Me.tlFbfxqd.Name = "tlFbfxqd"
        Me.tlFbfxqd.Size = New System.Drawing.Size(1236, 489)
        Me.tlFbfxqd.TabIndex = 3
        '
        'TreeListColumn76
        '
        Me.TreeListColumn76.Caption = "ID号"
        Me.TreeListColumn76.FieldName = "ID号"
        Me.TreeListColumn76.Name = "TreeListColumn76"
        Me.TreeListColumn76.OptionsColumn.AllowEdit = False
        Me.TreeListColumn76.OptionsColumn.AllowMove = False
        Me.TreeListColumn76.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn76.OptionsColumn.AllowSort = False
        Me.TreeListColumn76.OptionsColumn.FixedWidth = True
        Me.TreeListColumn76.OptionsColumn.ReadOnly = True
        Me.TreeListColumn76.Visible = True
        Me.TreeListColumn76.VisibleIndex = 0
        Me.TreeListColumn76.Width = 60
        '
        'TreeListColumn77
        '
        Me.TreeListColumn77.Caption = "名称"
        Me.TreeListColumn77.FieldName = "名称"
        Me.TreeListColumn77.Name = "TreeListColumn77"
        Me.TreeListColumn77.OptionsColumn.AllowEdit = False
        Me.TreeListColumn77.OptionsColumn.AllowMove = False
        Me.TreeListColumn77.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn77.OptionsColumn.AllowSort = False
        Me.TreeListColumn77.OptionsColumn.FixedWidth = True
        Me.TreeListColumn77.OptionsColumn.ReadOnly = True
        Me.TreeListColumn77.Visible = True
        Me.TreeListColumn77.VisibleIndex = 1
        Me.TreeListColumn77.Width = 200
        '
        'TreeListColumn78
        '
        Me.TreeListColumn78.Caption = "分区"
        Me.TreeListColumn78.FieldName = "分区"
        Me.TreeListColumn78.Name = "TreeListColumn78"
        Me.TreeListColumn78.OptionsColumn.AllowEdit = False
        Me.TreeListColumn78.OptionsColumn.AllowMove = False
        Me.TreeListColumn78.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn78.OptionsColumn.AllowSort = False
        Me.TreeListColumn78.OptionsColumn.FixedWidth = True
        Me.TreeListColumn78.OptionsColumn.ReadOnly = True
        Me.TreeListColumn78.Visible = True
        Me.TreeListColumn78.VisibleIndex = 2
        Me.TreeListColumn78.Width = 50
        '
        'TreeListColumn79
        '
        Me.TreeListColumn79.Caption = "分区名称"
        Me.TreeListColumn79.FieldName = "分区名称"
        Me.TreeListColumn79.Name = "TreeListColumn79"
        Me.TreeListColumn79.OptionsColumn.AllowEdit = False
        Me.TreeListColumn79.OptionsColumn.AllowMove = False
        Me.TreeListColumn79.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn79.OptionsColumn.AllowSort = False
        Me.TreeListColumn79.OptionsColumn.FixedWidth = True
        Me.TreeListColumn79.OptionsColumn.ReadOnly = True
        Me.TreeListColumn79.Visible = True
        Me.TreeListColumn79.VisibleIndex = 3
        Me.TreeListColumn79.Width = 100
        '
        'TreeListColumn80
        '
        Me.TreeListColumn80.Caption = "电气平面图号"
        Me.TreeListColumn80.FieldName = "电气平面图号"
        Me.TreeListColumn80.Name = "TreeListColumn80"
        Me.TreeListColumn80.OptionsColumn.AllowEdit = False
        Me.TreeListColumn80.OptionsColumn.AllowMove = False
        Me.TreeListColumn80.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn80.OptionsColumn.AllowSort = False
        Me.TreeListColumn80.OptionsColumn.ReadOnly = True
        Me.TreeListColumn80.Visible = True
        Me.TreeListColumn80.VisibleIndex = 4
        Me.TreeListColumn80.Width = 270
        '
        'TreeListColumn81
        '
        Me.TreeListColumn81.Caption = "TreeListColumn81"
        Me.TreeListColumn81.FieldName = "TreeListColumn81"
        Me.TreeListColumn81.Name = "TreeListColumn81"
        Me.TreeListColumn81.Width = 269
        '
        'TreeListColumn82
        '
        Me.TreeListColumn82.Caption = "TreeListColumn82"
        Me.TreeListColumn82.FieldName = "TreeListColumn82"
        Me.TreeListColumn82.Name = "TreeListColumn82"
        Me.TreeListColumn82.Width = 269
        '
        'FbQdDe
        '
        Me.FbQdDe.Controls.Add(Me.ssFbfxqdde)
        Me.FbQdDe.Controls.Add(Me.TreeFbDeFormual)
        Me.FbQdDe.Location = New System.Drawing.Point(4, 22)
        Me.FbQdDe.Name = "FbQdDe"
        Me.FbQdDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FbQdDe.Size = New System.Drawing.Size(1238, 520)
        Me.FbQdDe.TabIndex = 1
        Me.FbQdDe.Text = "清单定额信息表"
        Me.FbQdDe.UseVisualStyleBackColor = True
        '
        'ssFbfxqdde
        '
        Me.ssFbfxqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxqdde})
        Me.ssFbfxqdde.Location = New System.Drawing.Point(3, 495)
        Me.ssFbfxqdde.Name = "ssFbfxqdde"
        Me.ssFbfxqdde.Size = New System.Drawing.Size(1232, 22)
        Me.ssFbfxqdde.TabIndex = 7
        Me.ssFbfxqdde.Text = "StatusStrip1"
        '
        'tlStatusFbfxqdde
        '
        Me.tlStatusFbfxqdde.Name = "tlStatusFbfxqdde"
        Me.tlStatusFbfxqdde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeFbDeFormual
        '
        Me.TreeFbDeFormual.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn83, Me.TreeListColumn84, Me.TreeListColumn85, Me.TreeListColumn86, Me.TreeListColumn87, Me.TreeListColumn88, Me.TreeListColumn89})
        Me.TreeFbDeFormual.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeFbDeFormual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFbDeFormual.Location = New System.Drawing.Point(3, 3)
        Me.TreeFbDeFormual.Name = "TreeFbDeFormual"
        Me.TreeFbDeFormual.Size = New System.Drawing.Size(1232, 514)
        Me.TreeFbDeFormual.TabIndex = 4
        '
        'TreeListColumn83
        '
        Me.TreeListColumn83.Caption = "ID号"
        Me.TreeListColumn83.FieldName = "ID号"
        Me.TreeListColumn83.Name = "TreeListColumn83"
        Me.TreeListColumn83.OptionsColumn.AllowEdit = False
        Me.TreeListColumn83.OptionsColumn.AllowSort = False
        Me.TreeListColumn83.OptionsColumn.FixedWidth = True
        Me.TreeListColumn83.OptionsColumn.ReadOnly = True
        Me.TreeListColumn83.Visible = True
        Me.TreeListColumn83.VisibleIndex = 0
        Me.TreeListColumn83.Width = 60
        '
        'TreeListColumn84
        '
        Me.TreeListColumn84.Caption = "名称"
        Me.TreeListColumn84.FieldName = "名称"
        Me.TreeListColumn84.Name = "TreeListColumn84"
        Me.TreeListColumn84.OptionsColumn.AllowEdit = False
        Me.TreeListColumn84.OptionsColumn.AllowSort = False
        Me.TreeListColumn84.OptionsColumn.FixedWidth = True
        Me.TreeListColumn84.OptionsColumn.ReadOnly = True
        Me.TreeListColumn84.Visible = True
        Me.TreeListColumn84.VisibleIndex = 1
        Me.TreeListColumn84.Width = 200
        '
        'TreeListColumn85
        '
        Me.TreeListColumn85.Caption = "分区"
        Me.TreeListColumn85.FieldName = "分区"
        Me.TreeListColumn85.Name = "TreeListColumn85"
        Me.TreeListColumn85.OptionsColumn.AllowEdit = False
        Me.TreeListColumn85.OptionsColumn.AllowSort = False
        Me.TreeListColumn85.OptionsColumn.FixedWidth = True
        Me.TreeListColumn85.OptionsColumn.ReadOnly = True
        Me.TreeListColumn85.Visible = True
        Me.TreeListColumn85.VisibleIndex = 2
        Me.TreeListColumn85.Width = 50
        '
        'TreeListColumn86
        '
        Me.TreeListColumn86.Caption = "分区名称"
        Me.TreeListColumn86.FieldName = "分区名称"
        Me.TreeListColumn86.Name = "TreeListColumn86"
        Me.TreeListColumn86.OptionsColumn.AllowEdit = False
        Me.TreeListColumn86.OptionsColumn.AllowSort = False
        Me.TreeListColumn86.OptionsColumn.FixedWidth = True
        Me.TreeListColumn86.OptionsColumn.ReadOnly = True
        Me.TreeListColumn86.Visible = True
        Me.TreeListColumn86.VisibleIndex = 3
        Me.TreeListColumn86.Width = 100
        '
        'TreeListColumn87
        '
        Me.TreeListColumn87.Caption = "电气平面图号"
        Me.TreeListColumn87.FieldName = "电气平面图号"
        Me.TreeListColumn87.Name = "TreeListColumn87"
        Me.TreeListColumn87.OptionsColumn.AllowEdit = False
        Me.TreeListColumn87.OptionsColumn.AllowSort = False
        Me.TreeListColumn87.OptionsColumn.ReadOnly = True
        Me.TreeListColumn87.Visible = True
        Me.TreeListColumn87.VisibleIndex = 4
        '
        'TreeListColumn88
        '
        Me.TreeListColumn88.Caption = "TreeListColumn88"
        Me.TreeListColumn88.FieldName = "TreeListColumn88"
        Me.TreeListColumn88.Name = "TreeListColumn88"
        '
        'TreeListColumn89
        '
        Me.TreeListColumn89.Caption = "TreeListColumn89"
        Me.TreeListColumn89.FieldName = "TreeListColumn89"
        Me.TreeListColumn89.Name = "TreeListColumn89"
        '
        'FBdejj
        '
        Me.FBdejj.Controls.Add(Me.ssFbfxdejj)
        Me.FBdejj.Controls.Add(Me.TreeDEJJ)
        Me.FBdejj.Location = New System.Drawing.Point(4, 22)
        Me.FBdejj.Name = "FBdejj"
        Me.FBdejj.Size = New System.Drawing.Size(1238, 520)
        Me.FBdejj.TabIndex = 2
        Me.FBdejj.Text = "工程量结果"
        Me.FBdejj.UseVisualStyleBackColor = True
        '
        'ssFbfxdejj
        '
        Me.ssFbfxdejj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFbfxdejj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusFbfxdejj})
        Me.ssFbfxdejj.Location = New System.Drawing.Point(0, 498)
        Me.ssFbfxdejj.Name = "ssFbfxdejj"
        Me.ssFbfxdejj.Size = New System.Drawing.Size(1238, 22)
        Me.ssFbfxdejj.TabIndex = 8
        Me.ssFbfxdejj.Text = "StatusStrip1"
        '
        'tlStatusFbfxdejj
        '
        Me.tlStatusFbfxdejj.Name = "tlStatusFbfxdejj"
        Me.tlStatusFbfxdejj.Size = New System.Drawing.Size(0, 17)
        '
        'TreeDEJJ
        '
        Me.TreeDEJJ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn90, Me.TreeListColumn91, Me.TreeListColumn92, Me.TreeListColumn93, Me.TreeListColumn94, Me.TreeListColumn95, Me.TreeListColumn96})
        Me.TreeDEJJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeDEJJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeDEJJ.Location = New System.Drawing.Point(0, 0)
        Me.TreeDEJJ.Name = "TreeDEJJ"
        Me.TreeDEJJ.Size = New System.Drawing.Size(1238, 520)
        Me.TreeDEJJ.TabIndex = 4
        '
        'TreeListColumn90
        '
        Me.TreeListColumn90.Caption = "ID号"
        Me.TreeListColumn90.FieldName = "ID号"
        Me.TreeListColumn90.Name = "TreeListColumn90"
        Me.TreeListColumn90.OptionsColumn.AllowEdit = False
        Me.TreeListColumn90.OptionsColumn.AllowSort = False
        Me.TreeListColumn90.OptionsColumn.FixedWidth = True
        Me.TreeListColumn90.OptionsColumn.ReadOnly = True
        Me.TreeListColumn90.Visible = True
        Me.TreeListColumn90.VisibleIndex = 0
        Me.TreeListColumn90.Width = 60
        '
        'TreeListColumn91
        '
        Me.TreeListColumn91.Caption = "名称"
        Me.TreeListColumn91.FieldName = "名称"
        Me.TreeListColumn91.Name = "TreeListColumn91"
        Me.TreeListColumn91.OptionsColumn.AllowEdit = False
        Me.TreeListColumn91.OptionsColumn.AllowSort = False
        Me.TreeListColumn91.OptionsColumn.FixedWidth = True
        Me.TreeListColumn91.OptionsColumn.ReadOnly = True
        Me.TreeListColumn91.Visible = True
        Me.TreeListColumn91.VisibleIndex = 1
        Me.TreeListColumn91.Width = 200
        '
        'TreeListColumn92
        '
        Me.TreeListColumn92.Caption = "分区"
        Me.TreeListColumn92.FieldName = "分区"
        Me.TreeListColumn92.Name = "TreeListColumn92"
        Me.TreeListColumn92.OptionsColumn.AllowEdit = False
        Me.TreeListColumn92.OptionsColumn.AllowSort = False
        Me.TreeListColumn92.OptionsColumn.FixedWidth = True
        Me.TreeListColumn92.OptionsColumn.ReadOnly = True
        Me.TreeListColumn92.Visible = True
        Me.TreeListColumn92.VisibleIndex = 2
        Me.TreeListColumn92.Width = 50
        '
        'TreeListColumn93
        '
        Me.TreeListColumn93.Caption = "分区名称"
        Me.TreeListColumn93.FieldName = "分区名称"
        Me.TreeListColumn93.Name = "TreeListColumn93"
        Me.TreeListColumn93.OptionsColumn.AllowEdit = False
        Me.TreeListColumn93.OptionsColumn.AllowSort = False
        Me.TreeListColumn93.OptionsColumn.FixedWidth = True
        Me.TreeListColumn93.OptionsColumn.ReadOnly = True
        Me.TreeListColumn93.Visible = True
        Me.TreeListColumn93.VisibleIndex = 3
        Me.TreeListColumn93.Width = 100
        '
        'TreeListColumn94
        '
        Me.TreeListColumn94.Caption = "电气平面图号"
        Me.TreeListColumn94.FieldName = "电气平面图号"
        Me.TreeListColumn94.Name = "TreeListColumn94"
        Me.TreeListColumn94.OptionsColumn.AllowEdit = False
        Me.TreeListColumn94.OptionsColumn.AllowSort = False
        Me.TreeListColumn94.OptionsColumn.ReadOnly = True
        Me.TreeListColumn94.Visible = True
        Me.TreeListColumn94.VisibleIndex = 4
        '
        'TreeListColumn95
        '
        Me.TreeListColumn95.Caption = "TreeListColumn95"
        Me.TreeListColumn95.FieldName = "TreeListColumn95"
        Me.TreeListColumn95.Name = "TreeListColumn95"
        '
        'TreeListColumn96
        '
        Me.TreeListColumn96.Caption = "TreeListColumn96"
        Me.TreeListColumn96.FieldName = "TreeListColumn96"
        Me.TreeListColumn96.Name = "TreeListColumn96"
        '
        'Csqd
        '
        Me.Csqd.Controls.Add(Me.ssCsqd)
        Me.Csqd.Controls.Add(Me.tlCsqd)
        Me.Csqd.Location = New System.Drawing.Point(4, 22)
        Me.Csqd.Name = "Csqd"
        Me.Csqd.Size = New System.Drawing.Size(1238, 520)
        Me.Csqd.TabIndex = 3
        Me.Csqd.Text = "出图清单"
        Me.Csqd.UseVisualStyleBackColor = True
        '
        'ssCsqd
        '
        Me.ssCsqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqd})
        Me.ssCsqd.Location = New System.Drawing.Point(0, 498)
        Me.ssCsqd.Name = "ssCsqd"
        Me.ssCsqd.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsqd.TabIndex = 8
        Me.ssCsqd.Text = "StatusStrip1"
        '
        'tlStatusCsqd
        '
        Me.tlStatusCsqd.Name = "tlStatusCsqd"
        Me.tlStatusCsqd.Size = New System.Drawing.Size(0, 17)
        '
        'tlCsqd
        '
        Me.tlCsqd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlCsqd.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn136, Me.TreeListColumn137, Me.TreeListColumn138, Me.TreeListColumn139, Me.TreeListColumn140, Me.TreeListColumn141, Me.TreeListColumn142})
        Me.tlCsqd.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCsqd.Location = New System.Drawing.Point(3, 4)
        Me.tlCsqd.Name = "tlCsqd"
        Me.tlCsqd.Size = New System.Drawing.Size(1232, 516)
        Me.tlCsqd.TabIndex = 4
        '
        'TreeListColumn136
        '
        Me.TreeListColumn136.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn136.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn136.Caption = "ID号"
        Me.TreeListColumn136.FieldName = "ID号"
        Me.TreeListColumn136.MinWidth = 16
        Me.TreeListColumn136.Name = "TreeListColumn136"
        Me.TreeListColumn136.OptionsColumn.AllowEdit = False
        Me.TreeListColumn136.OptionsColumn.AllowMove = False
        Me.TreeListColumn136.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn136.OptionsColumn.AllowSort = False
        Me.TreeListColumn136.OptionsColumn.FixedWidth = True
        Me.TreeListColumn136.OptionsColumn.ReadOnly = True
        Me.TreeListColumn136.Visible = True
        Me.TreeListColumn136.VisibleIndex = 0
        Me.TreeListColumn136.Width = 60
        '
        'TreeListColumn137
        '
        Me.TreeListColumn137.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn137.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn137.Caption = "名称"
        Me.TreeListColumn137.FieldName = "名称"
        Me.TreeListColumn137.Name = "TreeListColumn137"
        Me.TreeListColumn137.OptionsColumn.AllowEdit = False
        Me.TreeListColumn137.OptionsColumn.AllowMove = False
        Me.TreeListColumn137.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn137.OptionsColumn.AllowSort = False
        Me.TreeListColumn137.OptionsColumn.FixedWidth = True
        Me.TreeListColumn137.OptionsColumn.ReadOnly = True
        Me.TreeListColumn137.Visible = True
        Me.TreeListColumn137.VisibleIndex = 1
        Me.TreeListColumn137.Width = 200
        '
        'TreeListColumn138
        '
        Me.TreeListColumn138.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn138.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn138.Caption = "分区"
        Me.TreeListColumn138.FieldName = "分区"
        Me.TreeListColumn138.Name = "TreeListColumn138"
        Me.TreeListColumn138.OptionsColumn.AllowEdit = False
        Me.TreeListColumn138.OptionsColumn.AllowMove = False
        Me.TreeListColumn138.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn138.OptionsColumn.AllowSort = False
        Me.TreeListColumn138.OptionsColumn.FixedWidth = True
        Me.TreeListColumn138.OptionsColumn.ReadOnly = True
        Me.TreeListColumn138.Visible = True
        Me.TreeListColumn138.VisibleIndex = 2
        Me.TreeListColumn138.Width = 50
        '
        'TreeListColumn139
        '
        Me.TreeListColumn139.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn139.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn139.Caption = "分区名称"
        Me.TreeListColumn139.FieldName = "分区名称"
        Me.TreeListColumn139.Name = "TreeListColumn139"
        Me.TreeListColumn139.OptionsColumn.AllowEdit = False
        Me.TreeListColumn139.OptionsColumn.AllowMove = False
        Me.TreeListColumn139.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn139.OptionsColumn.AllowSort = False
        Me.TreeListColumn139.OptionsColumn.FixedWidth = True
        Me.TreeListColumn139.OptionsColumn.ReadOnly = True
        Me.TreeListColumn139.Visible = True
        Me.TreeListColumn139.VisibleIndex = 3
        Me.TreeListColumn139.Width = 100
        '
        'TreeListColumn140
        '
        Me.TreeListColumn140.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn140.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn140.Caption = "电气平面图号"
        Me.TreeListColumn140.FieldName = "电气平面图号"
        Me.TreeListColumn140.Name = "TreeListColumn140"
        Me.TreeListColumn140.OptionsColumn.AllowEdit = False
        Me.TreeListColumn140.OptionsColumn.AllowMove = False
        Me.TreeListColumn140.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn140.OptionsColumn.AllowSort = False
        Me.TreeListColumn140.OptionsColumn.ReadOnly = True
        Me.TreeListColumn140.Visible = True
        Me.TreeListColumn140.VisibleIndex = 4
        '
        'TreeListColumn141
        '
        Me.TreeListColumn141.Caption = "所在图形"
        Me.TreeListColumn141.FieldName = "所在图形"
        Me.TreeListColumn141.Name = "TreeListColumn141"
        Me.TreeListColumn141.OptionsColumn.AllowMove = False
        Me.TreeListColumn141.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn142
        '
        Me.TreeListColumn142.Caption = "平面布置？"
        Me.TreeListColumn142.FieldName = "平面布置？"
        Me.TreeListColumn142.Name = "TreeListColumn142"
        Me.TreeListColumn142.OptionsColumn.AllowMove = False
        Me.TreeListColumn142.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'Csqdde
        '
        Me.Csqdde.Controls.Add(Me.ssCsqdde)
        Me.Csqdde.Controls.Add(Me.TreeCSqdde)
        Me.Csqdde.Location = New System.Drawing.Point(4, 22)
        Me.Csqdde.Name = "Csqdde"
        Me.Csqdde.Size = New System.Drawing.Size(1238, 520)
        Me.Csqdde.TabIndex = 4
        Me.Csqdde.Text = "出图清单定额表"
        Me.Csqdde.UseVisualStyleBackColor = True
        '
        'ssCsqdde
        '
        Me.ssCsqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqdde})
        Me.ssCsqdde.Location = New System.Drawing.Point(0, 498)
        Me.ssCsqdde.Name = "ssCsqdde"
        Me.ssCsqdde.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsqdde.TabIndex = 8
        Me.ssCsqdde.Text = "StatusStrip1"
        '
        'tlStatusCsqdde
        '
        Me.tlStatusCsqdde.Name = "tlStatusCsqdde"
        Me.tlStatusCsqdde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeCSqdde
        '
        Me.TreeCSqdde.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn143, Me.TreeListColumn144, Me.TreeListColumn145, Me.TreeListColumn146, Me.TreeListColumn147, Me.TreeListColumn148, Me.TreeListColumn149})
        Me.TreeCSqdde.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSqdde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSqdde.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSqdde.Name = "TreeCSqdde"
        Me.TreeCSqdde.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSqdde.TabIndex = 5
        '
        'TreeListColumn143
        '
        Me.TreeListColumn143.Caption = "ID号"
        Me.TreeListColumn143.FieldName = "ID号"
        Me.TreeListColumn143.MinWidth = 16
        Me.TreeListColumn143.Name = "TreeListColumn143"
        Me.TreeListColumn143.OptionsColumn.AllowEdit = False
        Me.TreeListColumn143.OptionsColumn.AllowSort = False
        Me.TreeListColumn143.OptionsColumn.FixedWidth = True
        Me.TreeListColumn143.OptionsColumn.ReadOnly = True
        Me.TreeListColumn143.Visible = True
        Me.TreeListColumn143.VisibleIndex = 0
        Me.TreeListColumn143.Width = 50
        '
        'TreeListColumn144
        '
        Me.TreeListColumn144.Caption = "名称"
        Me.TreeListColumn144.FieldName = "名称"
        Me.TreeListColumn144.Name = "TreeListColumn144"
        Me.TreeListColumn144.OptionsColumn.AllowEdit = False
        Me.TreeListColumn144.OptionsColumn.AllowSort = False
        Me.TreeListColumn144.OptionsColumn.FixedWidth = True
        Me.TreeListColumn144.OptionsColumn.ReadOnly = True
        Me.TreeListColumn144.Visible = True
        Me.TreeListColumn144.VisibleIndex = 1
        Me.TreeListColumn144.Width = 200
        '
        'TreeListColumn145
        '
        Me.TreeListColumn145.Caption = "分区"
        Me.TreeListColumn145.FieldName = "分区"
        Me.TreeListColumn145.Name = "TreeListColumn145"
        Me.TreeListColumn145.OptionsColumn.AllowEdit = False
        Me.TreeListColumn145.OptionsColumn.AllowSort = False
        Me.TreeListColumn145.OptionsColumn.FixedWidth = True
        Me.TreeListColumn145.OptionsColumn.ReadOnly = True
        Me.TreeListColumn145.Visible = True
        Me.TreeListColumn145.VisibleIndex = 2
        Me.TreeListColumn145.Width = 50
        '
        'TreeListColumn146
        '
        Me.TreeListColumn146.Caption = "分区名称"
        Me.TreeListColumn146.FieldName = "分区名称"
        Me.TreeListColumn146.Name = "TreeListColumn146"
        Me.TreeListColumn146.OptionsColumn.AllowEdit = False
        Me.TreeListColumn146.OptionsColumn.AllowSort = False
        Me.TreeListColumn146.OptionsColumn.FixedWidth = True
        Me.TreeListColumn146.OptionsColumn.ReadOnly = True
        Me.TreeListColumn146.Visible = True
        Me.TreeListColumn146.VisibleIndex = 3
        Me.TreeListColumn146.Width = 100
        '
        'TreeListColumn147
        '
        Me.TreeListColumn147.Caption = "电气平面图号"
        Me.TreeListColumn147.FieldName = "电气平面图号"
        Me.TreeListColumn147.Name = "TreeListColumn147"
        Me.TreeListColumn147.OptionsColumn.AllowEdit = False
        Me.TreeListColumn147.OptionsColumn.AllowSort = False
        Me.TreeListColumn147.OptionsColumn.ReadOnly = True
        Me.TreeListColumn147.Visible = True
        Me.TreeListColumn147.VisibleIndex = 4
        '
        'TreeListColumn148
        '
        Me.TreeListColumn148.Caption = "所在图形"
        Me.TreeListColumn148.FieldName = "所在图形"
        Me.TreeListColumn148.Name = "TreeListColumn148"
        '
        'TreeListColumn149
        '
        Me.TreeListColumn149.Caption = "平面布置？"
        Me.TreeListColumn149.FieldName = "平面布置？"
        Me.TreeListColumn149.Name = "TreeListColumn149"
        '
        'Csdejj
        '
        Me.Csdejj.Controls.Add(Me.ssCsdejj)
        Me.Csdejj.Controls.Add(Me.TreeCSJJ)
        Me.Csdejj.Location = New System.Drawing.Point(4, 22)
        Me.Csdejj.Name = "Csdejj"
        Me.Csdejj.Size = New System.Drawing.Size(1238, 520)
        Me.Csdejj.TabIndex = 5
        Me.Csdejj.Text = "出图工程量结果"
        Me.Csdejj.UseVisualStyleBackColor = True
        '
        'ssCsdejj
        '
        Me.ssCsdejj.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsdejj.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsdejj})
        Me.ssCsdejj.Location = New System.Drawing.Point(0, 498)
        Me.ssCsdejj.Name = "ssCsdejj"
        Me.ssCsdejj.Size = New System.Drawing.Size(1238, 22)
        Me.ssCsdejj.TabIndex = 8
        Me.ssCsdejj.Text = "StatusStrip1"
        '
        'tlStatusCsdejj
        '
        Me.tlStatusCsdejj.Name = "tlStatusCsdejj"
        Me.tlStatusCsdejj.Size = New System.Drawing.Size(0, 17)
        '
        'TreeCSJJ
        '
        Me.TreeCSJJ.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn150, Me.TreeListColumn151, Me.TreeListColumn152, Me.TreeListColumn153, Me.TreeListColumn154, Me.TreeListColumn155, Me.TreeListColumn156})
        Me.TreeCSJJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSJJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSJJ.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSJJ.Name = "TreeCSJJ"
        Me.TreeCSJJ.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSJJ.TabIndex = 5
        '
        'TreeListColumn150
        '
        Me.TreeListColumn150.Caption = "ID号"
        Me.TreeListColumn150.FieldName = "ID号"
        Me.TreeListColumn150.MinWidth = 16
        Me.TreeListColumn150.Name = "TreeListColumn150"
        Me.TreeListColumn150.OptionsColumn.AllowEdit = False
        Me.TreeListColumn150.OptionsColumn.AllowSort = False
        Me.TreeListColumn150.OptionsColumn.FixedWidth = True
        Me.TreeListColumn150.OptionsColumn.ReadOnly = True
        Me.TreeListColumn150.Visible = True
        Me.TreeListColumn150.VisibleIndex = 0
        Me.TreeListColumn150.Width = 60
        '
        'TreeListColumn151
        '
        Me.TreeListColumn151.Caption = "名称"
        Me.TreeListColumn151.FieldName = "名称"
        Me.TreeListColumn151.Name = "TreeListColumn151"
        Me.TreeListColumn151.OptionsColumn.AllowEdit = False
        Me.TreeListColumn151.OptionsColumn.AllowSort = False
        Me.TreeListColumn151.OptionsColumn.FixedWidth = True
        Me.TreeListColumn151.OptionsColumn.ReadOnly = True
        Me.TreeListColumn151.Visible = True
        Me.TreeListColumn151.VisibleIndex = 1
        Me.TreeListColumn151.Width = 200
        '
        'TreeListColumn152
        '
        Me.TreeListColumn152.Caption = "分区"
        Me.TreeListColumn152.FieldName = "分区"
        Me.TreeListColumn152.Name = "TreeListColumn152"
        Me.TreeListColumn152.OptionsColumn.AllowEdit = False
        Me.TreeListColumn152.OptionsColumn.AllowSort = False
        Me.TreeListColumn152.OptionsColumn.FixedWidth = True
        Me.TreeListColumn152.OptionsColumn.ReadOnly = True
        Me.TreeListColumn152.Visible = True
        Me.TreeListColumn152.VisibleIndex = 2
        Me.TreeListColumn152.Width = 50
        '
        'TreeListColumn153
        '
        Me.TreeListColumn153.Caption = "分区名称"
        Me.TreeListColumn153.FieldName = "分区名称"
        Me.TreeListColumn153.Name = "TreeListColumn153"
        Me.TreeListColumn153.OptionsColumn.AllowEdit = False
        Me.TreeListColumn153.OptionsColumn.AllowSort = False
        Me.TreeListColumn153.OptionsColumn.FixedWidth = True
        Me.TreeListColumn153.OptionsColumn.ReadOnly = True
        Me.TreeListColumn153.Visible = True
        Me.TreeListColumn153.VisibleIndex = 3
        '
        'TreeListColumn154
        '
        Me.TreeListColumn154.Caption = "电气平面图号"
        Me.TreeListColumn154.FieldName = "电气平面图号"
        Me.TreeListColumn154.Name = "TreeListColumn154"
        Me.TreeListColumn154.OptionsColumn.AllowEdit = False
        Me.TreeListColumn154.OptionsColumn.AllowSort = False
        Me.TreeListColumn154.OptionsColumn.ReadOnly = True
        Me.TreeListColumn154.Visible = True

    End Sub


End Class
