<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LCSWForm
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制桩")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("冲(钻)孔灌注桩")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("沉管灌注桩")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("人工挖孔灌注桩")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("桩基", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("条形基础(桩承台)")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立基础(桩承台)")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础梁")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基坑开挖")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板防水")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("侧壁防水")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("上口防水")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("底板后浇带")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("集水井")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("设备基础")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("垫层")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖模")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("土方")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("筏板基础")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("基础", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18, TreeNode19})
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架柱")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("构造柱")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙柱")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱帽")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱", New System.Windows.Forms.TreeNode() {TreeNode21, TreeNode22, TreeNode23, TreeNode24})
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体外墙")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砌体内墙")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼外墙")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼内墙")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖基础")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏板")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("栏杆")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("幕墙")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("间壁墙")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙,栏板(杆)", New System.Windows.Forms.TreeNode() {TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32, TreeNode33, TreeNode34})
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("框架梁")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("次梁")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立梁")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("连梁")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("暗梁")
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯梁")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁", New System.Windows.Forms.TreeNode() {TreeNode36, TreeNode37, TreeNode38, TreeNode39, TreeNode40, TreeNode41})
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("现浇板")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("板", New System.Windows.Forms.TreeNode() {TreeNode43})
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制柱")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制梁")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制外墙")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制内墙")
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制女儿墙")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制板")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制阳台板")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制空调板")
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制飘窗")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制楼梯")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装配式", New System.Windows.Forms.TreeNode() {TreeNode45, TreeNode46, TreeNode47, TreeNode48, TreeNode49, TreeNode50, TreeNode51, TreeNode52, TreeNode53, TreeNode54})
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门")
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗")
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("洞")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("飘窗")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("转角飘窗")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门联窗")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("门窗洞", New System.Windows.Forms.TreeNode() {TreeNode56, TreeNode57, TreeNode58, TreeNode59, TreeNode60, TreeNode61})
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砖墙保温")
        Dim TreeNode64 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砼墙保温")
        Dim TreeNode65 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁保温")
        Dim TreeNode66 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("柱保温")
        Dim TreeNode67 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙防水")
        Dim TreeNode68 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("保温", New System.Windows.Forms.TreeNode() {TreeNode63, TreeNode64, TreeNode65, TreeNode66, TreeNode67})
        Dim TreeNode69 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("房间")
        Dim TreeNode70 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼地面")
        Dim TreeNode71 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("内墙面")
        Dim TreeNode72 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("天棚")
        Dim TreeNode73 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("独立柱面")
        Dim TreeNode74 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("外墙面")
        Dim TreeNode75 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("屋面装饰")
        Dim TreeNode76 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁侧装饰")
        Dim TreeNode77 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("踢脚线")
        Dim TreeNode78 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("墙裙")
        Dim TreeNode79 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("装饰", New System.Windows.Forms.TreeNode() {TreeNode69, TreeNode70, TreeNode71, TreeNode72, TreeNode73, TreeNode74, TreeNode75, TreeNode76, TreeNode77, TreeNode78})
        Dim TreeNode80 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈梁")
        Dim TreeNode81 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("反梁")
        Dim TreeNode82 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("过梁")
        Dim TreeNode83 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("窗台")
        Dim TreeNode84 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("圈,反,过梁", New System.Windows.Forms.TreeNode() {TreeNode80, TreeNode81, TreeNode82, TreeNode83})
        Dim TreeNode85 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("泛水")
        Dim TreeNode86 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("脚手架")
        Dim TreeNode87 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("建筑面积")
        Dim TreeNode88 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梁板墙后浇带")
        Dim TreeNode89 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("空调板")
        Dim TreeNode90 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("雨篷")
        Dim TreeNode91 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("电梯井壁")
        Dim TreeNode92 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("坡道")
        Dim TreeNode93 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("台阶")
        Dim TreeNode94 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("散水")
        Dim TreeNode95 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("地沟")
        Dim TreeNode96 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("腰线")
        Dim TreeNode97 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("挑檐天沟")
        Dim TreeNode98 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("零星", New System.Windows.Forms.TreeNode() {TreeNode85, TreeNode86, TreeNode87, TreeNode88, TreeNode89, TreeNode90, TreeNode91, TreeNode92, TreeNode93, TreeNode94, TreeNode95, TreeNode96, TreeNode97})
        Dim TreeNode99 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯")
        Dim TreeNode100 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("梯段")
        Dim TreeNode101 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("楼梯", New System.Windows.Forms.TreeNode() {TreeNode99, TreeNode100})
        Dim TreeNode102 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("点构件")
        Dim TreeNode103 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("线构件")
        Dim TreeNode104 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("面构件")
        Dim TreeNode105 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("体构件")
        Dim TreeNode106 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("自定义构件", New System.Windows.Forms.TreeNode() {TreeNode102, TreeNode103, TreeNode104, TreeNode105})
        Dim TreeNode107 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("钢筋")
        Dim TreeNode108 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode20, TreeNode25, TreeNode35, TreeNode42, TreeNode44, TreeNode55, TreeNode62, TreeNode68, TreeNode79, TreeNode84, TreeNode98, TreeNode101, TreeNode106, TreeNode107})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LCSWForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FloorList = New System.Windows.Forms.CheckedListBox()
        Me.Btn_Clear1 = New System.Windows.Forms.Button()
        Me.Btn_All1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.FloorList)
        Me.GroupBox1.Controls.Add(Me.Btn_Clear1)
        Me.GroupBox1.Controls.Add(Me.Btn_All1)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 12)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(161, 371)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "楼层选择"
        '
        'FloorList
        '
        Me.FloorList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FloorList.CheckOnClick = True
        Me.FloorList.FormattingEnabled = True
        Me.FloorList.Location = New System.Drawing.Point(6, 20)
        Me.FloorList.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FloorList.Name = "FloorList"
        Me.FloorList.Size = New System.Drawing.Size(149, 308)
        Me.FloorList.TabIndex = 3
        '
        'Btn_Clear1
        '
        Me.Btn_Clear1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Btn_Clear1.Location = New System.Drawing.Point(88, 336)
        Me.Btn_Clear1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_Clear1.Name = "Btn_Clear1"
        Me.Btn_Clear1.Size = New System.Drawing.Size(54, 23)
        Me.Btn_Clear1.TabIndex = 2
        Me.Btn_Clear1.Text = "全清"
        Me.Btn_Clear1.UseVisualStyleBackColor = True
        '
        'Btn_All1
        '
        Me.Btn_All1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Btn_All1.Location = New System.Drawing.Point(19, 336)
        Me.Btn_All1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_All1.Name = "Btn_All1"
        Me.Btn_All1.Size = New System.Drawing.Size(54, 23)
        Me.Btn_All1.TabIndex = 12
        Me.Btn_All1.Text = "全选"
        Me.Btn_All1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TabControl1)
        Me.GroupBox2.Location = New System.Drawing.Point(169, 12)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(161, 371)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "构件选择"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(2, 21)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(155, 307)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreeView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TabPage1.Size = New System.Drawing.Size(147, 281)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "算量构件"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(2, 3)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Checked = True
        TreeNode1.Name = "节点3"
        TreeNode1.Text = "预制桩"
        TreeNode2.Checked = True
        TreeNode2.Name = "节点4"
        TreeNode2.Text = "冲(钻)孔灌注桩"
        TreeNode3.Checked = True
        TreeNode3.Name = "节点5"
        TreeNode3.Text = "沉管灌注桩"
        TreeNode4.Checked = True
        TreeNode4.Name = "节点6"
        TreeNode4.Text = "人工挖孔灌注桩"
        TreeNode5.Checked = True
        TreeNode5.Name = "节点2"
        TreeNode5.Text = "桩基"
        TreeNode6.Checked = True
        TreeNode6.Name = "节点67"
        TreeNode6.Text = "条形基础(桩承台)"
        TreeNode7.Checked = True
        TreeNode7.Name = "节点68"
        TreeNode7.Text = "独立基础(桩承台)"
        TreeNode8.Checked = True
        TreeNode8.Name = "节点69"
        TreeNode8.Text = "基础梁"
        TreeNode9.Checked = True
        TreeNode9.Name = "节点70"
        TreeNode9.Text = "基坑开挖"
        TreeNode10.Checked = True
        TreeNode10.Name = "节点79"
        TreeNode10.Text = "底板防水"
        TreeNode11.Checked = True
        TreeNode11.Name = "节点80"
        TreeNode11.Text = "侧壁防水"
        TreeNode12.Checked = True
        TreeNode12.Name = "节点81"
        TreeNode12.Text = "上口防水"
        TreeNode13.Checked = True
        TreeNode13.Name = "节点82"
        TreeNode13.Text = "底板后浇带"
        TreeNode14.Checked = True
        TreeNode14.Name = "节点83"
        TreeNode14.Text = "集水井"
        TreeNode15.Checked = True
        TreeNode15.Name = "节点84"
        TreeNode15.Text = "设备基础"
        TreeNode16.Checked = True
        TreeNode16.Name = "节点85"
        TreeNode16.Text = "垫层"
        TreeNode17.Checked = True
        TreeNode17.Name = "节点86"
        TreeNode17.Text = "砖模"
        TreeNode18.Checked = True
        TreeNode18.Name = "节点87"
        TreeNode18.Text = "土方"
        TreeNode19.Checked = True
        TreeNode19.Name = "节点88"
        TreeNode19.Text = "筏板基础"
        TreeNode20.Checked = True
        TreeNode20.Name = "节点66"
        TreeNode20.Text = "基础"
        TreeNode21.Checked = True
        TreeNode21.Name = "节点1"
        TreeNode21.Text = "框架柱"
        TreeNode22.Checked = True
        TreeNode22.Name = "节点2"
        TreeNode22.Text = "构造柱"
        TreeNode23.Checked = True
        TreeNode23.Name = "节点3"
        TreeNode23.Text = "墙柱"
        TreeNode24.Checked = True
        TreeNode24.Name = "节点4"
        TreeNode24.Text = "柱帽"
        TreeNode25.Checked = True
        TreeNode25.Name = "柱"
        TreeNode25.Text = "柱"
        TreeNode26.Checked = True
        TreeNode26.Name = "TV_QLB_QTWQ"
        TreeNode26.Text = "砌体外墙"
        TreeNode27.Checked = True
        TreeNode27.Name = "TV_QLB_QTNQ"
        TreeNode27.Text = "砌体内墙"
        TreeNode28.Checked = True
        TreeNode28.Name = "TV_QLB_TWQ"
        TreeNode28.Text = "砼外墙"
        TreeNode29.Checked = True
        TreeNode29.Name = "TV_QLB_TNQ"
        TreeNode29.Text = "砼内墙"
        TreeNode30.Checked = True
        TreeNode30.Name = "TV_QLB_ZJC"
        TreeNode30.Text = "砖基础"
        TreeNode31.Checked = True
        TreeNode31.Name = "TV_QLB_LB"
        TreeNode31.Text = "栏板"
        TreeNode32.Checked = True
        TreeNode32.Name = "TV_QLB_LG"
        TreeNode32.Text = "栏杆"
        TreeNode33.Checked = True
        TreeNode33.Name = "TV_QLB_MQ"
        TreeNode33.Text = "幕墙"
        TreeNode34.Checked = True
        TreeNode34.Name = "TV_QLB_JBQ"
        TreeNode34.Text = "间壁墙"
        TreeNode35.Checked = True
        TreeNode35.Name = "TV_QLB"
        TreeNode35.Text = "墙,栏板(杆)"
        TreeNode36.Checked = True
        TreeNode36.Name = "节点19"
        TreeNode36.Text = "框架梁"
        TreeNode37.Checked = True
        TreeNode37.Name = "节点20"
        TreeNode37.Text = "次梁"
        TreeNode38.Checked = True
        TreeNode38.Name = "节点21"
        TreeNode38.Text = "独立梁"
        TreeNode39.Checked = True
        TreeNode39.Name = "节点22"
        TreeNode39.Text = "连梁"
        TreeNode40.Checked = True
        TreeNode40.Name = "节点23"
        TreeNode40.Text = "暗梁"
        TreeNode41.Checked = True
        TreeNode41.Name = "节点25"
        TreeNode41.Text = "楼梯梁"
        TreeNode42.Checked = True
        TreeNode42.Name = "节点18"
        TreeNode42.Text = "梁"
        TreeNode43.Checked = True
        TreeNode43.Name = "节点27"
        TreeNode43.Text = "现浇板"
        TreeNode44.Checked = True
        TreeNode44.Name = "节点26"
        TreeNode44.Text = "板"
        TreeNode45.Checked = True
        TreeNode45.Name = "节点1"
        TreeNode45.Text = "预制柱"
        TreeNode46.Checked = True
        TreeNode46.Name = "节点2"
        TreeNode46.Text = "预制梁"
        TreeNode47.Checked = True
        TreeNode47.Name = "节点3"
        TreeNode47.Text = "预制外墙"
        TreeNode48.Checked = True
        TreeNode48.Name = "节点4"
        TreeNode48.Text = "预制内墙"
        TreeNode49.Checked = True
        TreeNode49.Name = "节点5"
        TreeNode49.Text = "预制女儿墙"
        TreeNode50.Checked = True
        TreeNode50.Name = "节点6"
        TreeNode50.Text = "预制板"
        TreeNode51.Checked = True
        TreeNode51.Name = "节点7"
        TreeNode51.Text = "预制阳台板"
        TreeNode52.Checked = True
        TreeNode52.Name = "节点8"
        TreeNode52.Text = "预制空调板"
        TreeNode53.Checked = True
        TreeNode53.Name = "节点9"
        TreeNode53.Text = "预制飘窗"
        TreeNode54.Checked = True
        TreeNode54.Name = "节点10"
        TreeNode54.Text = "预制楼梯"
        TreeNode55.Checked = True
        TreeNode55.Name = "节点0"
        TreeNode55.Text = "装配式"
        TreeNode56.Checked = True
        TreeNode56.Name = "节点35"
        TreeNode56.Text = "门"
        TreeNode57.Checked = True
        TreeNode57.Name = "节点36"
        TreeNode57.Text = "窗"
        TreeNode58.Checked = True
        TreeNode58.Name = "节点40"
        TreeNode58.Text = "洞"
        TreeNode59.Checked = True
        TreeNode59.Name = "节点41"
        TreeNode59.Text = "飘窗"
        TreeNode60.Checked = True
        TreeNode60.Name = "节点42"
        TreeNode60.Text = "转角飘窗"
        TreeNode61.Checked = True
        TreeNode61.Name = "节点43"
        TreeNode61.Text = "门联窗"
        TreeNode62.Checked = True
        TreeNode62.Name = "节点34"
        TreeNode62.Text = "门窗洞"
        TreeNode63.Checked = True
        TreeNode63.Name = "节点45"
        TreeNode63.Text = "砖墙保温"
        TreeNode64.Checked = True
        TreeNode64.Name = "节点46"
        TreeNode64.Text = "砼墙保温"
        TreeNode65.Checked = True
        TreeNode65.Name = "节点47"
        TreeNode65.Text = "梁保温"
        TreeNode66.Checked = True
        TreeNode66.Name = "节点48"
        TreeNode66.Text = "柱保温"
        TreeNode67.Checked = True
        TreeNode67.Name = "节点49"
        TreeNode67.Text = "外墙防水"
        TreeNode68.Checked = True
        TreeNode68.Name = "节点44"
        TreeNode68.Text = "保温"
        TreeNode69.Checked = True
        TreeNode69.Name = "节点51"
        TreeNode69.Text = "房间"
        TreeNode70.Checked = True
        TreeNode70.Name = "节点52"
        TreeNode70.Text = "楼地面"
        TreeNode71.Checked = True
        TreeNode71.Name = "节点53"
        TreeNode71.Text = "内墙面"
        TreeNode72.Checked = True
        TreeNode72.Name = "节点54"
        TreeNode72.Text = "天棚"
        TreeNode73.Checked = True
        TreeNode73.Name = "节点55"
        TreeNode73.Text = "独立柱面"
        TreeNode74.Checked = True
        TreeNode74.Name = "节点56"
        TreeNode74.Text = "外墙面"
        TreeNode75.Checked = True
        TreeNode75.Name = "节点57"
        TreeNode75.Text = "屋面装饰"
        TreeNode76.Checked = True
        TreeNode76.Name = "节点58"
        TreeNode76.Text = "梁侧装饰"
        TreeNode77.Checked = True
        TreeNode77.Name = "节点59"
        TreeNode77.Text = "踢脚线"
        TreeNode78.Checked = True
        TreeNode78.Name = "节点60"
        TreeNode78.Text = "墙裙"
        TreeNode79.Checked = True
        TreeNode79.Name = "节点50"
        TreeNode79.Text = "装饰"
        TreeNode80.Checked = True
        TreeNode80.Name = "节点62"
        TreeNode80.Text = "圈梁"
        TreeNode81.Checked = True
        TreeNode81.Name = "节点63"
        TreeNode81.Text = "反梁"
        TreeNode82.Checked = True
        TreeNode82.Name = "节点64"
        TreeNode82.Text = "过梁"
        TreeNode83.Checked = True
        TreeNode83.Name = "节点65"
        TreeNode83.Text = "窗台"
        TreeNode84.Checked = True
        TreeNode84.Name = "节点61"
        TreeNode84.Text = "圈,反,过梁"
        TreeNode85.Checked = True
        TreeNode85.Name = "节点73"
        TreeNode85.Text = "泛水"
        TreeNode86.Checked = True
        TreeNode86.Name = "节点74"
        TreeNode86.Text = "脚手架"
        TreeNode87.Checked = True
        TreeNode87.Name = "节点75"
        TreeNode87.Text = "建筑面积"
        TreeNode88.Checked = True
        TreeNode88.Name = "节点91"
        TreeNode88.Text = "梁板墙后浇带"
        TreeNode89.Checked = True
        TreeNode89.Name = "节点92"
        TreeNode89.Text = "空调板"
        TreeNode90.Checked = True
        TreeNode90.Name = "节点1"
        TreeNode90.Text = "雨篷"
        TreeNode91.Checked = True
        TreeNode91.Name = "节点93"
        TreeNode91.Text = "电梯井壁"
        TreeNode92.Checked = True
        TreeNode92.Name = "节点94"
        TreeNode92.Text = "坡道"
        TreeNode93.Checked = True
        TreeNode93.Name = "节点95"
        TreeNode93.Text = "台阶"
        TreeNode94.Checked = True
        TreeNode94.Name = "节点96"
        TreeNode94.Text = "散水"
        TreeNode95.Checked = True
        TreeNode95.Name = "节点97"
        TreeNode95.Text = "地沟"
        TreeNode96.Checked = True
        TreeNode96.Name = "节点98"
        TreeNode96.Text = "腰线"
        TreeNode97.Checked = True
        TreeNode97.Name = "节点99"
        TreeNode97.Text = "挑檐天沟"
        TreeNode98.Checked = True
        TreeNode98.Name = "节点71"
        TreeNode98.Text = "零星"
        TreeNode99.Checked = True
        TreeNode99.Name = "节点76"
        TreeNode99.Text = "楼梯"
        TreeNode100.Checked = True
        TreeNode100.Name = "节点77"
        TreeNode100.Text = "梯段"
        TreeNode101.Checked = True
        TreeNode101.Name = "节点72"
        TreeNode101.Text = "楼梯"
        TreeNode102.Checked = True
        TreeNode102.Name = "节点8"
        TreeNode102.Text = "点构件"
        TreeNode103.Checked = True
        TreeNode103.Name = "节点9"
        TreeNode103.Text = "线构件"
        TreeNode104.Checked = True
        TreeNode104.Name = "节点10"
        TreeNode104.Text = "面构件"
        TreeNode105.Checked = True
        TreeNode105.Name = "节点11"
        TreeNode105.Text = "体构件"
        TreeNode106.Checked = True
        TreeNode106.Name = "节点7"
        TreeNode106.Text = "自定义构件"
        TreeNode107.Name = "节点0"
        TreeNode107.Text = "钢筋"
        TreeNode108.Name = "TVAll"
        TreeNode108.Text = "全部"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode108})
        Me.TreeView1.Size = New System.Drawing.Size(143, 275)
        Me.TreeView1.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(6, 15)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox1.TabIndex = 4
        Me.CheckBox1.Text = "显示裁剪框"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(113, 15)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(156, 16)
        Me.CheckBox2.TabIndex = 5
        Me.CheckBox2.Text = "临时三维视图（默认名）"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(110, 39)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(147, 21)
        Me.TextBox1.TabIndex = 6
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(113, 65)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(71, 21)
        Me.TextBox2.TabIndex = 7
        Me.TextBox2.Text = "0"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(113, 91)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(71, 21)
        Me.TextBox3.TabIndex = 8
        Me.TextBox3.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 43)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "三维视图名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 68)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "上部剖面偏移(mm)："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 93)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "下部剖面偏移(mm)："
        '
        'Btn_OK
        '
        Me.Btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_OK.Location = New System.Drawing.Point(161, 571)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(74, 23)
        Me.Btn_OK.TabIndex = 1
        Me.Btn_OK.Text = "确定"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_Cancel.Location = New System.Drawing.Point(252, 571)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(74, 23)
        Me.Btn_Cancel.TabIndex = 13
        Me.Btn_Cancel.Text = "取消"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.TextBox3)
        Me.GroupBox3.Controls.Add(Me.CheckBox1)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(2, 379)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(328, 116)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.RadioButton3)
        Me.GroupBox4.Controls.Add(Me.RadioButton2)
        Me.GroupBox4.Controls.Add(Me.RadioButton1)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.GroupBox4.Location = New System.Drawing.Point(2, 501)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.GroupBox4.Size = New System.Drawing.Size(328, 64)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Enabled = False
        Me.RadioButton3.Location = New System.Drawing.Point(222, 33)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "真实模式"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Enabled = False
        Me.RadioButton2.Location = New System.Drawing.Point(114, 33)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "着色模式"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Enabled = False
        Me.RadioButton1.Location = New System.Drawing.Point(6, 33)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "线框模式"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(6, 11)
        Me.CheckBox3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.Text = "修改视图样式"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'LCSWForm
        '
        Me.AcceptButton = Me.Btn_OK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Btn_Cancel
        Me.ClientSize = New System.Drawing.Size(334, 597)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LCSWForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "楼层三维"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Clear1 As System.Windows.Forms.Button
    Friend WithEvents Btn_All1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents FloorList As System.Windows.Forms.CheckedListBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
End Class
