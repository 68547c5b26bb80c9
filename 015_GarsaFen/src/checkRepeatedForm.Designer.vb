<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class checkRepeatedForm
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
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制桩")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("冲(钻)孔灌注桩")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("沉管灌注桩")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("人工挖孔灌注桩")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("桩基", New System.Windows.Forms.TreeNode() {TreeNode50, TreeNode51, TreeNode52, TreeNode53})
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("条形基础(桩承台)")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立基础(桩承台)")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("筏板基础")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础梁")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板防水")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("侧壁防水")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("上口防水")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板后浇带")
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集水井")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("设备基础")
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基坑开挖")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础", New System.Windows.Forms.TreeNode() {TreeNode55, TreeNode56, TreeNode57, TreeNode58, TreeNode59, TreeNode60, TreeNode61, TreeNode62, TreeNode63, TreeNode64, TreeNode65})
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架柱")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("构造柱")
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙柱")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱帽")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱", New System.Windows.Forms.TreeNode() {TreeNode67, TreeNode68, TreeNode69, TreeNode70})
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架梁")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("次梁")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立梁")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("连梁")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("暗梁")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯梁")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁", New System.Windows.Forms.TreeNode() {TreeNode72, TreeNode73, TreeNode74, TreeNode75, TreeNode76, TreeNode77})
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("现浇板")
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板", New System.Windows.Forms.TreeNode() {TreeNode79})
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梯段")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯", New System.Windows.Forms.TreeNode() {TreeNode81, TreeNode82})
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体外墙")
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体内墙")
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼外墙")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼内墙")
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖基础")
        Dim TreeNode89 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏板")
        Dim TreeNode90 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏杆")
        Dim TreeNode91 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("幕墙")
        Dim TreeNode92 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("间壁墙")
        Dim TreeNode93 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙,栏板(杆)", New System.Windows.Forms.TreeNode() {TreeNode84, TreeNode85, TreeNode86, TreeNode87, TreeNode88, TreeNode89, TreeNode90, TreeNode91, TreeNode92})
        Dim TreeNode94 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制柱")
        Dim TreeNode95 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制梁")
        Dim TreeNode96 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制外墙")
        Dim TreeNode97 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制内墙")
        Dim TreeNode98 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制女儿墙")
        Dim TreeNode99 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制板")
        Dim TreeNode100 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制阳台板")
        Dim TreeNode101 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制空调板")
        Dim TreeNode102 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制飘窗")
        Dim TreeNode103 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制楼梯")
        Dim TreeNode104 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装配式", New System.Windows.Forms.TreeNode() {TreeNode94, TreeNode95, TreeNode96, TreeNode97, TreeNode98, TreeNode99, TreeNode100, TreeNode101, TreeNode102, TreeNode103})
        Dim TreeNode105 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门")
        Dim TreeNode106 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode107 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("洞")
        Dim TreeNode108 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("飘窗")
        Dim TreeNode109 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("转角飘窗")
        Dim TreeNode110 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门联窗")
        Dim TreeNode111 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门窗洞", New System.Windows.Forms.TreeNode() {TreeNode105, TreeNode106, TreeNode107, TreeNode108, TreeNode109, TreeNode110})
        Dim TreeNode112 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈梁")
        Dim TreeNode113 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("反梁")
        Dim TreeNode114 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("过梁")
        Dim TreeNode115 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗台")
        Dim TreeNode116 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈,反,过梁", New System.Windows.Forms.TreeNode() {TreeNode112, TreeNode113, TreeNode114, TreeNode115})
        Dim TreeNode117 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖墙保温")
        Dim TreeNode118 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼墙保温")
        Dim TreeNode119 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁保温")
        Dim TreeNode120 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱保温")
        Dim TreeNode121 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙防水")
        Dim TreeNode122 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙体保温", New System.Windows.Forms.TreeNode() {TreeNode117, TreeNode118, TreeNode119, TreeNode120, TreeNode121})
        Dim TreeNode123 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼地面")
        Dim TreeNode124 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("内墙面")
        Dim TreeNode125 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("天棚")
        Dim TreeNode126 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立柱面")
        Dim TreeNode127 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙面")
        Dim TreeNode128 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("屋面装饰")
        Dim TreeNode129 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁侧装饰")
        Dim TreeNode130 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("踢脚线")
        Dim TreeNode131 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙裙")
        Dim TreeNode132 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装饰", New System.Windows.Forms.TreeNode() {TreeNode123, TreeNode124, TreeNode125, TreeNode126, TreeNode127, TreeNode128, TreeNode129, TreeNode130, TreeNode131})
        Dim TreeNode133 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙脚手架")
        Dim TreeNode134 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("建筑面积")
        Dim TreeNode135 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁板墙后浇带")
        Dim TreeNode136 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("空调板")
        Dim TreeNode137 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("坡道")
        Dim TreeNode138 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("台阶")
        Dim TreeNode139 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("散水")
        Dim TreeNode140 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("地沟")
        Dim TreeNode141 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("腰线")
        Dim TreeNode142 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("挑檐天沟")
        Dim TreeNode143 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("泛水")
        Dim TreeNode144 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("雨篷")
        Dim TreeNode145 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("零星", New System.Windows.Forms.TreeNode() {TreeNode133, TreeNode134, TreeNode135, TreeNode136, TreeNode137, TreeNode138, TreeNode139, TreeNode140, TreeNode141, TreeNode142, TreeNode143, TreeNode144})
        Dim TreeNode146 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("点构件")
        Dim TreeNode147 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("线构件")
        Dim TreeNode148 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("面构件")
        Dim TreeNode149 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("体构件")
        Dim TreeNode150 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("自定义构件", New System.Windows.Forms.TreeNode() {TreeNode146, TreeNode147, TreeNode148, TreeNode149})
        Dim TreeNode151 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部", New System.Windows.Forms.TreeNode() {TreeNode54, TreeNode66, TreeNode71, TreeNode78, TreeNode80, TreeNode83, TreeNode93, TreeNode104, TreeNode111, TreeNode116, TreeNode122, TreeNode132, TreeNode145, TreeNode150})
        Dim TreeNode152 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部")
        Me.Button5 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(289, 472)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(57, 23)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "确定"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TreeView1)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.MinimumSize = New System.Drawing.Size(166, 455)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(231, 455)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "检查类别"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Location = New System.Drawing.Point(9, 20)
        Me.TreeView1.Name = "TreeView1"
        TreeNode50.Name = "节点2"
        TreeNode50.Text = "预制桩"
        TreeNode51.Name = "节点3"
        TreeNode51.Text = "冲(钻)孔灌注桩"
        TreeNode52.Name = "节点4"
        TreeNode52.Text = "沉管灌注桩"
        TreeNode53.Name = "节点5"
        TreeNode53.Text = "人工挖孔灌注桩"
        TreeNode54.Name = "节点1"
        TreeNode54.Text = "桩基"
        TreeNode55.Name = "节点7"
        TreeNode55.Text = "条形基础(桩承台)"
        TreeNode56.Name = "节点8"
        TreeNode56.Text = "独立基础(桩承台)"
        TreeNode57.Name = "节点9"
        TreeNode57.Text = "筏板基础"
        TreeNode58.Name = "节点10"
        TreeNode58.Text = "基础梁"
        TreeNode59.Name = "节点11"
        TreeNode59.Text = "底板防水"
        TreeNode60.Name = "节点12"
        TreeNode60.Text = "侧壁防水"
        TreeNode61.Name = "节点13"
        TreeNode61.Text = "上口防水"
        TreeNode62.Name = "节点14"
        TreeNode62.Text = "底板后浇带"
        TreeNode63.Name = "节点15"
        TreeNode63.Text = "集水井"
        TreeNode64.Name = "节点16"
        TreeNode64.Text = "设备基础"
        TreeNode65.Name = "节点17"
        TreeNode65.Text = "基坑开挖"
        TreeNode66.Name = "节点6"
        TreeNode66.Text = "基础"
        TreeNode67.Name = "节点19"
        TreeNode67.Text = "框架柱"
        TreeNode68.Name = "节点20"
        TreeNode68.Text = "构造柱"
        TreeNode69.Name = "节点21"
        TreeNode69.Text = "墙柱"
        TreeNode70.Name = "节点22"
        TreeNode70.Text = "柱帽"
        TreeNode71.Name = "节点18"
        TreeNode71.Text = "柱"
        TreeNode72.Name = "节点24"
        TreeNode72.Text = "框架梁"
        TreeNode73.Name = "节点25"
        TreeNode73.Text = "次梁"
        TreeNode74.Name = "节点26"
        TreeNode74.Text = "独立梁"
        TreeNode75.Name = "节点27"
        TreeNode75.Text = "连梁"
        TreeNode76.Name = "节点28"
        TreeNode76.Text = "暗梁"
        TreeNode77.Name = "节点29"
        TreeNode77.Text = "楼梯梁"
        TreeNode78.Name = "节点23"
        TreeNode78.Text = "梁"
        TreeNode79.Name = "节点31"
        TreeNode79.Text = "现浇板"
        TreeNode80.Name = "节点30"
        TreeNode80.Text = "板"
        TreeNode81.Name = "节点33"
        TreeNode81.Text = "楼梯"
        TreeNode82.Name = "节点34"
        TreeNode82.Text = "梯段"
        TreeNode83.Name = "节点32"
        TreeNode83.Text = "楼梯"
        TreeNode84.Name = "节点36"
        TreeNode84.Text = "砌体外墙"
        TreeNode85.Name = "节点37"
        TreeNode85.Text = "砌体内墙"
        TreeNode86.Name = "节点38"
        TreeNode86.Text = "砼外墙"
        TreeNode87.Name = "节点39"
        TreeNode87.Text = "砼内墙"
        TreeNode88.Name = "节点40"
        TreeNode88.Text = "砖基础"
        TreeNode89.Name = "节点41"
        TreeNode89.Text = "栏板"
        TreeNode90.Name = "节点42"
        TreeNode90.Text = "栏杆"
        TreeNode91.Name = "节点43"
        TreeNode91.Text = "幕墙"
        TreeNode92.Name = "节点44"
        TreeNode92.Text = "间壁墙"
        TreeNode93.Name = "节点35"
        TreeNode93.Text = "墙,栏板(杆)"
        TreeNode94.Name = "节点1"
        TreeNode94.Text = "预制柱"
        TreeNode95.Name = "节点2"
        TreeNode95.Text = "预制梁"
        TreeNode96.Name = "节点3"
        TreeNode96.Text = "预制外墙"
        TreeNode97.Name = "节点4"
        TreeNode97.Text = "预制内墙"
        TreeNode98.Name = "节点5"
        TreeNode98.Text = "预制女儿墙"
        TreeNode99.Name = "节点6"
        TreeNode99.Text = "预制板"
        TreeNode100.Name = "节点7"
        TreeNode100.Text = "预制阳台板"
        TreeNode101.Name = "节点8"
        TreeNode101.Text = "预制空调板"
        TreeNode102.Name = "节点9"
        TreeNode102.Text = "预制飘窗"
        TreeNode103.Name = "节点10"
        TreeNode103.Text = "预制楼梯"
        TreeNode104.Name = "节点0"
        TreeNode104.Text = "装配式"
        TreeNode105.Name = "节点46"
        TreeNode105.Text = "门"
        TreeNode106.Name = "节点47"
        TreeNode106.Text = "窗"
        TreeNode107.Name = "节点48"
        TreeNode107.Text = "洞"
        TreeNode108.Name = "节点49"
        TreeNode108.Text = "飘窗"
        TreeNode109.Name = "节点50"
        TreeNode109.Text = "转角飘窗"
        TreeNode110.Name = "节点51"
        TreeNode110.Text = "门联窗"
        TreeNode111.Name = "节点45"
        TreeNode111.Text = "门窗洞"
        TreeNode112.Name = "节点53"
        TreeNode112.Text = "圈梁"
        TreeNode113.Name = "节点54"
        TreeNode113.Text = "反梁"
        TreeNode114.Name = "节点55"
        TreeNode114.Text = "过梁"
        TreeNode115.Name = "节点56"
        TreeNode115.Text = "窗台"
        TreeNode116.Name = "节点52"
        TreeNode116.Text = "圈,反,过梁"
        TreeNode117.Name = "节点58"
        TreeNode117.Text = "砖墙保温"
        TreeNode118.Name = "节点59"
        TreeNode118.Text = "砼墙保温"
        TreeNode119.Name = "节点60"
        TreeNode119.Text = "梁保温"
        TreeNode120.Name = "节点61"
        TreeNode120.Text = "柱保温"
        TreeNode121.Name = "节点62"
        TreeNode121.Text = "外墙防水"
        TreeNode122.Name = "节点57"
        TreeNode122.Text = "墙体保温"
        TreeNode123.Name = "节点64"
        TreeNode123.Text = "楼地面"
        TreeNode124.Name = "节点65"
        TreeNode124.Text = "内墙面"
        TreeNode125.Name = "节点66"
        TreeNode125.Text = "天棚"
        TreeNode126.Name = "节点67"
        TreeNode126.Text = "独立柱面"
        TreeNode127.Name = "节点68"
        TreeNode127.Text = "外墙面"
        TreeNode128.Name = "节点69"
        TreeNode128.Text = "屋面装饰"
        TreeNode129.Name = "节点70"
        TreeNode129.Text = "梁侧装饰"
        TreeNode130.Name = "节点71"
        TreeNode130.Text = "踢脚线"
        TreeNode131.Name = "节点72"
        TreeNode131.Text = "墙裙"
        TreeNode132.Name = "节点63"
        TreeNode132.Text = "装饰"
        TreeNode133.Name = "节点74"
        TreeNode133.Text = "外墙脚手架"
        TreeNode134.Name = "节点75"
        TreeNode134.Text = "建筑面积"
        TreeNode135.Name = "节点76"
        TreeNode135.Text = "梁板墙后浇带"
        TreeNode136.Name = "节点77"
        TreeNode136.Text = "空调板"
        TreeNode137.Name = "节点78"
        TreeNode137.Text = "坡道"
        TreeNode138.Name = "节点79"
        TreeNode138.Text = "台阶"
        TreeNode139.Name = "节点80"
        TreeNode139.Text = "散水"
        TreeNode140.Name = "节点81"
        TreeNode140.Text = "地沟"
        TreeNode141.Name = "节点82"
        TreeNode141.Text = "腰线"
        TreeNode142.Name = "节点83"
        TreeNode142.Text = "挑檐天沟"
        TreeNode143.Name = "节点84"
        TreeNode143.Text = "泛水"
        TreeNode144.Name = "节点85"
        TreeNode144.Text = "雨篷"
        TreeNode145.Name = "节点73"
        TreeNode145.Text = "零星"
        TreeNode146.Name = "节点87"
        TreeNode146.Text = "点构件"
        TreeNode147.Name = "节点88"
        TreeNode147.Text = "线构件"
        TreeNode148.Name = "节点89"
        TreeNode148.Text = "面构件"
        TreeNode149.Name = "节点90"
        TreeNode149.Text = "体构件"
        TreeNode150.Name = "节点86"
        TreeNode150.Text = "自定义构件"
        TreeNode151.Name = "节点0"
        TreeNode151.Text = "全部"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode151})
        Me.TreeView1.Size = New System.Drawing.Size(216, 423)
        Me.TreeView1.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TreeView2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 449)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标高选择"
        '
        'TreeView2
        '
        Me.TreeView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView2.CheckBoxes = True
        Me.TreeView2.Location = New System.Drawing.Point(6, 20)
        Me.TreeView2.Name = "TreeView2"
        TreeNode152.Name = "节点0"
        TreeNode152.Text = "全部"
        Me.TreeView2.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode152})
        Me.TreeView2.Size = New System.Drawing.Size(156, 423)
        Me.TreeView2.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(359, 472)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "取消"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 476)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "重叠比例(%)："
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"10", "20", "30", "40", "50", "60", "70", "80", "90"})
        Me.ComboBox1.Location = New System.Drawing.Point(95, 472)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(59, 20)
        Me.ComboBox1.TabIndex = 16
        Me.ComboBox1.Text = "50"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(-2, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(418, 455)
        Me.SplitContainer1.SplitterDistance = 237
        Me.SplitContainer1.TabIndex = 17
        '
        'checkRepeatedForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(423, 507)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.MinimumSize = New System.Drawing.Size(350, 546)
        Me.Name = "checkRepeatedForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " 查重"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
