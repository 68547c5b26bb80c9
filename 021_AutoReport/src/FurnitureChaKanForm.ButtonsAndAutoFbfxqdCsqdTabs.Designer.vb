Partial Class FurnitureChaKanForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Me.btnBatchExport.Size = New System.Drawing.Size(95, 23)
        Me.btnBatchExport.TabIndex = 36
        Me.btnBatchExport.Text = My.Resources.ResText_批量导出
        Me.btnBatchExport.UseVisualStyleBackColor = True
        Me.btnBatchExport.Visible = False
        '
        'btnNodeCollapse
        '
        Me.btnNodeCollapse.Location = New System.Drawing.Point(423, 3)
        Me.btnNodeCollapse.Name = "btnNodeCollapse"
        Me.btnNodeCollapse.Size = New System.Drawing.Size(63, 25)
        Me.btnNodeCollapse.TabIndex = 35
        Me.btnNodeCollapse.Text = My.Resources.ResText_全部收起
        Me.btnNodeCollapse.UseVisualStyleBackColor = True
        Me.btnNodeCollapse.Visible = False
        '
        'btnNodeExpand
        '
        Me.btnNodeExpand.Location = New System.Drawing.Point(357, 3)
        Me.btnNodeExpand.Name = "btnNodeExpand"
        Me.btnNodeExpand.Size = New System.Drawing.Size(62, 25)
        Me.btnNodeExpand.TabIndex = 34
        Me.btnNodeExpand.Text = My.Resources.ResText_全部展开
        Me.btnNodeExpand.UseVisualStyleBackColor = True
        Me.btnNodeExpand.Visible = False
        '
        'btnDisplaySetting
        '
        Me.btnDisplaySetting.Location = New System.Drawing.Point(800, 4)
        Me.btnDisplaySetting.Name = "btnDisplaySetting"
        Me.btnDisplaySetting.Size = New System.Drawing.Size(69, 23)
        Me.btnDisplaySetting.TabIndex = 31
        Me.btnDisplaySetting.Text = My.Resources.ResText_字段设置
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
        Me.Label1.Text = My.Resources.ResText_保留场景序号数值
        Me.Label1.Visible = False
        '
        'Btnsg17
        '
        Me.Btnsg17.Location = New System.Drawing.Point(1039, 3)
        Me.Btnsg17.Name = "Btnsg17"
        Me.Btnsg17.Size = New System.Drawing.Size(78, 23)
        Me.Btnsg17.TabIndex = 26
        Me.Btnsg17.Text = "17"
        Me.Btnsg17.UseVisualStyleBackColor = True
        Me.Btnsg17.Visible = False
        '
        'Btnsg
        '
        Me.Btnsg.Location = New System.Drawing.Point(875, 4)
        Me.Btnsg.Name = "Btnsg"
        Me.Btnsg.Size = New System.Drawing.Size(83, 23)
        Me.Btnsg.TabIndex = 26
        Me.Btnsg.Text = My.Resources.ResText_自动添加水管桥架
        Me.Btnsg.UseVisualStyleBackColor = True
        Me.Btnsg.Visible = False
        '
        'Btnjj
        '
        Me.Btnjj.Location = New System.Drawing.Point(627, 4)
        Me.Btnjj.Name = "Btnjj"
        Me.Btnjj.Size = New System.Drawing.Size(69, 23)
        Me.Btnjj.TabIndex = 26
        Me.Btnjj.Text = My.Resources.ResText_添加监管点位
        Me.Btnjj.UseVisualStyleBackColor = True
        Me.Btnjj.Visible = False
        '
        'BtnSetFloor
        '
        Me.BtnSetFloor.Location = New System.Drawing.Point(559, 4)
        Me.BtnSetFloor.Name = "BtnSetFloor"
        Me.BtnSetFloor.Size = New System.Drawing.Size(64, 23)
        Me.BtnSetFloor.TabIndex = 23
        Me.BtnSetFloor.Text = My.Resources.ResText_设置楼层
        Me.BtnSetFloor.UseVisualStyleBackColor = True
        Me.BtnSetFloor.Visible = False
        '
        'BtnFirst
        '
        Me.BtnFirst.Location = New System.Drawing.Point(490, 3)
        Me.BtnFirst.Name = "BtnFirst"
        Me.BtnFirst.Size = New System.Drawing.Size(65, 25)
        Me.BtnFirst.TabIndex = 22
        Me.BtnFirst.Text = My.Resources.ResText_仅当楼层改变
        Me.BtnFirst.UseVisualStyleBackColor = True
        Me.BtnFirst.Visible = False
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(89, 3)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(129, 25)
        Me.BtnOpen.TabIndex = 6
        Me.BtnOpen.Text = My.Resources.ResText_打开并载入所选台账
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
        Me.BtnClose.Text = My.Resources.ResText_关闭0
        Me.BtnClose.UseVisualStyleBackColor = True
        Me.BtnClose.Visible = False
        '
        'BtnColse
        '
        Me.BtnColse.Location = New System.Drawing.Point(288, 3)
        Me.BtnColse.Name = "BtnColse"
        Me.BtnColse.Size = New System.Drawing.Size(63, 25)
        Me.BtnColse.TabIndex = 2
        Me.BtnColse.Text = My.Resources.ResText_全部收起
        Me.BtnColse.UseVisualStyleBackColor = True
        Me.BtnColse.Visible = False
        '
        'BtnExpand
        '
        Me.BtnExpand.Location = New System.Drawing.Point(222, 3)
        Me.BtnExpand.Name = "BtnExpand"
        Me.BtnExpand.Size = New System.Drawing.Size(62, 25)
        Me.BtnExpand.TabIndex = 1
        Me.BtnExpand.Text = My.Resources.ResText_全部展开
        Me.BtnExpand.UseVisualStyleBackColor = True
        Me.BtnExpand.Visible = False
        '
        'BtnReadreport
        '
        Me.BtnReadreport.Location = New System.Drawing.Point(7, 3)
        Me.BtnReadreport.Name = "BtnReadreport"
        Me.BtnReadreport.Size = New System.Drawing.Size(78, 25)
        Me.BtnReadreport.TabIndex = 0
        Me.BtnReadreport.Text = My.Resources.ResText_读取台账
        Me.BtnReadreport.UseVisualStyleBackColor = True
        Me.BtnReadreport.Visible = False
        '
        'ColumnHeader63
        '
        Me.ColumnHeader63.Text = My.Resources.ResText_列
        Me.ColumnHeader63.Width = 100
        '
        'ColumnHeader64
        '
        Me.ColumnHeader64.Text = My.Resources.ResText_设备标识
        Me.ColumnHeader64.Width = 150
        '
        'ColumnHeader65
        '
        Me.ColumnHeader65.Text = My.Resources.ResText_安装部位
        Me.ColumnHeader65.Width = 150
        '
        'ColumnHeader66
        '
        Me.ColumnHeader66.Text = My.Resources.ResText_楼层
        Me.ColumnHeader66.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader66.Width = 50
        '
        'ColumnHeader67
        '
        Me.ColumnHeader67.Text = My.Resources.ResText_数量
        Me.ColumnHeader67.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader67.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = My.Resources.ResText_Resnote
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = My.Resources.ResText_备注
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader86
        '
        Me.ColumnHeader86.Text = My.Resources.ResText_序号
        Me.ColumnHeader86.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader86.Width = 50
        '
        'ColumnHeader87
        '
        Me.ColumnHeader87.Text = My.Resources.ResText_族名称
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
        'GroupBox_FBName_auto
        '
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel13)
        Me.GroupBox_FBName_auto.Controls.Add(Me.Panel_ExpandOrCollapse_auto)
        Me.GroupBox_FBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBName_auto.Name = "GroupBox_FBName_auto"
        Me.GroupBox_FBName_auto.Size = New System.Drawing.Size(170, 454)
        Me.GroupBox_FBName_auto.TabIndex = 0
        Me.GroupBox_FBName_auto.TabStop = False
        Me.GroupBox_FBName_auto.Text = My.Resources.ResText_族名称
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel13.Controls.Add(Me.tvFBName_auto)
        Me.Panel13.Location = New System.Drawing.Point(7, 20)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(159, 394)
        Me.Panel13.TabIndex = 1
        '
        'tvFBName_auto
        '
        Me.tvFBName_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFBName_auto.ItemHeight = 20
        Me.tvFBName_auto.Location = New System.Drawing.Point(0, 0)
        Me.tvFBName_auto.Name = "tvFBName_auto"
        Me.tvFBName_auto.Size = New System.Drawing.Size(159, 394)
        Me.tvFBName_auto.TabIndex = 0
        '
        'Panel_ExpandOrCollapse_auto
        '
        Me.Panel_ExpandOrCollapse_auto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnCollapse_auto)
        Me.Panel_ExpandOrCollapse_auto.Controls.Add(Me.btnExpand_auto)
        Me.Panel_ExpandOrCollapse_auto.Location = New System.Drawing.Point(1, 417)
        Me.Panel_ExpandOrCollapse_auto.Name = "Panel_ExpandOrCollapse_auto"
        Me.Panel_ExpandOrCollapse_auto.Size = New System.Drawing.Size(167, 34)
        Me.Panel_ExpandOrCollapse_auto.TabIndex = 0
        '
        'btnCollapse_auto
        '
        Me.btnCollapse_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollapse_auto.Location = New System.Drawing.Point(88, 5)
        Me.btnCollapse_auto.Name = "btnCollapse_auto"
        Me.btnCollapse_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnCollapse_auto.TabIndex = 2
        Me.btnCollapse_auto.Text = My.Resources.ResText_全部收起
        Me.btnCollapse_auto.UseVisualStyleBackColor = True
        '
        'btnExpand_auto
        '
        Me.btnExpand_auto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExpand_auto.Location = New System.Drawing.Point(-6, 5)
        Me.btnExpand_auto.Name = "btnExpand_auto"
        Me.btnExpand_auto.Size = New System.Drawing.Size(75, 23)
        Me.btnExpand_auto.TabIndex = 1
        Me.btnExpand_auto.Text = My.Resources.ResText_全部展开
        Me.btnExpand_auto.UseVisualStyleBackColor = True
        '
        'GroupBox_FBFXQD_auto
        '
        Me.GroupBox_FBFXQD_auto.Controls.Add(Me.tabControlFBFXQD_auto)
        Me.GroupBox_FBFXQD_auto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_FBFXQD_auto.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_FBFXQD_auto.Name = "GroupBox_FBFXQD_auto"
        Me.GroupBox_FBFXQD_auto.Size = New System.Drawing.Size(290, 223)
        Me.GroupBox_FBFXQD_auto.TabIndex = 0
        Me.GroupBox_FBFXQD_auto.TabStop = False
        Me.GroupBox_FBFXQD_auto.Text = My.Resources.ResText_分部分析
        '
        'tabControlFBFXQD_auto
        '
        Me.tabControlFBFXQD_auto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabFBFXQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage2)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.tabCSQD_auto)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage4)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage5)
        Me.tabControlFBFXQD_auto.Controls.Add(Me.TabPage6)
        Me.tabControlFBFXQD_auto.Location = New System.Drawing.Point(3, 20)
        Me.tabControlFBFXQD_auto.Name = "tabControlFBFXQD_auto"
        Me.tabControlFBFXQD_auto.SelectedIndex = 0
        Me.tabControlFBFXQD_auto.Size = New System.Drawing.Size(286, 200)
        Me.tabControlFBFXQD_auto.TabIndex = 32
        '
        'tabFBFXQD_auto
        '
        Me.tabFBFXQD_auto.Controls.Add(Me.tlFBFXGCLQD_auto)
        Me.tabFBFXQD_auto.Controls.Add(Me.ssFBFXQD_auto)
        Me.tabFBFXQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabFBFXQD_auto.Name = "tabFBFXQD_auto"
        Me.tabFBFXQD_auto.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFBFXQD_auto.Size = New System.Drawing.Size(278, 174)
        Me.tabFBFXQD_auto.TabIndex = 0
        Me.tabFBFXQD_auto.Text = My.Resources.ResText_分部分析
        Me.tabFBFXQD_auto.UseVisualStyleBackColor = True
        '
        'tlFBFXGCLQD_auto
        '
        Me.tlFBFXGCLQD_auto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlFBFXGCLQD_auto.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn157, Me.TreeListColumn158, Me.TreeListColumn159, Me.TreeListColumn160, Me.TreeListColumn161, Me.TreeListColumn162, Me.TreeListColumn163, Me.TreeListColumn164, Me.TreeListColumn207, Me.TreeListColumn208})
        Me.tlFBFXGCLQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlFBFXGCLQD_auto.Location = New System.Drawing.Point(-1, -1)
        Me.tlFBFXGCLQD_auto.Name = "tlFBFXGCLQD_auto"
        Me.tlFBFXGCLQD_auto.Size = New System.Drawing.Size(274, 147)
        Me.tlFBFXGCLQD_auto.TabIndex = 8
        '
        'TreeListColumn157
        '
        Me.TreeListColumn157.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn157.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn157.Caption = My.Resources.ResText_列
        Me.TreeListColumn157.FieldName = My.Resources.ResText_列
        Me.TreeListColumn157.Name = "TreeListColumn157"
        Me.TreeListColumn157.OptionsColumn.AllowEdit = False
        Me.TreeListColumn157.OptionsColumn.AllowMove = False
        Me.TreeListColumn157.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn157.OptionsColumn.AllowSort = False
        Me.TreeListColumn157.OptionsColumn.FixedWidth = True
        Me.TreeListColumn157.OptionsColumn.ReadOnly = True
        Me.TreeListColumn157.Visible = True
        Me.TreeListColumn157.VisibleIndex = 0
        Me.TreeListColumn157.Width = 60
        '
        'TreeListColumn158
        '
        Me.TreeListColumn158.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn158.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn158.Caption = My.Resources.ResText_设备标识
        Me.TreeListColumn158.FieldName = My.Resources.ResText_设备标识
        Me.TreeListColumn158.Name = "TreeListColumn158"
        Me.TreeListColumn158.OptionsColumn.AllowEdit = False
        Me.TreeListColumn158.OptionsColumn.AllowMove = False
        Me.TreeListColumn158.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn158.OptionsColumn.AllowSort = False
        Me.TreeListColumn158.OptionsColumn.FixedWidth = True
        Me.TreeListColumn158.OptionsColumn.ReadOnly = True
        Me.TreeListColumn158.Visible = True
        Me.TreeListColumn158.VisibleIndex = 1
        Me.TreeListColumn158.Width = 150
        '
        'TreeListColumn159
        '
        Me.TreeListColumn159.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn159.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn159.Caption = My.Resources.ResText_安装部位
        Me.TreeListColumn159.FieldName = My.Resources.ResText_安装部位
        Me.TreeListColumn159.Name = "TreeListColumn159"
        Me.TreeListColumn159.OptionsColumn.AllowEdit = False
        Me.TreeListColumn159.OptionsColumn.AllowMove = False
        Me.TreeListColumn159.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn159.OptionsColumn.AllowSort = False
        Me.TreeListColumn159.OptionsColumn.FixedWidth = True
        Me.TreeListColumn159.OptionsColumn.ReadOnly = True
        Me.TreeListColumn159.Visible = True
        Me.TreeListColumn159.VisibleIndex = 2
        Me.TreeListColumn159.Width = 150
        '
        'TreeListColumn160
        '
        Me.TreeListColumn160.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn160.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn160.Caption = My.Resources.ResText_楼层
        Me.TreeListColumn160.FieldName = My.Resources.ResText_楼层
        Me.TreeListColumn160.Name = "TreeListColumn160"
        Me.TreeListColumn160.OptionsColumn.AllowEdit = False
        Me.TreeListColumn160.OptionsColumn.AllowMove = False
        Me.TreeListColumn160.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn160.OptionsColumn.AllowSort = False
        Me.TreeListColumn160.OptionsColumn.FixedWidth = True
        Me.TreeListColumn160.OptionsColumn.ReadOnly = True
        Me.TreeListColumn160.Visible = True
        Me.TreeListColumn160.VisibleIndex = 3
        Me.TreeListColumn160.Width = 60
        '
        'TreeListColumn161
        '
        Me.TreeListColumn161.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn161.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn161.Caption = My.Resources.ResText_测点类型
        Me.TreeListColumn161.FieldName = My.Resources.ResText_测点类型
        Me.TreeListColumn161.Name = "TreeListColumn161"
        Me.TreeListColumn161.OptionsColumn.AllowEdit = False
        Me.TreeListColumn161.OptionsColumn.AllowMove = False
        Me.TreeListColumn161.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn161.OptionsColumn.AllowSort = False
        Me.TreeListColumn161.OptionsColumn.FixedWidth = True
        Me.TreeListColumn161.OptionsColumn.ReadOnly = True
        Me.TreeListColumn161.Visible = True
        Me.TreeListColumn161.VisibleIndex = 4
        Me.TreeListColumn161.Width = 180
        '
        'TreeListColumn162
        '
        Me.TreeListColumn162.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn162.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn162.Caption = My.Resources.ResText_MC
        Me.TreeListColumn162.FieldName = My.Resources.ResText_MC
        Me.TreeListColumn162.Name = "TreeListColumn162"
        Me.TreeListColumn162.OptionsColumn.AllowEdit = False
        Me.TreeListColumn162.OptionsColumn.AllowMove = False
        Me.TreeListColumn162.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn162.OptionsColumn.AllowSort = False
        Me.TreeListColumn162.OptionsColumn.ReadOnly = True
        Me.TreeListColumn162.Visible = True
        Me.TreeListColumn162.VisibleIndex = 5
        Me.TreeListColumn162.Width = 197
        '
        'TreeListColumn163
        '
        Me.TreeListColumn163.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn163.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn163.Caption = My.Resources.ResText_数量
        Me.TreeListColumn163.FieldName = My.Resources.ResText_数量
        Me.TreeListColumn163.Name = "TreeListColumn163"
        Me.TreeListColumn163.OptionsColumn.AllowMove = False
        Me.TreeListColumn163.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn163.OptionsColumn.AllowSort = False
        Me.TreeListColumn163.OptionsColumn.ReadOnly = True
        Me.TreeListColumn163.Visible = True
        Me.TreeListColumn163.VisibleIndex = 6
        Me.TreeListColumn163.Width = 72
        '
        'TreeListColumn164
        '
        Me.TreeListColumn164.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn164.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn164.Caption = My.Resources.ResText_信息
        Me.TreeListColumn164.FieldName = My.Resources.ResText_信息
        Me.TreeListColumn164.Name = "TreeListColumn164"
        Me.TreeListColumn164.OptionsColumn.AllowEdit = False
        Me.TreeListColumn164.OptionsColumn.AllowMove = False
        Me.TreeListColumn164.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn164.OptionsColumn.AllowSort = False
        Me.TreeListColumn164.OptionsColumn.ReadOnly = True
        Me.TreeListColumn164.Visible = True
        Me.TreeListColumn164.VisibleIndex = 7
        Me.TreeListColumn164.Width = 120
        '
        'TreeListColumn207
        '
        Me.TreeListColumn207.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn207.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn207.Caption = My.Resources.ResText_IfSelect
        Me.TreeListColumn207.FieldName = My.Resources.ResText_IfSelect
        Me.TreeListColumn207.Name = "TreeListColumn207"
        Me.TreeListColumn207.OptionsColumn.AllowEdit = False
        Me.TreeListColumn207.OptionsColumn.AllowMove = False
        Me.TreeListColumn207.OptionsColumn.AllowSort = False
        Me.TreeListColumn207.OptionsColumn.ReadOnly = True
        Me.TreeListColumn207.Visible = True
        Me.TreeListColumn207.VisibleIndex = 8
        Me.TreeListColumn207.Width = 81
        '
        'TreeListColumn208
        '
        Me.TreeListColumn208.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn208.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn208.Caption = My.Resources.ResText_序号
        Me.TreeListColumn208.FieldName = My.Resources.ResText_序号
        Me.TreeListColumn208.Name = "TreeListColumn208"
        Me.TreeListColumn208.OptionsColumn.AllowEdit = False
        Me.TreeListColumn208.OptionsColumn.AllowMove = False
        Me.TreeListColumn208.OptionsColumn.AllowSort = False
        Me.TreeListColumn208.OptionsColumn.ReadOnly = True
        Me.TreeListColumn208.Visible = True
        Me.TreeListColumn208.VisibleIndex = 9
        Me.TreeListColumn208.Width = 56
        '
        'ssFBFXQD_auto
        '
        Me.ssFBFXQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssFBFXQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusFBFXQD_auto})
        Me.ssFBFXQD_auto.Location = New System.Drawing.Point(3, 149)
        Me.ssFBFXQD_auto.Name = "ssFBFXQD_auto"
        Me.ssFBFXQD_auto.Size = New System.Drawing.Size(272, 22)
        Me.ssFBFXQD_auto.TabIndex = 7
        Me.ssFBFXQD_auto.Text = My.Resources.ResText_空白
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
        Me.TabPage2.Size = New System.Drawing.Size(278, 174)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = My.Resources.ResText_灯具
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 149)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(272, 22)
        Me.StatusStrip2.TabIndex = 8
        Me.StatusStrip2.Text = My.Resources.ResText_空白
        Me.StatusStrip2.Visible = False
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
        Me.TreeList3.Size = New System.Drawing.Size(272, 168)
        Me.TreeList3.TabIndex = 5
        '
        'TreeListColumn165
        '
        Me.TreeListColumn165.Caption = My.Resources.ResText_列
        Me.TreeListColumn165.FieldName = My.Resources.ResText_列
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
        Me.TreeListColumn166.Caption = My.Resources.ResText_设备标识
        Me.TreeListColumn166.FieldName = My.Resources.ResText_设备标识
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
        Me.TreeListColumn167.Caption = My.Resources.ResText_安装部位
        Me.TreeListColumn167.FieldName = My.Resources.ResText_安装部位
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
        Me.TreeListColumn168.Caption = My.Resources.ResText_灯具类型
        Me.TreeListColumn168.FieldName = My.Resources.ResText_灯具类型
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
        Me.TreeListColumn169.Caption = My.Resources.ResText_楼层
        Me.TreeListColumn169.FieldName = My.Resources.ResText_楼层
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
        Me.TreeListColumn170.Caption = My.Resources.ResText_数量
        Me.TreeListColumn170.FieldName = My.Resources.ResText_数量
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
        Me.TreeListColumn171.Caption = My.Resources.ResText_NAME_1_line1
        Me.TreeListColumn171.FieldName = My.Resources.ResText_NAME_1_line1
        Me.TreeListColumn171.Name = "TreeListColumn171"
        '
        'TreeListColumn172
        '
        Me.TreeListColumn172.Caption = My.Resources.ResText_NAME_2_line1
        Me.TreeListColumn172.FieldName = My.Resources.ResText_NAME_2_line1
        Me.TreeListColumn172.Name = "TreeListColumn172"
        '
        'TreeListColumn173
        '
        Me.TreeListColumn173.Caption = My.Resources.ResText_族名称
        Me.TreeListColumn173.FieldName = My.Resources.ResText_族名称
        Me.TreeListColumn173.Name = "TreeListColumn173"
        Me.TreeListColumn173.OptionsColumn.AllowEdit = False
        Me.TreeListColumn173.OptionsColumn.AllowMove = False
        Me.TreeListColumn173.OptionsColumn.AllowSort = False
        Me.TreeListColumn173.OptionsColumn.ReadOnly = True
        Me.TreeListColumn173.Width = 162
        '
        'TreeListColumn174
        '
        Me.TreeListColumn174.Caption = My.Resources.ResText_IfSelect
        Me.TreeListColumn174.FieldName = My.Resources.ResText_IfSelect
        Me.TreeListColumn174.Name = "TreeListColumn174"
        Me.TreeListColumn174.OptionsColumn.AllowEdit = False
        Me.TreeListColumn174.OptionsColumn.AllowMove = False
        Me.TreeListColumn174.OptionsColumn.AllowSort = False
        Me.TreeListColumn174.OptionsColumn.ReadOnly = True
        Me.TreeListColumn174.Width = 162
        '
        'tabCSQD_auto
        '
        Me.tabCSQD_auto.Controls.Add(Me.ssCSQD_auto)
        Me.tabCSQD_auto.Controls.Add(Me.tlCSQD_auto)
        Me.tabCSQD_auto.Location = New System.Drawing.Point(4, 22)
        Me.tabCSQD_auto.Name = "tabCSQD_auto"
        Me.tabCSQD_auto.Size = New System.Drawing.Size(278, 174)
        Me.tabCSQD_auto.TabIndex = 2
        Me.tabCSQD_auto.Text = My.Resources.ResText_插座
        Me.tabCSQD_auto.UseVisualStyleBackColor = True
        '
        'ssCSQD_auto
        '
        Me.ssCSQD_auto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ssCSQD_auto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlstatusCSQD_auto})
        Me.ssCSQD_auto.Location = New System.Drawing.Point(0, 152)
        Me.ssCSQD_auto.Name = "ssCSQD_auto"
        Me.ssCSQD_auto.Size = New System.Drawing.Size(278, 22)
        Me.ssCSQD_auto.TabIndex = 8
        Me.ssCSQD_auto.Text = My.Resources.ResText_空白
        Me.ssCSQD_auto.Visible = False
        '
        'tlstatusCSQD_auto
        '
        Me.tlstatusCSQD_auto.Name = "tlstatusCSQD_auto"
        Me.tlstatusCSQD_auto.Size = New System.Drawing.Size(0, 17)
        '
        'tlCSQD_auto
        '
        Me.tlCSQD_auto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlCSQD_auto.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn175, Me.TreeListColumn176, Me.TreeListColumn177, Me.TreeListColumn178, Me.TreeListColumn179, Me.TreeListColumn180, Me.TreeListColumn181, Me.TreeListColumn182, Me.TreeListColumn209, Me.TreeListColumn210})
        Me.tlCSQD_auto.Cursor = System.Windows.Forms.Cursors.Default
        Me.tlCSQD_auto.Location = New System.Drawing.Point(3, 3)
        Me.tlCSQD_auto.Name = "tlCSQD_auto"
        Me.tlCSQD_auto.Size = New System.Drawing.Size(272, 146)
        Me.tlCSQD_auto.TabIndex = 4
        '
        'TreeListColumn175
        '
        Me.TreeListColumn175.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn175.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn175.Caption = My.Resources.ResText_列
        Me.TreeListColumn175.FieldName = My.Resources.ResText_列
        Me.TreeListColumn175.Name = "TreeListColumn175"
        Me.TreeListColumn175.OptionsColumn.AllowEdit = False
        Me.TreeListColumn175.OptionsColumn.AllowSort = False
        Me.TreeListColumn175.OptionsColumn.FixedWidth = True
        Me.TreeListColumn175.OptionsColumn.ReadOnly = True
        Me.TreeListColumn175.Visible = True
        Me.TreeListColumn175.VisibleIndex = 0
        Me.TreeListColumn175.Width = 60
        '
        'TreeListColumn176
        '
        Me.TreeListColumn176.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn176.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn176.Caption = My.Resources.ResText_设备标识
        Me.TreeListColumn176.FieldName = My.Resources.ResText_设备标识
        Me.TreeListColumn176.Name = "TreeListColumn176"
        Me.TreeListColumn176.OptionsColumn.AllowEdit = False
        Me.TreeListColumn176.OptionsColumn.AllowSort = False
        Me.TreeListColumn176.OptionsColumn.FixedWidth = True
        Me.TreeListColumn176.OptionsColumn.ReadOnly = True
        Me.TreeListColumn176.Visible = True
        Me.TreeListColumn176.VisibleIndex = 1
        Me.TreeListColumn176.Width = 150
        '
        'TreeListColumn177
        '
        Me.TreeListColumn177.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn177.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn177.Caption = My.Resources.ResText_安装部位
        Me.TreeListColumn177.FieldName = My.Resources.ResText_安装部位
        Me.TreeListColumn177.Name = "TreeListColumn177"
        Me.TreeListColumn177.OptionsColumn.AllowEdit = False
        Me.TreeListColumn177.OptionsColumn.AllowSort = False
        Me.TreeListColumn177.OptionsColumn.FixedWidth = True
        Me.TreeListColumn177.OptionsColumn.ReadOnly = True
        Me.TreeListColumn177.Visible = True
        Me.TreeListColumn177.VisibleIndex = 2
        Me.TreeListColumn177.Width = 150
        '
        'TreeListColumn178
        '
        Me.TreeListColumn178.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn178.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn178.Caption = My.Resources.ResText_楼层
        Me.TreeListColumn178.FieldName = My.Resources.ResText_楼层
        Me.TreeListColumn178.Name = "TreeListColumn178"
        Me.TreeListColumn178.OptionsColumn.AllowEdit = False
        Me.TreeListColumn178.OptionsColumn.AllowSort = False
        Me.TreeListColumn178.OptionsColumn.FixedWidth = True
        Me.TreeListColumn178.OptionsColumn.ReadOnly = True
        Me.TreeListColumn178.Visible = True
        Me.TreeListColumn178.VisibleIndex = 3
        Me.TreeListColumn178.Width = 60
        '
        'TreeListColumn179
        '
        Me.TreeListColumn179.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn179.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn179.Caption = My.Resources.ResText_测点类型
        Me.TreeListColumn179.FieldName = My.Resources.ResText_测点类型
        Me.TreeListColumn179.Name = "TreeListColumn179"
        Me.TreeListColumn179.OptionsColumn.AllowEdit = False
        Me.TreeListColumn179.OptionsColumn.AllowSort = False
        Me.TreeListColumn179.OptionsColumn.FixedWidth = True
        Me.TreeListColumn179.OptionsColumn.ReadOnly = True
        Me.TreeListColumn179.Visible = True
        Me.TreeListColumn179.VisibleIndex = 4
        Me.TreeListColumn179.Width = 180
        '
        'TreeListColumn180
        '
        Me.TreeListColumn180.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn180.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn180.Caption = My.Resources.ResText_MC
        Me.TreeListColumn180.FieldName = My.Resources.ResText_MC
        Me.TreeListColumn180.Name = "TreeListColumn180"
        Me.TreeListColumn180.OptionsColumn.AllowEdit = False
        Me.TreeListColumn180.OptionsColumn.AllowSort = False
        Me.TreeListColumn180.OptionsColumn.ReadOnly = True
        Me.TreeListColumn180.Visible = True
        Me.TreeListColumn180.VisibleIndex = 5
        Me.TreeListColumn180.Width = 198
        '
        'TreeListColumn181
        '
        Me.TreeListColumn181.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn181.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn181.Caption = My.Resources.ResText_数量
        Me.TreeListColumn181.FieldName = My.Resources.ResText_数量
        Me.TreeListColumn181.Name = "TreeListColumn181"
        Me.TreeListColumn181.OptionsColumn.AllowEdit = False
        Me.TreeListColumn181.OptionsColumn.AllowMove = False
        Me.TreeListColumn181.OptionsColumn.AllowSort = False
        Me.TreeListColumn181.Visible = True
        Me.TreeListColumn181.VisibleIndex = 6
        Me.TreeListColumn181.Width = 73
        '
        'TreeListColumn182
        '
        Me.TreeListColumn182.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn182.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn182.Caption = My.Resources.ResText_信息
        Me.TreeListColumn182.FieldName = My.Resources.ResText_信息
        Me.TreeListColumn182.Name = "TreeListColumn182"
        Me.TreeListColumn182.OptionsColumn.AllowEdit = False
        Me.TreeListColumn182.OptionsColumn.AllowMove = False
        Me.TreeListColumn182.OptionsColumn.AllowSort = False
        Me.TreeListColumn182.Visible = True
        Me.TreeListColumn182.VisibleIndex = 7
        Me.TreeListColumn182.Width = 121
        '
        'TreeListColumn209
        '
        Me.TreeListColumn209.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn209.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn209.Caption = My.Resources.ResText_IfSelect
        Me.TreeListColumn209.FieldName = My.Resources.ResText_IfSelect
        Me.TreeListColumn209.Name = "TreeListColumn209"
        Me.TreeListColumn209.OptionsColumn.AllowEdit = False
        Me.TreeListColumn209.OptionsColumn.AllowMove = False
        Me.TreeListColumn209.OptionsColumn.AllowSort = False
        Me.TreeListColumn209.Visible = True
        Me.TreeListColumn209.VisibleIndex = 8
        Me.TreeListColumn209.Width = 82
        '
        'TreeListColumn210
        '
        Me.TreeListColumn210.AppearanceHeader.Options.UseTextOptions = True
        Me.TreeListColumn210.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn210.Caption = My.Resources.ResText_序号
        Me.TreeListColumn210.FieldName = My.Resources.ResText_序号
        Me.TreeListColumn210.Name = "TreeListColumn210"
        Me.TreeListColumn210.OptionsColumn.AllowEdit = False
        Me.TreeListColumn210.OptionsColumn.AllowMove = False
        Me.TreeListColumn210.OptionsColumn.AllowSort = False
        Me.TreeListColumn210.Visible = True
        Me.TreeListColumn210.VisibleIndex = 9
        Me.TreeListColumn210.Width = 56
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StatusStrip4)
        Me.TabPage4.Controls.Add(Me.TreeList5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(278, 174)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = My.Resources.ResText_开关
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'StatusStrip4
        '
        Me.StatusStrip4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel4})
        Me.StatusStrip4.Location = New System.Drawing.Point(0, 152)
        Me.StatusStrip4.Name = "StatusStrip4"
        Me.StatusStrip4.Size = New System.Drawing.Size(278, 22)
        Me.StatusStrip4.TabIndex = 8
        Me.StatusStrip4.Text = My.Resources.ResText_空白
        Me.StatusStrip4.Visible = False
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
        Me.TreeList5.Size = New System.Drawing.Size(278, 174)
        Me.TreeList5.TabIndex = 5
        '
        'TreeListColumn183
        '
        Me.TreeListColumn183.Caption = My.Resources.ResText_列
        Me.TreeListColumn183.FieldName = My.Resources.ResText_列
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
        Me.TreeListColumn184.Caption = My.Resources.ResText_设备标识
        Me.TreeListColumn184.FieldName = My.Resources.ResText_设备标识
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
        Me.TreeListColumn185.Caption = My.Resources.ResText_安装部位
        Me.TreeListColumn185.FieldName = My.Resources.ResText_安装部位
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
        Me.TreeListColumn186.Caption = My.Resources.ResText_灯具类型
        Me.TreeListColumn186.FieldName = My.Resources.ResText_灯具类型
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
        Me.TreeListColumn187.Caption = My.Resources.ResText_楼层
        Me.TreeListColumn187.FieldName = My.Resources.ResText_楼层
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
        Me.TreeListColumn188.Caption = My.Resources.ResText_数量
        Me.TreeListColumn188.FieldName = My.Resources.ResText_数量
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
        Me.TreeListColumn189.Caption = My.Resources.ResText_MODELING_SIZE
        Me.TreeListColumn189.FieldName = My.Resources.ResText_MODELING_SIZE
        Me.TreeListColumn189.Name = "TreeListColumn189"
        '
        'TreeListColumn190
        '
        Me.TreeListColumn190.Caption = My.Resources.ResText_MODELING_SIZE_1
        Me.TreeListColumn190.FieldName = My.Resources.ResText_MODELING_SIZE_1
        Me.TreeListColumn190.Name = "TreeListColumn190"
        '
        'TreeListColumn191
        '
        Me.TreeListColumn191.Caption = My.Resources.ResText_族名称
        Me.TreeListColumn191.FieldName = My.Resources.ResText_族名称
        Me.TreeListColumn191.Name = "TreeListColumn191"
        Me.TreeListColumn191.OptionsColumn.AllowEdit = False
        Me.TreeListColumn191.OptionsColumn.AllowMove = False
        Me.TreeListColumn191.OptionsColumn.AllowSort = False
        Me.TreeListColumn191.OptionsColumn.ReadOnly = True
        Me.TreeListColumn191.Width = 177
        '
        'TreeListColumn192
        '
        Me.TreeListColumn192.Caption = My.Resources.ResText_IfSelect
        Me.TreeListColumn192.FieldName = My.Resources.ResText_IfSelect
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
        Me.TabPage5.Size = New System.Drawing.Size(278, 174)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = My.Resources.ResText_配电箱
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'StatusStrip5
        '
        Me.StatusStrip5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.StatusStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel5})
        Me.StatusStrip5.Location = New System.Drawing.Point(0, 152)
        Me.StatusStrip5.Name = "StatusStrip5"
        Me.StatusStrip5.Size = New System.Drawing.Size(278, 22)
        Me.StatusStrip5.TabIndex = 8
        Me.StatusStrip5.Text = My.Resources.ResText_空白
        Me.StatusStrip5.Visible = False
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
        Me.TreeList6.Size = New System.Drawing.Size(278, 174)
        Me.TreeList6.TabIndex = 6
        '
        'TreeListColumn193
        '
        Me.TreeListColumn193.Caption = My.Resources.ResText_列
        Me.TreeListColumn193.FieldName = My.Resources.ResText_列
        Me.TreeListColumn193.Name = "TreeListColumn193"
        Me.TreeListColumn193.OptionsColumn.AllowEdit = False
        Me.TreeListColumn193.OptionsColumn.AllowSort = False
        Me.TreeListColumn193.OptionsColumn.FixedWidth = True
        Me.TreeListColumn193.OptionsColumn.ReadOnly = True
    End Sub

End Class
