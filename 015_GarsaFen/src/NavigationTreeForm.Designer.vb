<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavigationTreeForm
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("轴网")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("参照平面")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("绘制轴网")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("轴网转化")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("轴线1", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱转化")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7})
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙在柱内相交")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置电梯井壁")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙转化")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙", New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode10, TreeNode11, TreeNode12})
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("洞口")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("表转化")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门窗转化")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门窗洞", New System.Windows.Forms.TreeNode() {TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18})
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁在柱内相交")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("合并梁")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("手动设置单梁")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("自动设置单梁")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁名称转化")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁转化")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁", New System.Windows.Forms.TreeNode() {TreeNode20, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26})
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼板")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("生成楼板")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼板垂直开洞")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼板按面开洞")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼板分割")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板", New System.Windows.Forms.TreeNode() {TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32})
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯", New System.Windows.Forms.TreeNode() {TreeNode34})
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置构造柱")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置过梁")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置圈梁")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置窗台")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置反梁")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈、反、过梁", New System.Windows.Forms.TreeNode() {TreeNode36, TreeNode37, TreeNode38, TreeNode39, TreeNode40})
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("房间")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置房间")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置天棚")
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置楼地面")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置踢脚")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置内墙面")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置墙裙")
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置外墙面")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置柱面")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁侧装饰")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装饰", New System.Windows.Forms.TreeNode() {TreeNode42, TreeNode43, TreeNode44, TreeNode45, TreeNode46, TreeNode47, TreeNode48, TreeNode49, TreeNode50, TreeNode51})
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置屋面")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置屋面起卷")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("屋面", New System.Windows.Forms.TreeNode() {TreeNode53, TreeNode54})
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置墙保温")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置柱保温")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置梁保温")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("保温", New System.Windows.Forms.TreeNode() {TreeNode56, TreeNode57, TreeNode58})
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置外墙防水")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("侧壁防水")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板防水")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("上口防水")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置楼地面起卷")
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("防水", New System.Windows.Forms.TreeNode() {TreeNode60, TreeNode61, TreeNode62, TreeNode63, TreeNode64})
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立基础")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础梁")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("筏板基础")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("生成底板")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立基础转化")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础梁转化")
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置基坑大开挖")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置垫层")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置砖模")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置坑槽土方")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础", New System.Windows.Forms.TreeNode() {TreeNode66, TreeNode67, TreeNode68, TreeNode69, TreeNode70, TreeNode71, TreeNode72, TreeNode73, TreeNode74, TreeNode75})
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置建筑面积")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("布置脚手架")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("后浇带")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("坡道")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏杆扶手")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("台阶")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("腰线")
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("其它", New System.Windows.Forms.TreeNode() {TreeNode77, TreeNode78, TreeNode79, TreeNode80, TreeNode81, TreeNode82, TreeNode83})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NavigationTreeForm))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Button3 = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 3)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(44, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "展开"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(60, 3)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(44, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "收缩"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.DataGridView1.Location = New System.Drawing.Point(136, 33)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(185, 619)
        Me.DataGridView1.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.HeaderText = "ID"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Visible = False
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.FillWeight = 109.1763!
        Me.Column2.HeaderText = "名称"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.FillWeight = 84.2247!
        Me.Column3.HeaderText = "描述"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Visible = False
        '
        'Column4
        '
        Me.Column4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column4.FillWeight = 106.599!
        Me.Column4.HeaderText = "族名称"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Indent = 5
        Me.TreeView1.ItemHeight = 20
        Me.TreeView1.Location = New System.Drawing.Point(1, 33)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "节点1"
        TreeNode1.Text = "轴网"
        TreeNode2.Name = "节点2"
        TreeNode2.Text = "参照平面"
        TreeNode3.Name = "节点3"
        TreeNode3.Text = "绘制轴网"
        TreeNode4.Name = "节点4"
        TreeNode4.Text = "轴网转化"
        TreeNode5.Checked = True
        TreeNode5.Name = "节点0"
        TreeNode5.Text = "轴线1"
        TreeNode6.Name = "节点6"
        TreeNode6.Text = "柱"
        TreeNode7.Name = "节点7"
        TreeNode7.Text = "柱转化"
        TreeNode8.Name = " 节点5"
        TreeNode8.Text = "柱"
        TreeNode9.Name = "节点9"
        TreeNode9.Text = "墙"
        TreeNode10.Name = "节点10"
        TreeNode10.Text = "墙在柱内相交"
        TreeNode11.Name = "节点11"
        TreeNode11.Text = "布置电梯井壁"
        TreeNode12.Name = "节点12"
        TreeNode12.Text = "墙转化"
        TreeNode13.Name = "节点8"
        TreeNode13.Text = "墙"
        TreeNode14.Name = "节点14"
        TreeNode14.Text = "门"
        TreeNode15.Name = "节点15"
        TreeNode15.Text = "窗"
        TreeNode16.Name = "节点16"
        TreeNode16.Text = "洞口"
        TreeNode17.Name = "节点17"
        TreeNode17.Text = "表转化"
        TreeNode18.Name = "节点18"
        TreeNode18.Text = "门窗转化"
        TreeNode19.Name = "节点13"
        TreeNode19.Text = "门窗洞"
        TreeNode20.Name = "节点20"
        TreeNode20.Text = "梁"
        TreeNode21.Name = "节点21"
        TreeNode21.Text = "梁在柱内相交"
        TreeNode22.Name = "节点22"
        TreeNode22.Text = "合并梁"
        TreeNode23.Name = "节点23"
        TreeNode23.Text = "手动设置单梁"
        TreeNode24.Name = "节点24"
        TreeNode24.Text = "自动设置单梁"
        TreeNode25.Name = "节点25"
        TreeNode25.Text = "梁名称转化"
        TreeNode26.Name = "节点26"
        TreeNode26.Text = "梁转化"
        TreeNode27.Name = "节点19"
        TreeNode27.Text = "梁"
        TreeNode28.Name = "节点28"
        TreeNode28.Text = "楼板"
        TreeNode29.Name = "节点29"
        TreeNode29.Text = "生成楼板"
        TreeNode30.Name = "节点30"
        TreeNode30.Text = "楼板垂直开洞"
        TreeNode31.Name = "节点31"
        TreeNode31.Text = "楼板按面开洞"
        TreeNode32.Name = "节点32"
        TreeNode32.Text = "楼板分割"
        TreeNode33.Name = "节点27"
        TreeNode33.Text = "板"
        TreeNode34.Name = "节点34"
        TreeNode34.Text = "楼梯"
        TreeNode35.Name = "节点33"
        TreeNode35.Text = "楼梯"
        TreeNode36.Name = "节点36"
        TreeNode36.Text = "布置构造柱"
        TreeNode37.Name = "节点37"
        TreeNode37.Text = "布置过梁"
        TreeNode38.Name = "节点38"
        TreeNode38.Text = "布置圈梁"
        TreeNode39.Name = "节点39"
        TreeNode39.Text = "布置窗台"
        TreeNode40.Name = "节点40"
        TreeNode40.Text = "布置反梁"
        TreeNode41.Name = "节点35"
        TreeNode41.Text = "圈、反、过梁"
        TreeNode42.Name = "节点42"
        TreeNode42.Text = "房间"
        TreeNode43.Name = "节点43"
        TreeNode43.Text = "布置房间"
        TreeNode44.Name = "节点44"
        TreeNode44.Text = "布置天棚"
        TreeNode45.Name = "节点45"
        TreeNode45.Text = "布置楼地面"
        TreeNode46.Name = "节点46"
        TreeNode46.Text = "布置踢脚"
        TreeNode47.Name = "节点47"
        TreeNode47.Text = "布置内墙面"
        TreeNode48.Name = "节点48"
        TreeNode48.Text = "布置墙裙"
        TreeNode49.Name = "节点49"
        TreeNode49.Text = "布置外墙面"
        TreeNode50.Name = "节点50"
        TreeNode50.Text = "布置柱面"
        TreeNode51.Name = "节点51"
        TreeNode51.Text = "梁侧装饰"
        TreeNode52.Name = "节点41"
        TreeNode52.Text = "装饰"
        TreeNode53.Name = "节点53"
        TreeNode53.Text = "布置屋面"
        TreeNode54.Name = "节点54"
        TreeNode54.Text = "布置屋面起卷"
        TreeNode55.Name = "节点52"
        TreeNode55.Text = "屋面"
        TreeNode56.Name = "节点56"
        TreeNode56.Text = "布置墙保温"
        TreeNode57.Name = "节点57"
        TreeNode57.Text = "布置柱保温"
        TreeNode58.Name = "节点58"
        TreeNode58.Text = "布置梁保温"
        TreeNode59.Name = "节点55"
        TreeNode59.Text = "保温"
        TreeNode60.Name = "节点60"
        TreeNode60.Text = "布置外墙防水"
        TreeNode61.Name = "节点61"
        TreeNode61.Text = "侧壁防水"
        TreeNode62.Name = "节点62"
        TreeNode62.Text = "底板防水"
        TreeNode63.Name = "节点63"
        TreeNode63.Text = "上口防水"
        TreeNode64.Name = "节点64"
        TreeNode64.Text = "布置楼地面起卷"
        TreeNode65.Name = "节点59"
        TreeNode65.Text = "防水"
        TreeNode66.Name = "节点66"
        TreeNode66.Text = "独立基础"
        TreeNode67.Name = "节点67"
        TreeNode67.Text = "基础梁"
        TreeNode68.Name = "节点68"
        TreeNode68.Text = "筏板基础"
        TreeNode69.Name = "节点69"
        TreeNode69.Text = "生成底板"
        TreeNode70.Name = "节点70"
        TreeNode70.Text = "独立基础转化"
        TreeNode71.Name = "节点71"
        TreeNode71.Text = "基础梁转化"
        TreeNode72.Name = "节点72"
        TreeNode72.Text = "布置基坑大开挖"
        TreeNode73.Name = "节点73"
        TreeNode73.Text = "布置垫层"
        TreeNode74.Name = "节点74"
        TreeNode74.Text = "布置砖模"
        TreeNode75.Name = "节点75"
        TreeNode75.Text = "布置坑槽土方"
        TreeNode76.Name = "节点65"
        TreeNode76.Text = "基础"
        TreeNode77.Name = "节点77"
        TreeNode77.Text = "布置建筑面积"
        TreeNode78.Name = "节点78"
        TreeNode78.Text = "布置脚手架"
        TreeNode79.Name = "节点79"
        TreeNode79.Text = "后浇带"
        TreeNode80.Name = "节点80"
        TreeNode80.Text = "坡道"
        TreeNode81.Name = "节点81"
        TreeNode81.Text = "栏杆扶手"
        TreeNode82.Name = "节点82"
        TreeNode82.Text = "台阶"
        TreeNode83.Name = "节点83"
        TreeNode83.Text = "腰线"
        TreeNode84.Name = "节点76"
        TreeNode84.Text = "其它"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode8, TreeNode13, TreeNode19, TreeNode27, TreeNode33, TreeNode35, TreeNode41, TreeNode52, TreeNode55, TreeNode59, TreeNode65, TreeNode76, TreeNode84})
        Me.TreeView1.ShowLines = False
        Me.TreeView1.Size = New System.Drawing.Size(129, 619)
        Me.TreeView1.TabIndex = 0
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(136, 3)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(77, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "编辑类型"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = True
        '
        'NavigationTreeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 653)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(339, 661)
        Me.Name = "NavigationTreeForm"
        Me.ShowIcon = False
        Me.Text = "导航树"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
