Partial Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FaceSelectionFrm))
        Me.btnCacel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.dgvInfo = New System.Windows.Forms.DataGridView()
        Me.colCountItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSelect = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colClassname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSame = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbtnType = New System.Windows.Forms.RadioButton()
        Me.rbtnInstance = New System.Windows.Forms.RadioButton()
        Me.btnCancelIsolate = New System.Windows.Forms.Button()
        Me.cboxElem = New System.Windows.Forms.ComboBox()
        Me.btnBxBox = New System.Windows.Forms.Button()
        Me.btnIsolate = New System.Windows.Forms.Button()
        Me.dgvType = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsType = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.定位ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.AxEWdraw1 = New AxEWDRAWLib.AxEWdraw()
        Me.btnCenter = New System.Windows.Forms.Button()
        Me.btnTranslate = New System.Windows.Forms.Button()
        Me.btnRotate = New System.Windows.Forms.Button()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.chkTopMost = New System.Windows.Forms.CheckBox()
        Me.lklblHelp = New System.Windows.Forms.LinkLabel()
        Me.cBoxView = New System.Windows.Forms.ComboBox()
        Me.lblView = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgvInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsType.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.AxEWdraw1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCacel
        '
        Me.btnCacel.Location = New System.Drawing.Point(614, 5)
        Me.btnCacel.Name = "btnCacel"
        Me.btnCacel.Size = New System.Drawing.Size(75, 23)
        Me.btnCacel.TabIndex = 3
        Me.btnCacel.Text = "取消"
        Me.btnCacel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(533, 5)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "应用"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'dgvInfo
        '
        Me.dgvInfo.AllowUserToAddRows = False
        Me.dgvInfo.AllowUserToDeleteRows = False
        Me.dgvInfo.AllowUserToOrderColumns = True
        Me.dgvInfo.AllowUserToResizeColumns = False
        Me.dgvInfo.AllowUserToResizeRows = False
        Me.dgvInfo.BackgroundColor = System.Drawing.Color.White
        Me.dgvInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCountItem, Me.Column2, Me.colSelect, Me.Column1, Me.colDelete, Me.colClassname})
        Me.dgvInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvInfo.GridColor = System.Drawing.SystemColors.Control
        Me.dgvInfo.Location = New System.Drawing.Point(3, 17)
        Me.dgvInfo.MultiSelect = False
        Me.dgvInfo.Name = "dgvInfo"
        Me.dgvInfo.RowHeadersVisible = False
        Me.dgvInfo.RowTemplate.Height = 23
        Me.dgvInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvInfo.Size = New System.Drawing.Size(440, 275)
        Me.dgvInfo.TabIndex = 0
        '
        'colCountItem
        '
        Me.colCountItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colCountItem.HeaderText = "序号"
        Me.colCountItem.Name = "colCountItem"
        '
        'Column2
        '
        Me.Column2.HeaderText = "名称"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 55
        '
        'colSelect
        '
        Me.colSelect.HeaderText = "选择部位"
        Me.colSelect.Name = "colSelect"
        Me.colSelect.ToolTipText = "选择设置部位"
        Me.colSelect.Width = 90
        '
        'Column1
        '
        Me.Column1.HeaderText = "添加阴影"
        Me.Column1.Name = "Column1"
        Me.Column1.ToolTipText = "为选定构件添加透明阴影"
        Me.Column1.Width = 90
        '
        'colDelete
        '
        Me.colDelete.HeaderText = "删除阴影"
        Me.colDelete.Name = "colDelete"
        Me.colDelete.ToolTipText = "删除添加的阴影及隐藏构件"
        Me.colDelete.Width = 90
        '
        'colClassname
        '
        Me.colClassname.HeaderText = "类名"
        Me.colClassname.Name = "colClassname"
        Me.colClassname.Visible = False
        '
        'btnSame
        '
        Me.btnSame.Location = New System.Drawing.Point(169, 3)
        Me.btnSame.Name = "btnSame"
        Me.btnSame.Size = New System.Drawing.Size(109, 23)
        Me.btnSame.TabIndex = 1
        Me.btnSame.Text = "同步打印参数"
        Me.btnSame.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtnType)
        Me.GroupBox1.Controls.Add(Me.rbtnInstance)
        Me.GroupBox1.Controls.Add(Me.btnCancelIsolate)
        Me.GroupBox1.Controls.Add(Me.cboxElem)
        Me.GroupBox1.Controls.Add(Me.btnBxBox)
        Me.GroupBox1.Controls.Add(Me.btnIsolate)
        Me.GroupBox1.Controls.Add(Me.dgvType)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 151)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "阴影隐藏设置"
        '
        'rbtnType
        '
        Me.rbtnType.AutoSize = True
        Me.rbtnType.Location = New System.Drawing.Point(97, 128)
        Me.rbtnType.Name = "rbtnType"
        Me.rbtnType.Size = New System.Drawing.Size(83, 16)
        Me.rbtnType.TabIndex = 2
        Me.rbtnType.Text = "按类型隐藏"
        Me.rbtnType.UseVisualStyleBackColor = True
        '
        'rbtnInstance
        '
        Me.rbtnInstance.AutoSize = True
        Me.rbtnInstance.Checked = True
        Me.rbtnInstance.Location = New System.Drawing.Point(8, 128)
        Me.rbtnInstance.Name = "rbtnInstance"
        Me.rbtnInstance.Size = New System.Drawing.Size(83, 16)
        Me.rbtnInstance.TabIndex = 1
        Me.rbtnInstance.TabStop = True
        Me.rbtnInstance.Text = "按实例隐藏"
        Me.rbtnInstance.UseVisualStyleBackColor = True
        '
        'btnCancelIsolate
        '
        Me.btnCancelIsolate.Location = New System.Drawing.Point(284, 75)
        Me.btnCancelIsolate.Name = "btnCancelIsolate"
        Me.btnCancelIsolate.Size = New System.Drawing.Size(154, 23)
        Me.btnCancelIsolate.TabIndex = 4
        Me.btnCancelIsolate.Text = "取消按类型隐藏或隐藏构件"
        Me.btnCancelIsolate.UseVisualStyleBackColor = True
        '
        'cboxElem
        '
        Me.cboxElem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxElem.FormattingEnabled = True
        Me.cboxElem.Location = New System.Drawing.Point(284, 102)
        Me.cboxElem.Name = "cboxElem"
        Me.cboxElem.Size = New System.Drawing.Size(154, 20)
        Me.cboxElem.TabIndex = 3
        '
        'btnBxBox
        '
        Me.btnBxBox.Location = New System.Drawing.Point(284, 48)
        Me.btnBxBox.Name = "btnBxBox"
        Me.btnBxBox.Size = New System.Drawing.Size(154, 23)
        Me.btnBxBox.TabIndex = 2
        Me.btnBxBox.Text = "按范围隐藏或隐藏构件"
        Me.btnBxBox.UseVisualStyleBackColor = True
        '
        'btnIsolate
        '
        Me.btnIsolate.Location = New System.Drawing.Point(284, 21)
        Me.btnIsolate.Name = "btnIsolate"
        Me.btnIsolate.Size = New System.Drawing.Size(154, 23)
        Me.btnIsolate.TabIndex = 1
        Me.btnIsolate.Text = "按类型隐藏或隐藏构件"
        Me.btnIsolate.UseVisualStyleBackColor = True
        '
        'dgvType
        '
        Me.dgvType.AllowUserToAddRows = False
        Me.dgvType.AllowUserToDeleteRows = False
        Me.dgvType.AllowUserToResizeColumns = False
        Me.dgvType.AllowUserToResizeRows = False
        Me.dgvType.BackgroundColor = System.Drawing.Color.White
        Me.dgvType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvType.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvType.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3})
        Me.dgvType.ContextMenuStrip = Me.cmsType
        Me.dgvType.Location = New System.Drawing.Point(7, 20)
        Me.dgvType.Name = "dgvType"
        Me.dgvType.ReadOnly = True
        Me.dgvType.RowHeadersVisible = False
        Me.dgvType.RowTemplate.Height = 23
        Me.dgvType.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvType.Size = New System.Drawing.Size(271, 102)
        Me.dgvType.TabIndex = 0
        '
        'Column3
        '
        Me.Column3.HeaderText = "类名"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 268
        '
        'cmsType
        '
        Me.cmsType.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.定位ToolStripMenuItem})
        Me.cmsType.Name = "cmsType"
        Me.cmsType.Size = New System.Drawing.Size(101, 26)
        '
        '定位ToolStripMenuItem
        '
        Me.定位ToolStripMenuItem.Name = "定位ToolStripMenuItem"
        Me.定位ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.定位ToolStripMenuItem.Text = "定位"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer5)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(693, 477)
        Me.SplitContainer2.SplitterDistance = 246
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.AxEWdraw1)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.btnCenter)
        Me.SplitContainer5.Panel2.Controls.Add(Me.btnTranslate)
        Me.SplitContainer5.Panel2.Controls.Add(Me.btnRotate)
        Me.SplitContainer5.Size = New System.Drawing.Size(246, 477)
        Me.SplitContainer5.SplitterDistance = 445
        Me.SplitContainer5.SplitterWidth = 1
        Me.SplitContainer5.TabIndex = 0
        '
        'AxEWdraw1
        '
        Me.AxEWdraw1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AxEWdraw1.Enabled = True
        Me.AxEWdraw1.Location = New System.Drawing.Point(0, 0)
        Me.AxEWdraw1.Name = "AxEWdraw1"
        Me.AxEWdraw1.OcxState = CType(resources.GetObject("AxEWdraw1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxEWdraw1.Size = New System.Drawing.Size(246, 445)
        Me.AxEWdraw1.TabIndex = 0
        '
        'btnCenter
        '
        Me.btnCenter.Location = New System.Drawing.Point(165, 3)
        Me.btnCenter.Name = "btnCenter"
        Me.btnCenter.Size = New System.Drawing.Size(75, 23)
        Me.btnCenter.TabIndex = 7
        Me.btnCenter.Text = "中心"
        Me.btnCenter.UseVisualStyleBackColor = True
        '
        'btnTranslate
        '
        Me.btnTranslate.Location = New System.Drawing.Point(3, 3)
        Me.btnTranslate.Name = "btnTranslate"
        Me.btnTranslate.Size = New System.Drawing.Size(75, 23)
        Me.btnTranslate.TabIndex = 6
        Me.btnTranslate.Text = "漫游视图"
        Me.btnTranslate.UseVisualStyleBackColor = True
        '
        'btnRotate
        '
        Me.btnRotate.Location = New System.Drawing.Point(84, 3)
        Me.btnRotate.Name = "btnRotate"
        Me.btnRotate.Size = New System.Drawing.Size(75, 23)
        Me.btnRotate.TabIndex = 5
        Me.btnRotate.Text = "旋转视图"
        Me.btnRotate.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Size = New System.Drawing.Size(446, 477)
        Me.SplitContainer3.SplitterDistance = 151
        Me.SplitContainer3.SplitterWidth = 1
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnClear)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnDel)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnCopy)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnNew)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnSame)
        Me.SplitContainer4.Size = New System.Drawing.Size(446, 325)
        Me.SplitContainer4.SplitterDistance = 295
        Me.SplitContainer4.SplitterWidth = 1
        Me.SplitContainer4.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dgvInfo)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(446, 295)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "阴影及隐藏设置"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(365, 2)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 6
        Me.btnClear.Text = "清空阴影"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(284, 3)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(75, 23)
        Me.btnDel.TabIndex = 5
        Me.btnDel.Text = "删除选行"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(88, 3)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnCopy.TabIndex = 5
        Me.btnCopy.Text = "复制设置"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(7, 3)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 5
        Me.btnNew.Text = "新建设置"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 1)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkTopMost)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lklblHelp)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cBoxView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCacel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnApply)
        Me.SplitContainer1.Size = New System.Drawing.Size(693, 514)
        Me.SplitContainer1.SplitterDistance = 477
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 16
        '
        'chkTopMost
        '
        Me.chkTopMost.AutoSize = True
        Me.chkTopMost.Checked = True
        Me.chkTopMost.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTopMost.Location = New System.Drawing.Point(373, 10)
        Me.chkTopMost.Name = "chkTopMost"
        Me.chkTopMost.Size = New System.Drawing.Size(72, 16)
        Me.chkTopMost.TabIndex = 8
        Me.chkTopMost.Text = "窗口置顶"
        Me.chkTopMost.UseVisualStyleBackColor = True
        '
        'lklblHelp
        '
        Me.lklblHelp.AutoSize = True
        Me.lklblHelp.Location = New System.Drawing.Point(254, 12)
        Me.lklblHelp.Name = "lklblHelp"
        Me.lklblHelp.Size = New System.Drawing.Size(53, 12)
        Me.lklblHelp.TabIndex = 7
        Me.lklblHelp.TabStop = True
        Me.lklblHelp.Text = "操作帮助"
        Me.ToolTip1.SetToolTip(Me.lklblHelp, "点击此处，查看帮助")
        '
        'cBoxView
        '
        Me.cBoxView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cBoxView.FormattingEnabled = True
        Me.cBoxView.Items.AddRange(New Object() {"南立面", "南剖面", "西南轴测图", "东南轴测图", "北立面", "北剖面", "西北轴侧图", "东北轴测图", "西立面", "东立面"})
        Me.cBoxView.Location = New System.Drawing.Point(47, 7)
        Me.cBoxView.Name = "cBoxView"
        Me.cBoxView.Size = New System.Drawing.Size(193, 20)
        Me.cBoxView.TabIndex = 6
        '
        'lblView
        '
        Me.lblView.AutoSize = True
        Me.lblView.Location = New System.Drawing.Point(9, 11)
        Me.lblView.Name = "lblView"
        Me.lblView.Size = New System.Drawing.Size(41, 12)
        Me.lblView.TabIndex = 5
        Me.lblView.Text = "三维视图"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(451, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipTitle = "操作帮助"
        '
        'FaceSelectionFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(700, 518)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FaceSelectionFrm"
        Me.ShowIcon = False
        Me.Text = "隐藏阴影设置"
        CType(Me.dgvInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsType.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.AxEWdraw1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
