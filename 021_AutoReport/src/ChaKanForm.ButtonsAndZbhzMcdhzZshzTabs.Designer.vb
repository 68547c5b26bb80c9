Partial Class ChaKanForm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Me.btnExpandAll_auto.Location = New System.Drawing.Point(294, 3)
        Me.btnExpandAll_auto.Name = "btnExpandAll_auto"
        Me.btnExpandAll_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpandAll_auto.TabIndex = 2
        Me.btnExpandAll_auto.Text = "展开所有"
        Me.btnExpandAll_auto.UseVisualStyleBackColor = True
        '
        'btnBatchExport
        '
        Me.btnBatchExport.Location = New System.Drawing.Point(702, 4)
        Me.btnBatchExport.Name = "btnBatchExport"
        Me.btnBatchExport.Size = New System.Drawing.Size(95, 23)
        Me.btnBatchExport.TabIndex = 36
        Me.btnBatchExport.Text = "批量导出Excel"
        Me.btnBatchExport.UseVisualStyleBackColor = True
        Me.btnBatchExport.Visible = False
        '
        'btnNodeCollapse
        '
        Me.btnNodeCollapse.Location = New System.Drawing.Point(423, 3)
        Me.btnNodeCollapse.Name = "btnNodeCollapse"
        Me.btnNodeCollapse.Size = New System.Drawing.Size(63, 25)
        Me.btnNodeCollapse.TabIndex = 35
        Me.btnNodeCollapse.Text = "折叠行"
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        Me.btnNodeCollapse.Visible = False
        '
        'btnNodeExpand
        '
        Me.btnNodeExpand.Location = New System.Drawing.Point(357, 3)
        Me.btnNodeExpand.Name = "btnNodeExpand"
        Me.btnNodeExpand.Size = New System.Drawing.Size(62, 25)
        Me.btnNodeExpand.TabIndex = 34
        Me.btnNodeExpand.Text = "展开行"
        Me.btnNodeExpand.UseVisualStyleBackColor = True
        Me.btnNodeExpand.Visible = False
        '
        'btnDisplaySetting
        '
        Me.btnDisplaySetting.Location = New System.Drawing.Point(800, 4)
        Me.btnDisplaySetting.Name = "btnDisplaySetting"
        Me.btnDisplaySetting.Size = New System.Drawing.Size(69, 23)
        Me.btnDisplaySetting.TabIndex = 31
        Me.btnDisplaySetting.Text = "显示设置"
        Me.btnDisplaySetting.UseVisualStyleBackColor = True
        Me.btnDisplaySetting.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(1213, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "0.826 02-16  16:02"
        Me.Label1.Visible = False
        '
        'Btnsg17
        '
        Me.Btnsg17.Location = New System.Drawing.Point(1039, 3)
        Me.Btnsg17.Name = "Btnsg17"
        Me.Btnsg17.Size = New System.Drawing.Size(78, 23)
        Me.Btnsg17.TabIndex = 26
        Me.Btnsg17.Text = "设定国标17"
        Me.Btnsg17.UseVisualStyleBackColor = True
        Me.Btnsg17.Visible = False
        '
        'Btnsg
        '
        Me.Btnsg.Location = New System.Drawing.Point(875, 4)
        Me.Btnsg.Name = "Btnsg"
        Me.Btnsg.Size = New System.Drawing.Size(83, 23)
        Me.Btnsg.TabIndex = 26
        Me.Btnsg.Text = "设定省份高速"
        Me.Btnsg.UseVisualStyleBackColor = True
        Me.Btnsg.Visible = False
        '
        'Btnjj
        '
        Me.Btnjj.Location = New System.Drawing.Point(627, 4)
        Me.Btnjj.Name = "Btnjj"
        Me.Btnjj.Size = New System.Drawing.Size(69, 23)
        Me.Btnjj.TabIndex = 26
        Me.Btnjj.Text = "设定国标"
        Me.Btnjj.UseVisualStyleBackColor = True
        Me.Btnjj.Visible = False
        '
        'BtnSetFloor
        '
        Me.BtnSetFloor.Location = New System.Drawing.Point(559, 4)
        Me.BtnSetFloor.Name = "BtnSetFloor"
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.Text = "设置楼层"
        Me.BtnSetFloor.UseVisualStyleBackColor = True
        Me.BtnSetFloor.Visible = False
        '
        'BtnFirst
        '
        Me.BtnFirst.Location = New System.Drawing.Point(490, 3)
        Me.BtnFirst.Name = "BtnFirst"
        Me.BtnFirst.Size = New System.Drawing.Size(65, 25)
        Me.BtnFirst.TabIndex = 22
        Me.BtnFirst.Text = "结果汇总"
        Me.BtnFirst.UseVisualStyleBackColor = True
        Me.BtnFirst.Visible = False
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(89, 3)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(129, 25)
        Me.BtnOpen.TabIndex = 6
        Me.BtnOpen.Text = "展开所有父项"
        Me.BtnOpen.UseVisualStyleBackColor = True
        Me.BtnOpen.Visible = False
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(1320, 3)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(64, 23)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = "关闭窗体"
        Me.BtnClose.UseVisualStyleBackColor = True
        Me.BtnClose.Visible = False
        '
        'BtnColse
        '
        Me.BtnColse.Location = New System.Drawing.Point(288, 3)
        Me.BtnColse.Name = "BtnColse"
        Me.BtnColse.Size = New System.Drawing.Size(63, 25)
        Me.BtnColse.TabIndex = 2
        Me.BtnColse.Text = "折叠行"
        Me.BtnColse.UseVisualStyleBackColor = True
        Me.BtnColse.Visible = False
        '
        'BtnExpand
        '
        Me.BtnExpand.Location = New System.Drawing.Point(222, 3)
        Me.BtnExpand.Name = "BtnExpand"
        Me.BtnExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnExpand.TabIndex = 1
        Me.BtnExpand.Text = "展开所有"
        Me.BtnExpand.UseVisualStyleBackColor = True
        Me.BtnExpand.Visible = False
        '
        'BtnReadreport
        '
        Me.BtnReadreport.Location = New System.Drawing.Point(7, 3)
        Me.BtnReadreport.Name = "BtnReadreport"
        Me.BtnReadreport.Size = New System.Drawing.Size(78, 25)
        Me.BtnReadreport.TabIndex = 0
        Me.BtnReadreport.Text = "读取查勘表"
        Me.BtnReadreport.UseVisualStyleBackColor = True
        Me.BtnReadreport.Visible = False
        '
        'ColumnHeader63
        '
        Me.ColumnHeader63.Text = "序号"
        Me.ColumnHeader63.Width = 100
        '
        'ColumnHeader64
        '
        Me.ColumnHeader64.Text = "子目号"
        Me.ColumnHeader64.Width = 150
        '
        'ColumnHeader65
        '
        Me.ColumnHeader65.Text = "定额名称"
        Me.ColumnHeader65.Width = 150
        '
        'ColumnHeader66
        '
        Me.ColumnHeader66.Text = "单位"
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = "工程量"
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "设备甲供量"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "单位重量"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader86
        '
        Me.ColumnHeader86.Text = "单位"
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        '
        'ColumnHeader87
        '
        Me.ColumnHeader87.Text = "备注"
        Me.ColumnHeader87.Width = 300
        '
        'TreeList1
        '
        Me.TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.Location = New System.Drawing.Point(0, 0)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.Size = New System.Drawing.Size(1050, 499)
        Me.TreeList1.TabIndex = 2
        Me.TreeList1.TreeLevelWidth = 12
        '
        'zbhz
        '
        Me.zbhz.Controls.Add(Me.SplitContainer1)
        Me.zbhz.Location = New System.Drawing.Point(4, 184)
        Me.zbhz.Name = "zbhz"
        Me.zbhz.Size = New System.Drawing.Size(110, 0)
        Me.zbhz.TabIndex = 8
        Me.zbhz.Text = "指标汇总"
        Me.zbhz.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel9)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ssZbhz)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tlZbhz)
        Me.SplitContainer1.Size = New System.Drawing.Size(110, 0)
        Me.SplitContainer1.SplitterDistance = 81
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
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(81, 0)
        Me.Panel9.TabIndex = 1
        '
        'BtnExcelOutPut
        '
        Me.BtnExcelOutPut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnExcelOutPut.Location = New System.Drawing.Point(2, 142)
        Me.BtnExcelOutPut.Name = "BtnExcelOutPut"
        Me.BtnExcelOutPut.Size = New System.Drawing.Size(337, 23)
        Me.BtnExcelOutPut.TabIndex = 32
        Me.BtnExcelOutPut.Text = "Excel导出"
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
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(330, 260)
        Me.DataGridView1.TabIndex = 31
        '
        'Column1
        '
        Me.Column1.HeaderText = "序号"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = "名称"
        Me.Column2.Name = "Column2"
        '
        'TextBoxJZMJ
        '
        Me.TextBoxJZMJ.Location = New System.Drawing.Point(89, 11)
        Me.TextBoxJZMJ.Name = "TextBoxJZMJ"
        Me.TextBoxJZMJ.Size = New System.Drawing.Size(97, 21)
        Me.TextBoxJZMJ.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "建筑设计工程量"
        '
        'BtnYesLook
        '
        Me.BtnYesLook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesLook.Location = New System.Drawing.Point(2, 90)
        Me.BtnYesLook.Name = "BtnYesLook"
        Me.BtnYesLook.Size = New System.Drawing.Size(339, 23)
        Me.BtnYesLook.TabIndex = 1
        Me.BtnYesLook.Text = "补充清单信息查询"
        Me.BtnYesLook.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ComboBoxType)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(339, 49)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "子目分类"
        '
        'ComboBoxType
        '
        Me.ComboBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.FormattingEnabled = True
        Me.ComboBoxType.Location = New System.Drawing.Point(6, 20)
        Me.ComboBoxType.MaxDropDownItems = 9
        Me.ComboBoxType.Name = "ComboBoxType"
        Me.ComboBoxType.Size = New System.Drawing.Size(331, 20)
        Me.ComboBoxType.TabIndex = 20
        '
        'BtnSetType
        '
        Me.BtnSetType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSetType.Location = New System.Drawing.Point(2, 118)
        Me.BtnSetType.Name = "BtnSetType"
        Me.BtnSetType.Size = New System.Drawing.Size(337, 23)
        Me.BtnSetType.TabIndex = 1
        Me.BtnSetType.Text = "定额切换（完成）"
        Me.BtnSetType.UseVisualStyleBackColor = True
        '
        'ssZbhz
        '
        Me.ssZbhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZbhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZbhz})
        Me.ssZbhz.Location = New System.Drawing.Point(0, 527)
        Me.ssZbhz.Name = "ssZbhz"
        Me.ssZbhz.Size = New System.Drawing.Size(1137, 22)
        Me.ssZbhz.TabIndex = 6
        Me.ssZbhz.Text = "1"
        Me.ssZbhz.Visible = False
        '
        'tlStatusZbhz
        '
        Me.tlStatusZbhz.Name = "tlStatusZbhz"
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
        Me.tlZbhz.Name = "tlZbhz"
        Me.tlZbhz.OptionsView.ShowIndicator = False
        Me.tlZbhz.Size = New System.Drawing.Size(1134, 0)
        Me.tlZbhz.TabIndex = 0
        '
        'TreeListColumn126
        '
        Me.TreeListColumn126.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn126.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn126.Caption = "序号"
        Me.TreeListColumn126.FieldName = "序号"
        Me.TreeListColumn126.Name = "TreeListColumn126"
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
        Me.TreeListColumn127.Caption = "子目号"
        Me.TreeListColumn127.FieldName = "子目号"
        Me.TreeListColumn127.Name = "TreeListColumn127"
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
        Me.TreeListColumn128.Caption = "单位"
        Me.TreeListColumn128.FieldName = "单位"
        Me.TreeListColumn128.Name = "TreeListColumn128"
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
        Me.TreeListColumn129.Caption = "工程量"
        Me.TreeListColumn129.FieldName = "工程量"
        Me.TreeListColumn129.Name = "TreeListColumn129"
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
        Me.TreeListColumn130.Caption = "单位重量"
        Me.TreeListColumn130.FieldName = "单位重量"
        Me.TreeListColumn130.Name = "TreeListColumn130"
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
        Me.TreeListColumn131.Caption = "定额编号"
        Me.TreeListColumn131.FieldName = "定额编号"
        Me.TreeListColumn131.Name = "TreeListColumn131"
        Me.TreeListColumn131.OptionsColumn.AllowEdit = False
        Me.TreeListColumn131.OptionsColumn.AllowMove = False
        Me.TreeListColumn131.Visible = True
        Me.TreeListColumn131.VisibleIndex = 5
        Me.TreeListColumn131.Width = 120
        '
        'TreeListColumn132
        '
        Me.TreeListColumn132.Caption = "定额名称"
        Me.TreeListColumn132.FieldName = "定额名称"
        Me.TreeListColumn132.Name = "TreeListColumn132"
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
        Me.qddemcdhz.Location = New System.Drawing.Point(4, 184)
        Me.qddemcdhz.Name = "qddemcdhz"
        Me.qddemcdhz.Size = New System.Drawing.Size(110, 0)
        Me.qddemcdhz.TabIndex = 5
        Me.qddemcdhz.Text = "勘察点名称汇总"
        Me.qddemcdhz.UseVisualStyleBackColor = True
        '
        'ssMcdhz
        '
        Me.ssMcdhz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssMcdhz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusMcdhz})
        Me.ssMcdhz.Location = New System.Drawing.Point(0, 527)
        Me.ssMcdhz.Name = "ssMcdhz"
        Me.ssMcdhz.Size = New System.Drawing.Size(1379, 22)
        Me.ssMcdhz.TabIndex = 8
        Me.ssMcdhz.Text = "1"
        Me.ssMcdhz.Visible = False
        '
        'tlStatusMcdhz
        '
        Me.tlStatusMcdhz.Name = "tlStatusMcdhz"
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
        Me.tlMcdhz.Name = "tlMcdhz"
        Me.tlMcdhz.Size = New System.Drawing.Size(1234, 546)
        Me.tlMcdhz.TabIndex = 7
        '
        'TreeListColumn59
        '
        Me.TreeListColumn59.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn59.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn59.Caption = "序号"
        Me.TreeListColumn59.FieldName = "序号"
        Me.TreeListColumn59.Name = "TreeListColumn59"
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
        Me.TreeListColumn60.Caption = "设备甲供量"
        Me.TreeListColumn60.FieldName = "子目号"
        Me.TreeListColumn60.Name = "TreeListColumn60"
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
        Me.TreeListColumn61.Caption = "单位重量"
        Me.TreeListColumn61.FieldName = "定额名称"
        Me.TreeListColumn61.Name = "TreeListColumn61"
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
        Me.TreeListColumn62.Caption = "单位"
        Me.TreeListColumn62.FieldName = "单位"
        Me.TreeListColumn62.Name = "TreeListColumn62"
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
        Me.TreeListColumn63.Caption = "备注"
        Me.TreeListColumn63.FieldName = "工程量"
        Me.TreeListColumn63.Name = "TreeListColumn63"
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
        Me.TreeListColumn111.Caption = "TreeListColumn111"
        Me.TreeListColumn111.FieldName = "TreeListColumn111"
        Me.TreeListColumn111.Name = "TreeListColumn111"
        Me.TreeListColumn111.OptionsColumn.AllowMove = False
        Me.TreeListColumn111.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn112
        '
        Me.TreeListColumn112.Caption = "TreeListColumn112"
        Me.TreeListColumn112.FieldName = "TreeListColumn112"
        Me.TreeListColumn112.Name = "TreeListColumn112"
        Me.TreeListColumn112.OptionsColumn.AllowMove = False
        Me.TreeListColumn112.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel8.Controls.Add(Me.tvMcdhz)
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(140, 543)
        Me.Panel8.TabIndex = 5
        '
        'tvMcdhz
        '
        Me.tvMcdhz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvMcdhz.Location = New System.Drawing.Point(-3, 3)
        Me.tvMcdhz.Name = "tvMcdhz"
        Me.tvMcdhz.Size = New System.Drawing.Size(143, 537)
        Me.tvMcdhz.TabIndex = 0
        '
        'qddezshz
        '
        Me.qddezshz.Controls.Add(Me.ssZshz)
        Me.qddezshz.Controls.Add(Me.tlZshz)
        Me.qddezshz.Controls.Add(Me.tvZshz)
        Me.qddezshz.Location = New System.Drawing.Point(4, 184)
        Me.qddezshz.Name = "qddezshz"
        Me.qddezshz.Size = New System.Drawing.Size(110, 0)
        Me.qddezshz.TabIndex = 4
        Me.qddezshz.Text = "勘察点子目汇总"
        Me.qddezshz.UseVisualStyleBackColor = True
        '
        'ssZshz
        '
        Me.ssZshz.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssZshz.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusZshz})
        Me.ssZshz.Location = New System.Drawing.Point(0, 527)
        Me.ssZshz.Name = "ssZshz"
        Me.ssZshz.Size = New System.Drawing.Size(1379, 22)
        Me.ssZshz.TabIndex = 9
        Me.ssZshz.Text = "1"
        Me.ssZshz.Visible = False
        '
        'tlStatusZshz
        '
        Me.tlStatusZshz.Name = "tlStatusZshz"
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
        Me.tlZshz.Name = "tlZshz"
        Me.tlZshz.Size = New System.Drawing.Size(1188, 543)
        Me.tlZshz.TabIndex = 8
        '
        'TreeListColumn64
        '
        Me.TreeListColumn64.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn64.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn64.Caption = "序号"
        Me.TreeListColumn64.FieldName = "序号"
        Me.TreeListColumn64.Name = "TreeListColumn64"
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
        Me.TreeListColumn65.Caption = "勘察点名称"
        Me.TreeListColumn65.FieldName = "子目号"
        Me.TreeListColumn65.Name = "TreeListColumn65"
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
        Me.TreeListColumn66.Caption = "定额名称"
        Me.TreeListColumn66.FieldName = "定额名称"
        Me.TreeListColumn66.Name = "TreeListColumn66"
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
        Me.TreeListColumn67.Caption = "单位"
        Me.TreeListColumn67.FieldName = "单位"
        Me.TreeListColumn67.Name = "TreeListColumn67"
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
        Me.TreeListColumn68.Caption = "工程量"
        Me.TreeListColumn68.FieldName = "工程量"
        Me.TreeListColumn68.Name = "TreeListColumn68"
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
        Me.TreeListColumn109.Caption = "TreeListColumn109"
        Me.TreeListColumn109.FieldName = "TreeListColumn109"
        Me.TreeListColumn109.Name = "TreeListColumn109"
        Me.TreeListColumn109.OptionsColumn.AllowMove = False
        Me.TreeListColumn109.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn110
        '
        Me.TreeListColumn110.Caption = "TreeListColumn110"
        Me.TreeListColumn110.FieldName = "TreeListColumn110"
        Me.TreeListColumn110.Name = "TreeListColumn110"
        Me.TreeListColumn110.OptionsColumn.AllowMove = False
        Me.TreeListColumn110.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'tvZshz
        '
        Me.tvZshz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvZshz.Location = New System.Drawing.Point(5, 5)
        Me.tvZshz.Name = "tvZshz"
        Me.tvZshz.Size = New System.Drawing.Size(178, 541)
        Me.tvZshz.TabIndex = 0
        '
        'qddegcl
        '
        Me.qddegcl.Controls.Add(Me.GRBDorletor)
        Me.qddegcl.Controls.Add(Me.Panel6)
        Me.qddegcl.Controls.Add(Me.TabDORLETOR)
        Me.qddegcl.Location = New System.Drawing.Point(4, 184)
        Me.qddegcl.Name = "qddegcl"
        Me.qddegcl.Size = New System.Drawing.Size(110, 0)
        Me.qddegcl.TabIndex = 3
        Me.qddegcl.Text = "清单定额工程量"
        Me.qddegcl.UseVisualStyleBackColor = True
        '
        'GRBDorletor
        '
        Me.GRBDorletor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRBDorletor.ForeColor = System.Drawing.SystemColors.InfoText
        Me.GRBDorletor.Location = New System.Drawing.Point(137, 2)
        Me.GRBDorletor.Name = "GRBDorletor"
        Me.GRBDorletor.Size = New System.Drawing.Size(1239, 22)
        Me.GRBDorletor.TabIndex = 6
        Me.GRBDorletor.TabStop = False
        Me.GRBDorletor.Text = "工程量"
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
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
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(132, 536)
        Me.Panel7.TabIndex = 3
        '
        'Btncsde
        '
        Me.Btncsde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btncsde.Location = New System.Drawing.Point(0, 115)
        Me.Btncsde.Name = "Btncsde"
        Me.Btncsde.Size = New System.Drawing.Size(132, 23)
        Me.Btncsde.TabIndex = 8
        Me.Btncsde.Text = "初设差额定额工程量"
        Me.Btncsde.UseVisualStyleBackColor = True
        '
        'Btnfbde
        '
        Me.Btnfbde.Dock = System.Windows.Forms.DockStyle.Top
        Me.Btnfbde.Location = New System.Drawing.Point(0, 92)
        Me.Btnfbde.Name = "Btnfbde"
        Me.Btnfbde.Size = New System.Drawing.Size(132, 23)
        Me.Btnfbde.TabIndex = 7
        Me.Btnfbde.Text = "方编定额工程量"
        Me.Btnfbde.UseVisualStyleBackColor = True
        '
        'BtnCsQdDeDORLETOR
        '
        Me.BtnCsQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDeDORLETOR.Location = New System.Drawing.Point(0, 69)
        Me.BtnCsQdDeDORLETOR.Name = "BtnCsQdDeDORLETOR"
        Me.BtnCsQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDeDORLETOR.TabIndex = 6
        Me.BtnCsQdDeDORLETOR.Text = "初设清单定额工程量"
        Me.BtnCsQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnCsQdDORLETOR
        '
        Me.BtnCsQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnCsQdDORLETOR.Location = New System.Drawing.Point(0, 46)
        Me.BtnCsQdDORLETOR.Name = "BtnCsQdDORLETOR"
        Me.BtnCsQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnCsQdDORLETOR.TabIndex = 5
        Me.BtnCsQdDORLETOR.Text = "初设清单工程量"
        Me.BtnCsQdDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDeDORLETOR
        '
        Me.BtnFbQdDeDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDeDORLETOR.Location = New System.Drawing.Point(0, 23)
        Me.BtnFbQdDeDORLETOR.Name = "BtnFbQdDeDORLETOR"
        Me.BtnFbQdDeDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDeDORLETOR.TabIndex = 4
        Me.BtnFbQdDeDORLETOR.Text = "方编清单定额工程量"
        Me.BtnFbQdDeDORLETOR.UseVisualStyleBackColor = True
        '
        'BtnFbQdDORLETOR
        '
        Me.BtnFbQdDORLETOR.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnFbQdDORLETOR.Location = New System.Drawing.Point(0, 0)
        Me.BtnFbQdDORLETOR.Name = "BtnFbQdDORLETOR"
        Me.BtnFbQdDORLETOR.Size = New System.Drawing.Size(132, 23)
        Me.BtnFbQdDORLETOR.TabIndex = 3
        Me.BtnFbQdDORLETOR.Text = "方编清单工程量"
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
        Me.TabDORLETOR.Name = "TabDORLETOR"
        Me.TabDORLETOR.SelectedIndex = 0
        Me.TabDORLETOR.Size = New System.Drawing.Size(1246, 546)
        Me.TabDORLETOR.TabIndex = 1
        '
        'FBQdResult
        '
        Me.FBQdResult.Controls.Add(Me.ssGclqd)
        Me.FBQdResult.Controls.Add(Me.tlGclqd)
        Me.FBQdResult.Location = New System.Drawing.Point(4, 22)
        Me.FBQdResult.Name = "FBQdResult"
        Me.FBQdResult.Padding = New System.Windows.Forms.Padding(3)
        Me.FBQdResult.Size = New System.Drawing.Size(1238, 520)
        Me.FBQdResult.TabIndex = 0
        Me.FBQdResult.Text = "方编清单工程量"
        Me.FBQdResult.UseVisualStyleBackColor = True
        '
        'ssGclqd
        '
        Me.ssGclqd.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssGclqd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlStatusGclqd})
        Me.ssGclqd.Location = New System.Drawing.Point(3, 495)
        Me.ssGclqd.Name = "ssGclqd"
        Me.ssGclqd.Size = New System.Drawing.Size(1232, 22)
        Me.ssGclqd.TabIndex = 7
        Me.ssGclqd.Text = "1"
        '
        'tlStatusGclqd
        '
        Me.tlStatusGclqd.Name = "tlStatusGclqd"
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
        Me.tlGclqd.Name = "tlGclqd"
        Me.tlGclqd.Size = New System.Drawing.Size(1242, 489)
        Me.tlGclqd.TabIndex = 6
        '
        'TreeListColumn39
        '
        Me.TreeListColumn39.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn39.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn39.Caption = "序号"
        Me.TreeListColumn39.FieldName = "序号"
        Me.TreeListColumn39.Name = "TreeListColumn39"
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
        Me.TreeListColumn40.Caption = "子目号"
        Me.TreeListColumn40.FieldName = "子目号"
        Me.TreeListColumn40.Name = "TreeListColumn40"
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
        Me.TreeListColumn41.Caption = "定额名称"
        Me.TreeListColumn41.FieldName = "定额名称"
        Me.TreeListColumn41.Name = "TreeListColumn41"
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
        Me.TreeListColumn113.Caption = "是否关联超劳耗量"
        Me.TreeListColumn113.FieldName = "是否关联超劳耗量"
        Me.TreeListColumn113.Name = "TreeListColumn113"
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
        Me.TreeListColumn42.Caption = "单位"
        Me.TreeListColumn42.FieldName = "单位"
        Me.TreeListColumn42.Name = "TreeListColumn42"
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
        Me.TreeListColumn43.Caption = "工程量"
        Me.TreeListColumn43.FieldName = "工程量"
        Me.TreeListColumn43.Name = "TreeListColumn43"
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
        Me.TreeListColumn97.Caption = "TreeListColumn97"
        Me.TreeListColumn97.FieldName = "TreeListColumn97"
        Me.TreeListColumn97.Name = "TreeListColumn97"
        Me.TreeListColumn97.OptionsColumn.AllowMove = False
        Me.TreeListColumn97.OptionsColumn.AllowMoveToCustomizationForm = False
        '
        'TreeListColumn98
        '
        Me.TreeListColumn98.Caption = "TreeListColumn98"
        Me.TreeListColumn98.FieldName = "TreeListColumn98"
        Me.TreeListColumn98.Name = "TreeListColumn98"
    End Sub

End Class
