Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Me.TreeListColumn98.OptionsColumn.AllowMove = False
        Me.TreeListColumn98.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'FBNoDe
        '
        Me.FBNoDe.Controls.Add(Me.ssGclqdde)
        Me.FBNoDe.Controls.Add(Me.TreeQdDeResult)
        Me.FBNoDe.Location = New System.Drawing.Point(4, 22)
        Me.FBNoDe.Name = "FBNoDe"
        Me.FBNoDe.Padding = New System.Windows.Forms.Padding(3)
        Me.FBNoDe.Size = New System.Drawing.Size(1238, 520)
        Me.FBNoDe.TabIndex = 1
        Me.FBNoDe.Text = "分部无单元工程划分"
        Me.FBNoDe.UseVisualStyleBackColor = True
        '
        'ssGclqdde
        '
        Me.ssGclqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclqdde})
        Me.ssGclqdde.Location = New System.Drawing.Point(3, 495)
        Me.ssGclqdde.Name = "ssGclqdde"
        Me.ssGclqdde.Size = New System.Drawing.Size(1232, 22)
        Me.ssGclqdde.TabIndex = 8
        Me.ssGclqdde.Text = "None"
        '
        'tlStatusGclqdde
        '
        Me.tlStatusGclqdde.Name = "tlStatusGclqdde"
        Me.tlStatusGclqdde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeQdDeResult
        '
        Me.TreeQdDeResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn34, Me.TreeListColumn35, Me.TreeListColumn36, Me.TreeListColumn114, Me.TreeListColumn37, Me.TreeListColumn38, Me.TreeListColumn99, Me.TreeListColumn100, Me.TreeListColumn133, Me.TreeListColumn134})
        Me.TreeQdDeResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeQdDeResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeQdDeResult.Location = New System.Drawing.Point(3, 3)
        Me.TreeQdDeResult.Name = "TreeQdDeResult"
        Me.TreeQdDeResult.Size = New System.Drawing.Size(1232, 514)
        Me.TreeQdDeResult.TabIndex = 5
        '
        'TreeListColumn34
        '
        Me.TreeListColumn34.Caption = "序号"
        Me.TreeListColumn34.FieldName = "序号"
        Me.TreeListColumn34.Name = "TreeListColumn34"
        Me.TreeListColumn34.OptionsColumn.AllowEdit = False
        Me.TreeListColumn34.OptionsColumn.AllowSort = False
        Me.TreeListColumn34.OptionsColumn.FixedWidth = True
        Me.TreeListColumn34.OptionsColumn.ReadOnly = True
        Me.TreeListColumn34.Visible = True
        Me.TreeListColumn34.VisibleIndex = 0
        Me.TreeListColumn34.Width = 60
        '
        'TreeListColumn35
        '
        Me.TreeListColumn35.Caption = "分部编号"
        Me.TreeListColumn35.FieldName = "分部编号"
        Me.TreeListColumn35.Name = "TreeListColumn35"
        Me.TreeListColumn35.OptionsColumn.AllowEdit = False
        Me.TreeListColumn35.OptionsColumn.AllowSort = False
        Me.TreeListColumn35.OptionsColumn.FixedWidth = True
        Me.TreeListColumn35.OptionsColumn.ReadOnly = True
        Me.TreeListColumn35.Visible = True
        Me.TreeListColumn35.VisibleIndex = 1
        Me.TreeListColumn35.Width = 150
        '
        'TreeListColumn36
        '
        Me.TreeListColumn36.Caption = "分部名称"
        Me.TreeListColumn36.FieldName = "分部名称"
        Me.TreeListColumn36.Name = "TreeListColumn36"
        Me.TreeListColumn36.OptionsColumn.AllowEdit = False
        Me.TreeListColumn36.OptionsColumn.AllowSort = False
        Me.TreeListColumn36.OptionsColumn.FixedWidth = True
        Me.TreeListColumn36.OptionsColumn.ReadOnly = True
        Me.TreeListColumn36.Visible = True
        Me.TreeListColumn36.VisibleIndex = 2
        Me.TreeListColumn36.Width = 150
        '
        'TreeListColumn114
        '
        Me.TreeListColumn114.Caption = "合同工程完工清单"
        Me.TreeListColumn114.FieldName = "合同工程完工清单"
        Me.TreeListColumn114.Name = "TreeListColumn114"
        Me.TreeListColumn114.OptionsColumn.AllowEdit = False
        Me.TreeListColumn114.OptionsColumn.AllowSort = False
        Me.TreeListColumn114.OptionsColumn.FixedWidth = True
        Me.TreeListColumn114.OptionsColumn.ReadOnly = True
        Me.TreeListColumn114.Visible = True
        Me.TreeListColumn114.VisibleIndex = 3
        Me.TreeListColumn114.Width = 546
        '
        'TreeListColumn37
        '
        Me.TreeListColumn37.Caption = "起点桩号"
        Me.TreeListColumn37.FieldName = "起点桩号"
        Me.TreeListColumn37.Name = "TreeListColumn37"
        Me.TreeListColumn37.OptionsColumn.AllowEdit = False
        Me.TreeListColumn37.OptionsColumn.AllowSort = False
        Me.TreeListColumn37.OptionsColumn.FixedWidth = True
        Me.TreeListColumn37.OptionsColumn.ReadOnly = True
        Me.TreeListColumn37.Visible = True
        Me.TreeListColumn37.VisibleIndex = 4
        Me.TreeListColumn37.Width = 93
        '
        'TreeListColumn38
        '
        Me.TreeListColumn38.Caption = "完成工程量"
        Me.TreeListColumn38.FieldName = "完成工程量"
        Me.TreeListColumn38.Name = "TreeListColumn38"
        Me.TreeListColumn38.OptionsColumn.AllowEdit = False
        Me.TreeListColumn38.OptionsColumn.AllowSort = False
        Me.TreeListColumn38.OptionsColumn.ReadOnly = True
        Me.TreeListColumn38.Visible = True
        Me.TreeListColumn38.VisibleIndex = 5
        Me.TreeListColumn38.Width = 163
        '
        'TreeListColumn99
        '
        Me.TreeListColumn99.Caption = "TreeListColumn99"
        Me.TreeListColumn99.FieldName = "TreeListColumn99"
        Me.TreeListColumn99.Name = "TreeListColumn99"
        '
        'TreeListColumn100
        '
        Me.TreeListColumn100.Caption = "TreeListColumn100"
        Me.TreeListColumn100.FieldName = "TreeListColumn100"
        Me.TreeListColumn100.Name = "TreeListColumn100"
        '
        'TreeListColumn133
        '
        Me.TreeListColumn133.Caption = "合同工程完工图号"
        Me.TreeListColumn133.FieldName = "合同工程完工图号"
        Me.TreeListColumn133.Name = "TreeListColumn133"
        Me.TreeListColumn133.OptionsColumn.AllowEdit = False
        Me.TreeListColumn133.OptionsColumn.AllowMove = False
        Me.TreeListColumn133.OptionsColumn.AllowSort = False
        Me.TreeListColumn133.OptionsColumn.ReadOnly = True
        Me.TreeListColumn133.Width = 162
        '
        'TreeListColumn134
        '
        Me.TreeListColumn134.Caption = "验收表号"
        Me.TreeListColumn134.FieldName = "验收表号"
        Me.TreeListColumn134.Name = "TreeListColumn134"
        Me.TreeListColumn134.OptionsColumn.AllowEdit = False
        Me.TreeListColumn134.OptionsColumn.AllowMove = False
        Me.TreeListColumn134.OptionsColumn.AllowSort = False
        Me.TreeListColumn134.OptionsColumn.ReadOnly = True
        Me.TreeListColumn134.Width = 162
        '
        'CSNoDe
        '
        Me.CSNoDe.Controls.Add(Me.ssGclcsqd)
        Me.CSNoDe.Controls.Add(Me.TreeCSQdResult)
        Me.CSNoDe.Location = New System.Drawing.Point(4, 22)
        Me.CSNoDe.Name = "CSNoDe"
        Me.CSNoDe.Size = New System.Drawing.Size(1238, 520)
        Me.CSNoDe.TabIndex = 2
        Me.CSNoDe.Text = "测时无单元工程划分"
        Me.CSNoDe.UseVisualStyleBackColor = True
        '
        'ssGclcsqd
        '
        Me.ssGclcsqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsqd})
        Me.ssGclcsqd.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsqd.Name = "ssGclcsqd"
        Me.ssGclcsqd.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsqd.TabIndex = 8
        Me.ssGclcsqd.Text = "None"
        '
        'tlStatusGclcsqd
        '
        Me.tlStatusGclcsqd.Name = "tlStatusGclcsqd"
        Me.tlStatusGclcsqd.Size = New System.Drawing.Size(0, 17)
        '
        'TreeCSQdResult
        '
        Me.TreeCSQdResult.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn29, Me.TreeListColumn30, Me.TreeListColumn31, Me.TreeListColumn115, Me.TreeListColumn32, Me.TreeListColumn33, Me.TreeListColumn101, Me.TreeListColumn102})
        Me.TreeCSQdResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSQdResult.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSQdResult.Name = "TreeCSQdResult"
        Me.TreeCSQdResult.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSQdResult.TabIndex = 4
        '
        'TreeListColumn29
        '
        Me.TreeListColumn29.Caption = "序号"
        Me.TreeListColumn29.FieldName = "序号"
        Me.TreeListColumn29.Name = "TreeListColumn29"
        Me.TreeListColumn29.OptionsColumn.AllowEdit = False
        Me.TreeListColumn29.OptionsColumn.AllowSort = False
        Me.TreeListColumn29.OptionsColumn.FixedWidth = True
        Me.TreeListColumn29.OptionsColumn.ReadOnly = True
        Me.TreeListColumn29.Visible = True
        Me.TreeListColumn29.VisibleIndex = 0
        Me.TreeListColumn29.Width = 60
        '
        'TreeListColumn30
        '
        Me.TreeListColumn30.Caption = "分部编号"
        Me.TreeListColumn30.FieldName = "分部编号"
        Me.TreeListColumn30.Name = "TreeListColumn30"
        Me.TreeListColumn30.OptionsColumn.AllowEdit = False
        Me.TreeListColumn30.OptionsColumn.AllowSort = False
        Me.TreeListColumn30.OptionsColumn.FixedWidth = True
        Me.TreeListColumn30.OptionsColumn.ReadOnly = True
        Me.TreeListColumn30.Visible = True
        Me.TreeListColumn30.VisibleIndex = 1
        Me.TreeListColumn30.Width = 150
        '
        'TreeListColumn31
        '
        Me.TreeListColumn31.Caption = "分部名称"
        Me.TreeListColumn31.FieldName = "分部名称"
        Me.TreeListColumn31.Name = "TreeListColumn31"
        Me.TreeListColumn31.OptionsColumn.AllowEdit = False
        Me.TreeListColumn31.OptionsColumn.AllowSort = False
        Me.TreeListColumn31.OptionsColumn.FixedWidth = True
        Me.TreeListColumn31.OptionsColumn.ReadOnly = True
        Me.TreeListColumn31.Visible = True
        Me.TreeListColumn31.VisibleIndex = 2
        Me.TreeListColumn31.Width = 150
        '
        'TreeListColumn115
        '
        Me.TreeListColumn115.Caption = "合同工程完工清单"
        Me.TreeListColumn115.FieldName = "合同工程完工清单"
        Me.TreeListColumn115.Name = "TreeListColumn115"
        Me.TreeListColumn115.OptionsColumn.AllowEdit = False
        Me.TreeListColumn115.OptionsColumn.AllowSort = False
        Me.TreeListColumn115.OptionsColumn.FixedWidth = True
        Me.TreeListColumn115.OptionsColumn.ReadOnly = True
        Me.TreeListColumn115.Visible = True
        Me.TreeListColumn115.VisibleIndex = 3
        Me.TreeListColumn115.Width = 150
        '
        'TreeListColumn32
        '
        Me.TreeListColumn32.Caption = "起点桩号"
        Me.TreeListColumn32.FieldName = "起点桩号"
        Me.TreeListColumn32.Name = "TreeListColumn32"
        Me.TreeListColumn32.OptionsColumn.AllowEdit = False
        Me.TreeListColumn32.OptionsColumn.AllowSort = False
        Me.TreeListColumn32.OptionsColumn.FixedWidth = True
        Me.TreeListColumn32.OptionsColumn.ReadOnly = True
        Me.TreeListColumn32.Visible = True
        Me.TreeListColumn32.VisibleIndex = 4
        Me.TreeListColumn32.Width = 50
        '
        'TreeListColumn33
        '
        Me.TreeListColumn33.Caption = "完成工程量"
        Me.TreeListColumn33.FieldName = "完成工程量"
        Me.TreeListColumn33.Name = "TreeListColumn33"
        Me.TreeListColumn33.OptionsColumn.AllowEdit = False
        Me.TreeListColumn33.OptionsColumn.AllowSort = False
        Me.TreeListColumn33.OptionsColumn.ReadOnly = True
        Me.TreeListColumn33.Visible = True
        Me.TreeListColumn33.VisibleIndex = 5
        '
        'TreeListColumn101
        '
        Me.TreeListColumn101.Caption = "TreeListColumn101"
        Me.TreeListColumn101.FieldName = "TreeListColumn101"
        Me.TreeListColumn101.Name = "TreeListColumn101"
        '
        'TreeListColumn102
        '
        Me.TreeListColumn102.Caption = "TreeListColumn102"
        Me.TreeListColumn102.FieldName = "TreeListColumn102"
        Me.TreeListColumn102.Name = "TreeListColumn102"
        '
        'CSHaveDe
        '
        Me.CSHaveDe.Controls.Add(Me.ssGclcsqdde)
        Me.CSHaveDe.Controls.Add(Me.TreeCSQdDeResults)
        Me.CSHaveDe.Location = New System.Drawing.Point(4, 22)
        Me.CSHaveDe.Name = "CSHaveDe"
        Me.CSHaveDe.Size = New System.Drawing.Size(1238, 520)
        Me.CSHaveDe.TabIndex = 3
        Me.CSHaveDe.Text = "测时有单元工程划分"
        Me.CSHaveDe.UseVisualStyleBackColor = True
        '
        'ssGclcsqdde
        '
        Me.ssGclcsqdde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsqdde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsqdde})
        Me.ssGclcsqdde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsqdde.Name = "ssGclcsqdde"
        Me.ssGclcsqdde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsqdde.TabIndex = 8
        Me.ssGclcsqdde.Text = "None"
        '
        'tlStatusGclcsqdde
        '
        Me.tlStatusGclcsqdde.Name = "tlStatusGclcsqdde"
        Me.tlStatusGclcsqdde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeCSQdDeResults
        '
        Me.TreeCSQdDeResults.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn44, Me.TreeListColumn45, Me.TreeListColumn46, Me.TreeListColumn116, Me.TreeListColumn47, Me.TreeListColumn48, Me.TreeListColumn103, Me.TreeListColumn104, Me.TreeListColumn117, Me.TreeListColumn135})
        Me.TreeCSQdDeResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeCSQdDeResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSQdDeResults.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSQdDeResults.Name = "TreeCSQdDeResults"
        Me.TreeCSQdDeResults.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSQdDeResults.TabIndex = 5
        '
        'TreeListColumn44
        '
        Me.TreeListColumn44.Caption = "序号"
        Me.TreeListColumn44.FieldName = "序号"
        Me.TreeListColumn44.Name = "TreeListColumn44"
        Me.TreeListColumn44.OptionsColumn.AllowEdit = False
        Me.TreeListColumn44.OptionsColumn.AllowSort = False
        Me.TreeListColumn44.OptionsColumn.FixedWidth = True
        Me.TreeListColumn44.OptionsColumn.ReadOnly = True
        Me.TreeListColumn44.Visible = True
        Me.TreeListColumn44.VisibleIndex = 0
        Me.TreeListColumn44.Width = 60
        '
        'TreeListColumn45
        '
        Me.TreeListColumn45.Caption = "分部编号"
        Me.TreeListColumn45.FieldName = "分部编号"
        Me.TreeListColumn45.Name = "TreeListColumn45"
        Me.TreeListColumn45.OptionsColumn.AllowEdit = False
        Me.TreeListColumn45.OptionsColumn.AllowSort = False
        Me.TreeListColumn45.OptionsColumn.FixedWidth = True
        Me.TreeListColumn45.OptionsColumn.ReadOnly = True
        Me.TreeListColumn45.Visible = True
        Me.TreeListColumn45.VisibleIndex = 1
        Me.TreeListColumn45.Width = 150
        '
        'TreeListColumn46
        '
        Me.TreeListColumn46.Caption = "分部名称"
        Me.TreeListColumn46.FieldName = "分部名称"
        Me.TreeListColumn46.Name = "TreeListColumn46"
        Me.TreeListColumn46.OptionsColumn.AllowEdit = False
        Me.TreeListColumn46.OptionsColumn.AllowSort = False
        Me.TreeListColumn46.OptionsColumn.FixedWidth = True
        Me.TreeListColumn46.OptionsColumn.ReadOnly = True
        Me.TreeListColumn46.Visible = True
        Me.TreeListColumn46.VisibleIndex = 2
        Me.TreeListColumn46.Width = 197
        '
        'TreeListColumn116
        '
        Me.TreeListColumn116.Caption = "合同工程完工清单"
        Me.TreeListColumn116.FieldName = "合同工程完工清单"
        Me.TreeListColumn116.Name = "TreeListColumn116"
        Me.TreeListColumn116.OptionsColumn.AllowEdit = False
        Me.TreeListColumn116.OptionsColumn.AllowSort = False
        Me.TreeListColumn116.OptionsColumn.FixedWidth = True
        Me.TreeListColumn116.OptionsColumn.ReadOnly = True
        Me.TreeListColumn116.Visible = True
        Me.TreeListColumn116.VisibleIndex = 3
        Me.TreeListColumn116.Width = 431
        '
        'TreeListColumn47
        '
        Me.TreeListColumn47.Caption = "起点桩号"
        Me.TreeListColumn47.FieldName = "起点桩号"
        Me.TreeListColumn47.Name = "TreeListColumn47"
        Me.TreeListColumn47.OptionsColumn.AllowEdit = False
        Me.TreeListColumn47.OptionsColumn.AllowSort = False
        Me.TreeListColumn47.OptionsColumn.FixedWidth = True
        Me.TreeListColumn47.OptionsColumn.ReadOnly = True
        Me.TreeListColumn47.Visible = True
        Me.TreeListColumn47.VisibleIndex = 4
        Me.TreeListColumn47.Width = 123
        '
        'TreeListColumn48
        '
        Me.TreeListColumn48.Caption = "完成工程量"
        Me.TreeListColumn48.FieldName = "完成工程量"
        Me.TreeListColumn48.Name = "TreeListColumn48"
        Me.TreeListColumn48.OptionsColumn.AllowEdit = False
        Me.TreeListColumn48.OptionsColumn.AllowSort = False
        Me.TreeListColumn48.OptionsColumn.ReadOnly = True
        Me.TreeListColumn48.Visible = True
        Me.TreeListColumn48.VisibleIndex = 5
        Me.TreeListColumn48.Width = 178
        '
        'TreeListColumn103
        '
        Me.TreeListColumn103.Caption = "TreeListColumn103"
        Me.TreeListColumn103.FieldName = "TreeListColumn103"
        Me.TreeListColumn103.Name = "TreeListColumn103"
        '
        'TreeListColumn104
        '
        Me.TreeListColumn104.Caption = "TreeListColumn104"
        Me.TreeListColumn104.FieldName = "TreeListColumn104"
        Me.TreeListColumn104.Name = "TreeListColumn104"
        '
        'TreeListColumn117
        '
        Me.TreeListColumn117.Caption = "合同工程完工图号"
        Me.TreeListColumn117.FieldName = "合同工程完工图号"
        Me.TreeListColumn117.Name = "TreeListColumn117"
        Me.TreeListColumn117.OptionsColumn.AllowEdit = False
        Me.TreeListColumn117.OptionsColumn.AllowMove = False
        Me.TreeListColumn117.OptionsColumn.AllowSort = False
        Me.TreeListColumn117.OptionsColumn.ReadOnly = True
        Me.TreeListColumn117.Width = 177
        '
        'TreeListColumn135
        '
        Me.TreeListColumn135.Caption = "验收表号"
        Me.TreeListColumn135.FieldName = "验收表号"
        Me.TreeListColumn135.Name = "TreeListColumn135"
        Me.TreeListColumn135.OptionsColumn.AllowEdit = False
        Me.TreeListColumn135.OptionsColumn.AllowMove = False
        Me.TreeListColumn135.OptionsColumn.AllowSort = False
        Me.TreeListColumn135.OptionsColumn.ReadOnly = True
        Me.TreeListColumn135.Width = 176
        '
        'DEResult
        '
        Me.DEResult.Controls.Add(Me.ssGclfbde)
        Me.DEResult.Controls.Add(Me.TreeFBde)
        Me.DEResult.Location = New System.Drawing.Point(4, 22)
        Me.DEResult.Name = "DEResult"
        Me.DEResult.Size = New System.Drawing.Size(1238, 520)
        Me.DEResult.TabIndex = 4
        Me.DEResult.Text = "单元工程划分"
        Me.DEResult.UseVisualStyleBackColor = True
        '
        'ssGclfbde
        '
        Me.ssGclfbde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclfbde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclfbde})
        Me.ssGclfbde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclfbde.Name = "ssGclfbde"
        Me.ssGclfbde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclfbde.TabIndex = 8
        Me.ssGclfbde.Text = "None"
        '
        'tlStatusGclfbde
        '
        Me.tlStatusGclfbde.Name = "tlStatusGclfbde"
        Me.tlStatusGclfbde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeFBde
        '
        Me.TreeFBde.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn49, Me.TreeListColumn50, Me.TreeListColumn51, Me.TreeListColumn52, Me.TreeListColumn53, Me.TreeListColumn105, Me.TreeListColumn106})
        Me.TreeFBde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeFBde.Location = New System.Drawing.Point(0, 0)
        Me.TreeFBde.Name = "TreeFBde"
        Me.TreeFBde.Size = New System.Drawing.Size(1238, 520)
        Me.TreeFBde.TabIndex = 6
        '
        'TreeListColumn49
        '
        Me.TreeListColumn49.Caption = "序号"
        Me.TreeListColumn49.FieldName = "序号"
        Me.TreeListColumn49.Name = "TreeListColumn49"
        Me.TreeListColumn49.OptionsColumn.AllowEdit = False
        Me.TreeListColumn49.OptionsColumn.AllowSort = False
        Me.TreeListColumn49.OptionsColumn.FixedWidth = True
        Me.TreeListColumn49.OptionsColumn.ReadOnly = True
        Me.TreeListColumn49.Visible = True
        Me.TreeListColumn49.VisibleIndex = 0
        Me.TreeListColumn49.Width = 60
        '
        'TreeListColumn50
        '
        Me.TreeListColumn50.Caption = "分部编号"
        Me.TreeListColumn50.FieldName = "分部编号"
        Me.TreeListColumn50.Name = "TreeListColumn50"
        Me.TreeListColumn50.OptionsColumn.AllowEdit = False
        Me.TreeListColumn50.OptionsColumn.AllowSort = False
        Me.TreeListColumn50.OptionsColumn.FixedWidth = True
        Me.TreeListColumn50.OptionsColumn.ReadOnly = True
        Me.TreeListColumn50.Visible = True
        Me.TreeListColumn50.VisibleIndex = 1
        Me.TreeListColumn50.Width = 150
        '
        'TreeListColumn51
        '
        Me.TreeListColumn51.Caption = "分部名称"
        Me.TreeListColumn51.FieldName = "分部名称"
        Me.TreeListColumn51.Name = "TreeListColumn51"
        Me.TreeListColumn51.OptionsColumn.AllowEdit = False
        Me.TreeListColumn51.OptionsColumn.AllowSort = False
        Me.TreeListColumn51.OptionsColumn.FixedWidth = True
        Me.TreeListColumn51.OptionsColumn.ReadOnly = True
        Me.TreeListColumn51.Visible = True
        Me.TreeListColumn51.VisibleIndex = 2
        Me.TreeListColumn51.Width = 150
        '
        'TreeListColumn52
        '
        Me.TreeListColumn52.Caption = "起点桩号"
        Me.TreeListColumn52.FieldName = "起点桩号"
        Me.TreeListColumn52.Name = "TreeListColumn52"
        Me.TreeListColumn52.OptionsColumn.AllowEdit = False
        Me.TreeListColumn52.OptionsColumn.AllowSort = False
        Me.TreeListColumn52.OptionsColumn.FixedWidth = True
        Me.TreeListColumn52.OptionsColumn.ReadOnly = True
        Me.TreeListColumn52.Visible = True
        Me.TreeListColumn52.VisibleIndex = 3
        Me.TreeListColumn52.Width = 50
        '
        'TreeListColumn53
        '
        Me.TreeListColumn53.Caption = "完成工程量"
        Me.TreeListColumn53.FieldName = "完成工程量"
        Me.TreeListColumn53.Name = "TreeListColumn53"
        Me.TreeListColumn53.OptionsColumn.AllowEdit = False
        Me.TreeListColumn53.OptionsColumn.AllowSort = False
        Me.TreeListColumn53.OptionsColumn.ReadOnly = True
        Me.TreeListColumn53.Visible = True
        Me.TreeListColumn53.VisibleIndex = 4
        '
        'TreeListColumn105
        '
        Me.TreeListColumn105.Caption = "TreeListColumn105"
        Me.TreeListColumn105.FieldName = "TreeListColumn105"
        Me.TreeListColumn105.Name = "TreeListColumn105"
        '
        'TreeListColumn106
        '
        Me.TreeListColumn106.Caption = "TreeListColumn106"
        Me.TreeListColumn106.FieldName = "TreeListColumn106"
        Me.TreeListColumn106.Name = "TreeListColumn106"
        '
        'CSDeResult
        '
        Me.CSDeResult.Controls.Add(Me.ssGclcsde)
        Me.CSDeResult.Controls.Add(Me.TreeCSDe)
        Me.CSDeResult.Location = New System.Drawing.Point(4, 22)
        Me.CSDeResult.Name = "CSDeResult"
        Me.CSDeResult.Size = New System.Drawing.Size(1238, 520)
        Me.CSDeResult.TabIndex = 5
        Me.CSDeResult.Text = "测时单元工程划分"
        Me.CSDeResult.UseVisualStyleBackColor = True
        '
        'ssGclcsde
        '
        Me.ssGclcsde.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclcsde.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclcsde})
        Me.ssGclcsde.Location = New System.Drawing.Point(0, 498)
        Me.ssGclcsde.Name = "ssGclcsde"
        Me.ssGclcsde.Size = New System.Drawing.Size(1238, 22)
        Me.ssGclcsde.TabIndex = 8
        Me.ssGclcsde.Text = "None"
        '
        'tlStatusGclcsde
        '
        Me.tlStatusGclcsde.Name = "tlStatusGclcsde"
        Me.tlStatusGclcsde.Size = New System.Drawing.Size(0, 17)
        '
        'TreeCSDe
        '
        Me.TreeCSDe.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn54, Me.TreeListColumn55, Me.TreeListColumn56, Me.TreeListColumn57, Me.TreeListColumn58, Me.TreeListColumn107, Me.TreeListColumn108})
        Me.TreeCSDe.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.TreeCSDe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCSDe.Location = New System.Drawing.Point(0, 0)
        Me.TreeCSDe.Name = "TreeCSDe"
        Me.TreeCSDe.Size = New System.Drawing.Size(1238, 520)
        Me.TreeCSDe.TabIndex = 7
        '
        'TreeListColumn54
        '
        Me.TreeListColumn54.Caption = "序号"
        Me.TreeListColumn54.FieldName = "序号"
        Me.TreeListColumn54.Name = "TreeListColumn54"
        Me.TreeListColumn54.OptionsColumn.AllowEdit = False
        Me.TreeListColumn54.OptionsColumn.AllowSort = False
        Me.TreeListColumn54.OptionsColumn.FixedWidth = True
        Me.TreeListColumn54.OptionsColumn.ReadOnly = True
        Me.TreeListColumn54.Visible = True
        Me.TreeListColumn54.VisibleIndex = 0
        Me.TreeListColumn54.Width = 60
        '
        'TreeListColumn55
        '
        Me.TreeListColumn55.Caption = "分部编号"
        Me.TreeListColumn55.FieldName = "分部编号"
        Me.TreeListColumn55.Name = "TreeListColumn55"
        Me.TreeListColumn55.OptionsColumn.AllowEdit = False
        Me.TreeListColumn55.OptionsColumn.AllowSort = False
        Me.TreeListColumn55.OptionsColumn.FixedWidth = True
        Me.TreeListColumn55.OptionsColumn.ReadOnly = True
        Me.TreeListColumn55.Visible = True
        Me.TreeListColumn55.VisibleIndex = 1
        Me.TreeListColumn55.Width = 200
        '
        'TreeListColumn56
        '
        Me.TreeListColumn56.Caption = "分部名称"
        Me.TreeListColumn56.FieldName = "分部名称"
        Me.TreeListColumn56.Name = "TreeListColumn56"
        Me.TreeListColumn56.OptionsColumn.AllowEdit = False
        Me.TreeListColumn56.OptionsColumn.AllowSort = False
        Me.TreeListColumn56.OptionsColumn.FixedWidth = True
        Me.TreeListColumn56.OptionsColumn.ReadOnly = True
        Me.TreeListColumn56.Visible = True
        Me.TreeListColumn56.VisibleIndex = 2
        Me.TreeListColumn56.Width = 200
        '
        'TreeListColumn57
        '
        Me.TreeListColumn57.Caption = "起点桩号"
        Me.TreeListColumn57.FieldName = "起点桩号"
        Me.TreeListColumn57.Name = "TreeListColumn57"
        Me.TreeListColumn57.OptionsColumn.AllowEdit = False
        Me.TreeListColumn57.OptionsColumn.AllowSort = False
        Me.TreeListColumn57.OptionsColumn.FixedWidth = True
        Me.TreeListColumn57.OptionsColumn.ReadOnly = True
        Me.TreeListColumn57.Visible = True
        Me.TreeListColumn57.VisibleIndex = 3
        Me.TreeListColumn57.Width = 50
        '
        'TreeListColumn58
        '
        Me.TreeListColumn58.Caption = "完成工程量"
        Me.TreeListColumn58.FieldName = "完成工程量"
        Me.TreeListColumn58.Name = "TreeListColumn58"
        Me.TreeListColumn58.OptionsColumn.AllowEdit = False
        Me.TreeListColumn58.OptionsColumn.AllowSort = False
        Me.TreeListColumn58.OptionsColumn.ReadOnly = True
        Me.TreeListColumn58.Visible = True
        Me.TreeListColumn58.VisibleIndex = 4
        '
        'TreeListColumn107
        '
        Me.TreeListColumn107.Caption = "TreeListColumn107"
        Me.TreeListColumn107.FieldName = "TreeListColumn107"
        Me.TreeListColumn107.Name = "TreeListColumn107"
        '
        'TreeListColumn108
        '
        Me.TreeListColumn108.Caption = "TreeListColumn108"
        Me.TreeListColumn108.FieldName = "TreeListColumn108"
        Me.TreeListColumn108.Name = "TreeListColumn108"
        '
        'zdyhzb
        '
        Me.zdyhzb.Controls.Add(Me.Panel10)
        Me.zdyhzb.Controls.Add(Me.ssZdyhz)
        Me.zdyhzb.Controls.Add(Me.tlZdyhzb)
        Me.zdyhzb.Controls.Add(Me.tvZdyhzb)
        Me.zdyhzb.Location = New System.Drawing.Point(4, 184)
        Me.zdyhzb.Name = "zdyhzb"
        Me.zdyhzb.Size = New System.Drawing.Size(110, 0)
        Me.zdyhzb.TabIndex = 9
        Me.zdyhzb.Text = "自定义汇总表(Alt+9)"
        Me.zdyhzb.UseVisualStyleBackColor = True
        '
        'Panel10
        '
        Me.Panel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.rbtnDEUserdefined)
        Me.Panel10.Controls.Add(Me.rbtnQDUserdefined)
        Me.Panel10.Controls.Add(Me.btnUserdefineSetting)
        Me.Panel10.Controls.Add(Me.llblTip)
        Me.Panel10.Controls.Add(Me.chkEnumerationMode)
        Me.Panel10.Controls.Add(Me.btnZdyhzOrder)
        Me.Panel10.Controls.Add(Me.btnZdyhzFilter)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle3)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle2)
        Me.Panel10.Controls.Add(Me.rbtnZdyhzStyle1)
        Me.Panel10.Controls.Add(Me.lblMode)
        Me.Panel10.Location = New System.Drawing.Point(201, 1)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1175, 29)
        Me.Panel10.TabIndex = 7
        '
        'rbtnDEUserdefined
        '
        Me.rbtnDEUserdefined.AutoSize = True
        Me.rbtnDEUserdefined.Location = New System.Drawing.Point(81, 6)
        Me.rbtnDEUserdefined.Name = "rbtnDEUserdefined"
        Me.rbtnDEUserdefined.Size = New System.Drawing.Size(71, 16)
        Me.rbtnDEUserdefined.TabIndex = 38
        Me.rbtnDEUserdefined.Text = "单元组合"
        Me.rbtnDEUserdefined.UseVisualStyleBackColor = True
        '
        'rbtnQDUserdefined
        '
        Me.rbtnQDUserdefined.AutoSize = True
        Me.rbtnQDUserdefined.Checked = True
        Me.rbtnQDUserdefined.Location = New System.Drawing.Point(4, 6)
        Me.rbtnQDUserdefined.Name = "rbtnQDUserdefined"
        Me.rbtnQDUserdefined.Size = New System.Drawing.Size(71, 16)
        Me.rbtnQDUserdefined.TabIndex = 37
        Me.rbtnQDUserdefined.TabStop = True
        Me.rbtnQDUserdefined.Text = "清单组合"
        Me.rbtnQDUserdefined.UseVisualStyleBackColor = True
        '
        'btnUserdefineSetting
        '
        Me.btnUserdefineSetting.Enabled = False
        Me.btnUserdefineSetting.Location = New System.Drawing.Point(159, 3)
        Me.btnUserdefineSetting.Name = "btnUserdefineSetting"
        Me.btnUserdefineSetting.Size = New System.Drawing.Size(103, 23)
        Me.btnUserdefineSetting.TabIndex = 36
        Me.btnUserdefineSetting.Text = "自定义设置编码"
        Me.btnUserdefineSetting.UseVisualStyleBackColor = True
        '
        'llblTip
        '
        Me.llblTip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblTip.AutoSize = True
        Me.llblTip.Location = New System.Drawing.Point(1021, 7)
        Me.llblTip.Name = "llblTip"
        Me.llblTip.Size = New System.Drawing.Size(149, 12)
        Me.llblTip.TabIndex = 7
        Me.llblTip.TabStop = True
        Me.llblTip.Text = "如何在自定义汇总表中组合？"
        Me.llblTip.Visible = False
        '
        'chkEnumerationMode
        '
        Me.chkEnumerationMode.AutoSize = True
        Me.chkEnumerationMode.Location = New System.Drawing.Point(443, 6)
        Me.chkEnumerationMode.Name = "chkEnumerationMode"
        Me.chkEnumerationMode.Size = New System.Drawing.Size(96, 16)
        Me.chkEnumerationMode.TabIndex = 6
        Me.chkEnumerationMode.Text = "清单列表模式"
        Me.chkEnumerationMode.UseVisualStyleBackColor = True
        '
        'btnZdyhzOrder
        '
        Me.btnZdyhzOrder.Location = New System.Drawing.Point(352, 3)
        Me.btnZdyhzOrder.Name = "btnZdyhzOrder"
        Me.btnZdyhzOrder.Size = New System.Drawing.Size(75, 23)
        Me.btnZdyhzOrder.TabIndex = 5
        Me.btnZdyhzOrder.Text = "序号排序"
        Me.btnZdyhzOrder.UseVisualStyleBackColor = True
        '
        'btnZdyhzFilter
        '
        Me.btnZdyhzFilter.Location = New System.Drawing.Point(269, 3)
        Me.btnZdyhzFilter.Name = "btnZdyhzFilter"
        Me.btnZdyhzFilter.Size = New System.Drawing.Size(75, 23)
        Me.btnZdyhzFilter.TabIndex = 4
        Me.btnZdyhzFilter.Text = "合并过滤"
        Me.btnZdyhzFilter.UseVisualStyleBackColor = True
        '
        'rbtnZdyhzStyle3
        '
        Me.rbtnZdyhzStyle3.AutoSize = True
        Me.rbtnZdyhzStyle3.Location = New System.Drawing.Point(831, 6)
        Me.rbtnZdyhzStyle3.Name = "rbtnZdyhzStyle3"
        Me.rbtnZdyhzStyle3.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle3.TabIndex = 3
        Me.rbtnZdyhzStyle3.Text = "样式3"
        Me.rbtnZdyhzStyle3.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle3.Visible = False
        '
        'rbtnZdyhzStyle2
        '
        Me.rbtnZdyhzStyle2.AutoSize = True
        Me.rbtnZdyhzStyle2.Location = New System.Drawing.Point(772, 6)
        Me.rbtnZdyhzStyle2.Name = "rbtnZdyhzStyle2"
        Me.rbtnZdyhzStyle2.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle2.TabIndex = 2
        Me.rbtnZdyhzStyle2.Text = "样式2"
        Me.rbtnZdyhzStyle2.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle2.Visible = False
        '
        'rbtnZdyhzStyle1
        '
        Me.rbtnZdyhzStyle1.AutoSize = True
        Me.rbtnZdyhzStyle1.Location = New System.Drawing.Point(713, 5)
        Me.rbtnZdyhzStyle1.Name = "rbtnZdyhzStyle1"
        Me.rbtnZdyhzStyle1.Size = New System.Drawing.Size(53, 16)
        Me.rbtnZdyhzStyle1.TabIndex = 1
        Me.rbtnZdyhzStyle1.Text = "样式1"
        Me.rbtnZdyhzStyle1.UseVisualStyleBackColor = True
        Me.rbtnZdyhzStyle1.Visible = False
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(630, 8)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(77, 12)
        Me.lblMode.TabIndex = 0
        Me.lblMode.Text = "合并模式选择"
        Me.lblMode.Visible = False
        '
        'ssZdyhz
        '
        Me.ssZdyhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZdyhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZdyhzb})
        Me.ssZdyhz.Location = New System.Drawing.Point(0, -22)
        Me.ssZdyhz.Name = "ssZdyhz"
        Me.ssZdyhz.Size = New System.Drawing.Size(110, 22)
        Me.ssZdyhz.TabIndex = 6
        Me.ssZdyhz.Text = "None"
        '
        'tlStatusZdyhzb
        '
        Me.tlStatusZdyhzb.Name = "tlStatusZdyhzb"
        Me.tlStatusZdyhzb.Size = New System.Drawing.Size(95, 17)
        Me.tlStatusZdyhzb.Spring = True
        Me.tlStatusZdyhzb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tlZdyhzb
        '
        Me.tlZdyhzb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlZdyhzb.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.tlZdyhzb.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlZdyhzb.Location = New System.Drawing.Point(201, 32)
        Me.tlZdyhzb.Name = "tlZdyhzb"
        Me.tlZdyhzb.OptionsMenu.EnableColumnMenu = False
        Me.tlZdyhzb.OptionsSelection.MultiSelect = True
        Me.tlZdyhzb.OptionsView.ShowIndicator = False
        Me.tlZdyhzb.Size = New System.Drawing.Size(1176, 492)
        Me.tlZdyhzb.TabIndex = 5
        Me.tlZdyhzb.TreeLevelWidth = 12
        '
        'tvZdyhzb
        '
        Me.tvZdyhzb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvZdyhzb.Location = New System.Drawing.Point(2, 0)
        Me.tvZdyhzb.Name = "tvZdyhzb"
        Me.tvZdyhzb.Size = New System.Drawing.Size(193, 524)
        Me.tvZdyhzb.TabIndex = 4
        '
        'qddecsqd
        '
        Me.qddecsqd.Controls.Add(Me.GRBCS)
        Me.qddecsqd.Controls.Add(Me.Panel4)
        Me.qddecsqd.Controls.Add(Me.TabControCuos)
        Me.qddecsqd.Location = New System.Drawing.Point(4, 184)
        Me.qddecsqd.Name = "qddecsqd"
        Me.qddecsqd.Size = New System.Drawing.Size(110, 0)
        Me.qddecsqd.TabIndex = 2
        Me.qddecsqd.Text = "清单,单元,测时清单(Alt+0)"
        Me.qddecsqd.UseVisualStyleBackColor = True
        '
        'GRBCS
        '
        Me.GRBCS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBCS.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBCS.Location = New System.Drawing.Point(137, 6)
        Me.GRBCS.Name = "GRBCS"
        Me.GRBCS.Size = New System.Drawing.Size(1239, 23)
        Me.GRBCS.TabIndex = 6
        Me.GRBCS.TabStop = False
        Me.GRBCS.Text = "此部分分项将参与单元工程划分,被删除后可以再次添加"
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(131, 544)
        Me.Panel4.TabIndex = 5
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.BTnCsDeJJ1)
        Me.Panel5.Controls.Add(Me.BtnCsQdDe1)
        Me.Panel5.Controls.Add(Me.BtnCsQd1)
        Me.Panel5.Location = New System.Drawing.Point(0, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(128, 538)
        Me.Panel5.TabIndex = 3
        '
        'BTnCsDeJJ1
        '
        Me.BTnCsDeJJ1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BTnCsDeJJ1.Location = New System.Drawing.Point(0, 46)
        Me.BTnCsDeJJ1.Name = "BTnCsDeJJ1"
        Me.BTnCsDeJJ1.Size = New System.Drawing.Size(128, 23)
        Me.BTnCsDeJJ1.TabIndex = 5
        Me.BTnCsDeJJ1.Text = "测时单元及节"
        Me.BTnCsDeJJ1.UseVisualStyleBackColor = True
        '
        'BtnCsQdDe1
        '
        Me.BtnCsQdDe1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDe1.Location = New System.Drawing.Point(0, 23)
        Me.BtnCsQdDe1.Name = "BtnCsQdDe1"
        Me.BtnCsQdDe1.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQdDe1.TabIndex = 4
        Me.BtnCsQdDe1.Text = "测时单元清单"
        Me.BtnCsQdDe1.UseVisualStyleBackColor = True
        '
        'BtnCsQd1
        '
        Me.BtnCsQd1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQd1.Location = New System.Drawing.Point(0, 0)
        Me.BtnCsQd1.Name = "BtnCsQd1"
        Me.BtnCsQd1.Size = New System.Drawing.Size(128, 23)
        Me.BtnCsQd1.TabIndex = 3
        Me.BtnCsQd1.Text = "清单"
        Me.BtnCsQd1.UseVisualStyleBackColor = True
        '
        'TabControCuos
        '
        Me.TabControCuos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControCuos.Controls.Add(Me.TabPage8)
        Me.TabControCuos.Controls.Add(Me.TabPage9)
        Me.TabControCuos.Controls.Add(Me.TabPage10)
        Me.TabControCuos.Location = New System.Drawing.Point(137, 6)
        Me.TabControCuos.Name = "TabControCuos"
        Me.TabControCuos.SelectedIndex = 0
        Me.TabControCuos.Size = New System.Drawing.Size(1243, 541)
        Me.TabControCuos.TabIndex = 4
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.ssCsqd1)
        Me.TabPage8.Controls.Add(Me.tlCsqd1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(1235, 515)
        Me.TabPage8.TabIndex = 0
        Me.TabPage8.Text = "清单"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'ssCsqd1
        '
        Me.ssCsqd1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCsqd1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusCsqd1})
        Me.ssCsqd1.Location = New System.Drawing.Point(3, 490)
        Me.ssCsqd1.Name = "ssCsqd1"
        Me.ssCsqd1.Size = New System.Drawing.Size(1229, 22)
        Me.ssCsqd1.TabIndex = 6
        Me.ssCsqd1.Text = "None"
        '
        'tlStatusCsqd1
        '
        Me.tlStatusCsqd1.Name = "tlStatusCsqd1"
        Me.tlStatusCsqd1.Size = New System.Drawing.Size(0, 17)
        '
        'tlCsqd1
        '
        Me.tlCsqd1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlCsqd1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn8, Me.TreeListColumn9, Me.TreeListColumn10, Me.TreeListColumn11, Me.TreeListColumn12, Me.TreeListColumn13, Me.TreeListColumn14})
        Me.tlCsqd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCsqd1.Location = New System.Drawing.Point(0, 3)
        Me.tlCsqd1.Name = "tlCsqd1"
        Me.tlCsqd1.Size = New System.Drawing.Size(1232, 484)
        Me.tlCsqd1.TabIndex = 3
        '
        'TreeListColumn8
        '
        Me.TreeListColumn8.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn8.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn8.Caption = "序号"
        Me.TreeListColumn8.FieldName = "序号"
        Me.TreeListColumn8.MinWidth = 16
        Me.TreeListColumn8.Name = "TreeListColumn8"
        Me.TreeListColumn8.OptionsColumn.AllowEdit = False
        Me.TreeListColumn8.OptionsColumn.AllowMove = False
        Me.TreeListColumn8.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn8.OptionsColumn.AllowSort = False
        Me.TreeListColumn8.OptionsColumn.FixedWidth = True
        Me.TreeListColumn8.OptionsColumn.ReadOnly = True
        Me.TreeListColumn8.Visible = True
        Me.TreeListColumn8.VisibleIndex = 0
        Me.TreeListColumn8.Width = 60
        '
        'TreeListColumn9
        '
        Me.TreeListColumn9.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn9.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn9.Caption = "单元编号"
        Me.TreeListColumn9.FieldName = "单元编号"
        Me.TreeListColumn9.Name = "TreeListColumn9"
        Me.TreeListColumn9.OptionsColumn.AllowEdit = False
        Me.TreeListColumn9.OptionsColumn.AllowMove = False
        Me.TreeListColumn9.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn9.OptionsColumn.AllowSort = False
        Me.TreeListColumn9.OptionsColumn.FixedWidth = True
        Me.TreeListColumn9.OptionsColumn.ReadOnly = True
        Me.TreeListColumn9.Visible = True
        Me.TreeListColumn9.VisibleIndex = 1
        Me.TreeListColumn9.Width = 200
        '
        'TreeListColumn10
        '
        Me.TreeListColumn10.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn10.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn10.Caption = "起点桩号"
        Me.TreeListColumn10.FieldName = "起点桩号"
        Me.TreeListColumn10.Name = "TreeListColumn10"
        Me.TreeListColumn10.OptionsColumn.AllowEdit = False
        Me.TreeListColumn10.OptionsColumn.AllowMove = False
        Me.TreeListColumn10.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn10.OptionsColumn.AllowSort = False
        Me.TreeListColumn10.OptionsColumn.FixedWidth = True
        Me.TreeListColumn10.OptionsColumn.ReadOnly = True
        Me.TreeListColumn10.Visible = True
        Me.TreeListColumn10.VisibleIndex = 2
        Me.TreeListColumn10.Width = 50
        '
        'TreeListColumn11
        '
        Me.TreeListColumn11.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn11.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn11.Caption = "完成工程量"
        Me.TreeListColumn11.FieldName = "完成工程量"
        Me.TreeListColumn11.Name = "TreeListColumn11"
        Me.TreeListColumn11.OptionsColumn.AllowEdit = False
        Me.TreeListColumn11.OptionsColumn.AllowMove = False
        Me.TreeListColumn11.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn11.OptionsColumn.AllowSort = False
        Me.TreeListColumn11.OptionsColumn.FixedWidth = True
        Me.TreeListColumn11.OptionsColumn.ReadOnly = True
        Me.TreeListColumn11.Visible = True
        Me.TreeListColumn11.VisibleIndex = 3
        Me.TreeListColumn11.Width = 100
        '
        'TreeListColumn12
        '
        Me.TreeListColumn12.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn12.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn12.Caption = "起点桩号"
        Me.TreeListColumn12.FieldName = "起点桩号"
        Me.TreeListColumn12.Name = "TreeListColumn12"
        Me.TreeListColumn12.OptionsColumn.AllowEdit = False
        Me.TreeListColumn12.OptionsColumn.AllowMove = False
        Me.TreeListColumn12.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn12.OptionsColumn.AllowSort = False
        Me.TreeListColumn12.OptionsColumn.ReadOnly = True
        Me.TreeListColumn12.Visible = True
    End Sub

End Class
