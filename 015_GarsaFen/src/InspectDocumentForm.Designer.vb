<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InspectDocumentForm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制桩")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("冲(钻)孔灌注桩")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("沉管灌注桩")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("人工挖孔灌注桩")
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("桩基", New System.Windows.Forms.TreeNode() {TreeNode3, TreeNode4, TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("条形基础(桩承台)")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立基础(桩承台)")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("筏板基础")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础梁")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板防水")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("侧壁防水")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("上口防水")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板后浇带")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集水井")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("设备基础")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基坑开挖")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础", New System.Windows.Forms.TreeNode() {TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18})
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架柱")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("构造柱")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙柱")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱帽")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱", New System.Windows.Forms.TreeNode() {TreeNode20, TreeNode21, TreeNode22, TreeNode23})
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架梁")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("次梁")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立梁")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("连梁")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("暗梁")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯梁")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁", New System.Windows.Forms.TreeNode() {TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30})
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("现浇板")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板", New System.Windows.Forms.TreeNode() {TreeNode32})
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梯段")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯", New System.Windows.Forms.TreeNode() {TreeNode34, TreeNode35})
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体外墙")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体内墙")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼外墙")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼内墙")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖基础")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏板")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏杆")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("幕墙")
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("间壁墙")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙,栏板(杆)", New System.Windows.Forms.TreeNode() {TreeNode37, TreeNode38, TreeNode39, TreeNode40, TreeNode41, TreeNode42, TreeNode43, TreeNode44, TreeNode45})
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("洞")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("飘窗")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("转角飘窗")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门联窗")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门窗洞", New System.Windows.Forms.TreeNode() {TreeNode47, TreeNode48, TreeNode49, TreeNode50, TreeNode51, TreeNode52})
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈梁")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("反梁")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("过梁")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗台")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈,反,过梁", New System.Windows.Forms.TreeNode() {TreeNode54, TreeNode55, TreeNode56, TreeNode57})
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖墙保温")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼墙保温")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁保温")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱保温")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙防水")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙体保温", New System.Windows.Forms.TreeNode() {TreeNode59, TreeNode60, TreeNode61, TreeNode62, TreeNode63})
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼地面")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("内墙面")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("天棚")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立柱面")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙面")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("屋面装饰")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁侧装饰")
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("踢脚线")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙裙")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装饰", New System.Windows.Forms.TreeNode() {TreeNode65, TreeNode66, TreeNode67, TreeNode68, TreeNode69, TreeNode70, TreeNode71, TreeNode72, TreeNode73})
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙脚手架")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("建筑面积")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁板墙后浇带")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("空调板")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("坡道")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("台阶")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("散水")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("地沟")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("腰线")
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("挑檐天沟")
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("泛水")
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("雨篷")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("零星", New System.Windows.Forms.TreeNode() {TreeNode75, TreeNode76, TreeNode77, TreeNode78, TreeNode79, TreeNode80, TreeNode81, TreeNode82, TreeNode83, TreeNode84, TreeNode85, TreeNode86})
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("点构件")
        Dim TreeNode89 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("线构件")
        Dim TreeNode90 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("面构件")
        Dim TreeNode91 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("体构件")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("自定义构件", New System.Windows.Forms.TreeNode() {TreeNode88, TreeNode89, TreeNode90, TreeNode91})
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode7, TreeNode19, TreeNode24, TreeNode31, TreeNode33, TreeNode36, TreeNode46, TreeNode53, TreeNode58, TreeNode64, TreeNode74, TreeNode87})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InspectDocumentForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FloorList = New System.Windows.Forms.CheckedListBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TypeList = New System.Windows.Forms.CheckedListBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Clear = New System.Windows.Forms.Button()
        Me.btnJoin = New System.Windows.Forms.Button()
        Me.InspectGrid = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.InspectGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.FloorList)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(156, 482)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层选择"
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button2.Location = New System.Drawing.Point(84, 450)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(50, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "全不选"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.Location = New System.Drawing.Point(17, 450)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "全选"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FloorList
        '
        Me.FloorList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FloorList.CheckOnClick = True
        Me.FloorList.FormattingEnabled = True
        Me.FloorList.Location = New System.Drawing.Point(5, 70)
        Me.FloorList.Name = "FloorList"
        Me.FloorList.Size = New System.Drawing.Size(145, 356)
        Me.FloorList.TabIndex = 2
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(7, 42)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "选楼层"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 21)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "当前层"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TreeView1)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.TypeList)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Location = New System.Drawing.Point(170, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(162, 482)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "检查类别"
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(6, 22)
        Me.TreeView1.Name = "TreeView1"
        TreeNode3.Name = "节点2"
        TreeNode3.Text = "预制桩"
        TreeNode4.Name = "节点3"
        TreeNode4.Text = "冲(钻)孔灌注桩"
        TreeNode5.Name = "节点4"
        TreeNode5.Text = "沉管灌注桩"
        TreeNode6.Name = "节点5"
        TreeNode6.Text = "人工挖孔灌注桩"
        TreeNode1.Name = "节点1"
        TreeNode1.Text = "桩基"
        TreeNode8.Name = "节点7"
        TreeNode8.Text = "条形基础(桩承台)"
        TreeNode9.Name = "节点8"
        TreeNode9.Text = "独立基础(桩承台)"
        TreeNode10.Name = "节点9"
        TreeNode10.Text = "筏板基础"
        TreeNode11.Name = "节点10"
        TreeNode11.Text = "基础梁"
        TreeNode12.Name = "节点11"
        TreeNode12.Text = "底板防水"
        TreeNode13.Name = "节点12"
        TreeNode13.Text = "侧壁防水"
        TreeNode14.Name = "节点13"
        TreeNode14.Text = "上口防水"
        TreeNode15.Name = "节点14"
        TreeNode15.Text = "底板后浇带"
        TreeNode16.Name = "节点15"
        TreeNode16.Text = "集水井"
        TreeNode17.Name = "节点16"
        TreeNode17.Text = "设备基础"
        TreeNode18.Name = "节点17"
        TreeNode18.Text = "基坑开挖"
        TreeNode7.Name = "节点6"
        TreeNode7.Text = "基础"
        TreeNode20.Name = "节点19"
        TreeNode20.Text = "框架柱"
        TreeNode21.Name = "节点20"
        TreeNode21.Text = "构造柱"
        TreeNode22.Name = "节点21"
        TreeNode22.Text = "墙柱"
        TreeNode23.Name = "节点22"
        TreeNode23.Text = "柱帽"
        TreeNode19.Name = "节点18"
        TreeNode19.Text = "柱"
        TreeNode25.Name = "节点24"
        TreeNode25.Text = "框架梁"
        TreeNode26.Name = "节点25"
        TreeNode26.Text = "次梁"
        TreeNode27.Name = "节点26"
        TreeNode27.Text = "独立梁"
        TreeNode28.Name = "节点27"
        TreeNode28.Text = "连梁"
        TreeNode29.Name = "节点28"
        TreeNode29.Text = "暗梁"
        TreeNode30.Name = "节点29"
        TreeNode30.Text = "楼梯梁"
        TreeNode24.Name = "节点23"
        TreeNode24.Text = "梁"
        TreeNode32.Name = "节点31"
        TreeNode32.Text = "现浇板"
        TreeNode31.Name = "节点30"
        TreeNode31.Text = "板"
        TreeNode34.Name = "节点33"
        TreeNode34.Text = "楼梯"
        TreeNode35.Name = "节点34"
        TreeNode35.Text = "梯段"
        TreeNode33.Name = "节点32"
        TreeNode33.Text = "楼梯"
        TreeNode37.Name = "节点36"
        TreeNode37.Text = "砌体外墙"
        TreeNode38.Name = "节点37"
        TreeNode38.Text = "砌体内墙"
        TreeNode39.Name = "节点38"
        TreeNode39.Text = "砼外墙"
        TreeNode40.Name = "节点39"
        TreeNode40.Text = "砼内墙"
        TreeNode41.Name = "节点40"
        TreeNode41.Text = "砖基础"
        TreeNode42.Name = "节点41"
        TreeNode42.Text = "栏板"
        TreeNode43.Name = "节点42"
        TreeNode43.Text = "栏杆"
        TreeNode44.Name = "节点43"
        TreeNode44.Text = "幕墙"
        TreeNode45.Name = "节点44"
        TreeNode45.Text = "间壁墙"
        TreeNode36.Name = "节点35"
        TreeNode36.Text = "墙,栏板(杆)"
        TreeNode47.Name = "节点46"
        TreeNode47.Text = "门"
        TreeNode48.Name = "节点47"
        TreeNode48.Text = "窗"
        TreeNode49.Name = "节点48"
        TreeNode49.Text = "洞"
        TreeNode50.Name = "节点49"
        TreeNode50.Text = "飘窗"
        TreeNode51.Name = "节点50"
        TreeNode51.Text = "转角飘窗"
        TreeNode52.Name = "节点51"
        TreeNode52.Text = "门联窗"
        TreeNode46.Name = "节点45"
        TreeNode46.Text = "门窗洞"
        TreeNode54.Name = "节点53"
        TreeNode54.Text = "圈梁"
        TreeNode55.Name = "节点54"
        TreeNode55.Text = "反梁"
        TreeNode56.Name = "节点55"
        TreeNode56.Text = "过梁"
        TreeNode57.Name = "节点56"
        TreeNode57.Text = "窗台"
        TreeNode53.Name = "节点52"
        TreeNode53.Text = "圈,反,过梁"
        TreeNode59.Name = "节点58"
        TreeNode59.Text = "砖墙保温"
        TreeNode60.Name = "节点59"
        TreeNode60.Text = "砼墙保温"
        TreeNode61.Name = "节点60"
        TreeNode61.Text = "梁保温"
        TreeNode62.Name = "节点61"
        TreeNode62.Text = "柱保温"
        TreeNode63.Name = "节点62"
        TreeNode63.Text = "外墙防水"
        TreeNode58.Name = "节点57"
        TreeNode58.Text = "墙体保温"
        TreeNode65.Name = "节点64"
        TreeNode65.Text = "楼地面"
        TreeNode66.Name = "节点65"
        TreeNode66.Text = "内墙面"
        TreeNode67.Name = "节点66"
        TreeNode67.Text = "天棚"
        TreeNode68.Name = "节点67"
        TreeNode68.Text = "独立柱面"
        TreeNode69.Name = "节点68"
        TreeNode69.Text = "外墙面"
        TreeNode70.Name = "节点69"
        TreeNode70.Text = "屋面装饰"
        TreeNode71.Name = "节点70"
        TreeNode71.Text = "梁侧装饰"
        TreeNode72.Name = "节点71"
        TreeNode72.Text = "踢脚线"
        TreeNode73.Name = "节点72"
        TreeNode73.Text = "墙裙"
        TreeNode64.Name = "节点63"
        TreeNode64.Text = "装饰"
        TreeNode75.Name = "节点74"
        TreeNode75.Text = "外墙脚手架"
        TreeNode76.Name = "节点75"
        TreeNode76.Text = "建筑面积"
        TreeNode77.Name = "节点76"
        TreeNode77.Text = "梁板墙后浇带"
        TreeNode78.Name = "节点77"
        TreeNode78.Text = "空调板"
        TreeNode79.Name = "节点78"
        TreeNode79.Text = "坡道"
        TreeNode80.Name = "节点79"
        TreeNode80.Text = "台阶"
        TreeNode81.Name = "节点80"
        TreeNode81.Text = "散水"
        TreeNode82.Name = "节点81"
        TreeNode82.Text = "地沟"
        TreeNode83.Name = "节点82"
        TreeNode83.Text = "腰线"
        TreeNode84.Name = "节点83"
        TreeNode84.Text = "挑檐天沟"
        TreeNode85.Name = "节点84"
        TreeNode85.Text = "泛水"
        TreeNode86.Name = "节点85"
        TreeNode86.Text = "雨篷"
        TreeNode74.Name = "节点73"
        TreeNode74.Text = "零星"
        TreeNode88.Name = "节点87"
        TreeNode88.Text = "点构件"
        TreeNode89.Name = "节点88"
        TreeNode89.Text = "线构件"
        TreeNode90.Name = "节点89"
        TreeNode90.Text = "面构件"
        TreeNode91.Name = "节点90"
        TreeNode91.Text = "体构件"
        TreeNode87.Name = "节点86"
        TreeNode87.Text = "自定义构件"
        TreeNode2.Name = "节点0"
        TreeNode2.Text = "全部"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode2})
        Me.TreeView1.Size = New System.Drawing.Size(150, 423)
        Me.TreeView1.TabIndex = 10
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button3.Location = New System.Drawing.Point(90, 450)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(50, 23)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "全清"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TypeList
        '
        Me.TypeList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TypeList.CheckOnClick = True
        Me.TypeList.FormattingEnabled = True
        Me.TypeList.Items.AddRange(New Object() {"柱", "墙", "梁", "板", "门窗洞", "基础"})
        Me.TypeList.Location = New System.Drawing.Point(6, 22)
        Me.TypeList.Name = "TypeList"
        Me.TypeList.Size = New System.Drawing.Size(150, 420)
        Me.TypeList.TabIndex = 5
        Me.TypeList.Visible = False
        '
        'Button4
        '
        Me.Button4.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button4.Location = New System.Drawing.Point(23, 450)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(50, 23)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "全选"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(14, 499)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(60, 23)
        Me.Btn_OK.TabIndex = 7
        Me.Btn_OK.Text = "检查"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Clear
        '
        Me.Btn_Clear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Clear.Location = New System.Drawing.Point(92, 499)
        Me.Btn_Clear.Name = "Btn_Clear"
        Me.Btn_Clear.Size = New System.Drawing.Size(60, 23)
        Me.Btn_Clear.TabIndex = 8
        Me.Btn_Clear.Text = "取消"
        Me.Btn_Clear.UseVisualStyleBackColor = True
        '
        'btnJoin
        '
        Me.btnJoin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnJoin.Location = New System.Drawing.Point(14, 528)
        Me.btnJoin.Name = "btnJoin"
        Me.btnJoin.Size = New System.Drawing.Size(143, 23)
        Me.btnJoin.TabIndex = 9
        Me.btnJoin.Text = "一键连接构件 "
        Me.btnJoin.UseVisualStyleBackColor = True
        '
        'InspectGrid
        '
        Me.InspectGrid.AllowUserToAddRows = False
        Me.InspectGrid.AllowUserToResizeRows = False
        Me.InspectGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InspectGrid.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.InspectGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.InspectGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.InspectGrid.Location = New System.Drawing.Point(6, 21)
        Me.InspectGrid.MultiSelect = False
        Me.InspectGrid.Name = "InspectGrid"
        Me.InspectGrid.RowHeadersVisible = False
        Me.InspectGrid.RowTemplate.Height = 23
        Me.InspectGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.InspectGrid.Size = New System.Drawing.Size(0, 452)
        Me.InspectGrid.TabIndex = 6
        '
        'Column1
        '
        Me.Column1.DividerWidth = 1
        Me.Column1.Frozen = True
        Me.Column1.HeaderText = "选择"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 55
        '
        'Column2
        '
        Me.Column2.DividerWidth = 1
        Me.Column2.HeaderText = "检查项"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.DividerWidth = 1
        Me.Column3.HeaderText = "描述"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "精度值"
        Me.Column4.Name = "Column4"
        Me.Column4.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.InspectGrid)
        Me.GroupBox3.Location = New System.Drawing.Point(338, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(0, 482)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "检查内容"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(193, 499)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "查重"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'InspectDocumentForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(168, 560)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.btnJoin)
        Me.Controls.Add(Me.Btn_Clear)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InspectDocumentForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "模型检查"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.InspectGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents FloorList As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Clear As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents btnJoin As System.Windows.Forms.Button
    Friend WithEvents InspectGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents TypeList As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
End Class
