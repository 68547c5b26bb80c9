<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GjControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制轴网", 0)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("移动轴网", 1)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("删除轴网", 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("增加轴线", 3)
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("删除轴线", 4)
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("偏移轴线", 5)
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("旋转轴线", 6)
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("更换轴名", 7)
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("轴线延长", 9)
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("点击布置柱", 0)
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成柱", 2)
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("柱转角", 3)
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("柱偏心", 4)
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("柱批量偏心", 5)
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制墙体", 0)
        Dim ListViewItem16 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("弧墙(弦加半径)", 4)
        Dim ListViewItem17 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("弧墙(三点)", 5)
        Dim ListViewItem18 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成墙体", 1)
        Dim ListViewItem19 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("墙体偏移", 2)
        Dim ListViewItem20 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("墙体复制", 3)
        Dim ListViewItem21 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("电梯井壁", 6)
        Dim ListViewItem22 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("墙在柱内相交", 7)
        Dim ListViewItem23 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制梁", 0)
        Dim ListViewItem24 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("弧梁(三点)", 3)
        Dim ListViewItem25 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("弧梁(弦加半径)", 4)
        Dim ListViewItem26 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成梁", 1)
        Dim ListViewItem27 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("设置斜梁", 9)
        Dim ListViewItem28 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("修改梁尺寸", 10)
        Dim ListViewItem29 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("梁在柱内相交", 11)
        Dim ListViewItem30 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("梁原位标注")
        Dim ListViewItem31 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("板", 0)
        Dim ListViewItem32 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("设置斜板", 3)
        Dim ListViewItem33 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("板边线偏移", 5)
        Dim ListViewItem34 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("楼板挖洞", 6)
        Dim ListViewItem35 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("板分割", 7)
        Dim ListViewItem36 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("板合并", 8)
        Dim ListViewItem37 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置楼梯")
        Dim ListViewItem38 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置门窗洞", 0)
        Dim ListViewItem39 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("中点布置门窗洞", 1)
        Dim ListViewItem40 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置转角飘窗", 2)
        Dim ListViewItem41 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成装饰", 0)
        Dim ListViewItem42 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("外墙装饰", 13)
        Dim ListViewItem43 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("内墙装饰", 2)
        Dim ListViewItem44 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("踢脚线装饰", 15)
        Dim ListViewItem45 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布柱装饰", 3)
        Dim ListViewItem46 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布梁侧装饰", 14)
        Dim ListViewItem47 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制装饰", 4)
        Dim ListViewItem48 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成楼地面", 5)
        Dim ListViewItem49 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成天棚", 6)
        Dim ListViewItem50 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("天棚变斜", 16)
        Dim ListViewItem51 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("屋面装饰", 8)
        Dim ListViewItem52 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("屋面变斜", 9)
        Dim ListViewItem53 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("屋面起卷", 10)
        Dim ListViewItem54 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("吊顶高度")
        Dim ListViewItem55 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("外墙脚手架", 2)
        Dim ListViewItem56 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("建筑面积", 0)
        Dim ListViewItem57 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("分割建筑面积", 1)
        Dim ListViewItem58 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("建筑面积系数调整", 3)
        Dim ListViewItem59 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置平整场地", 4)
        Dim ListViewItem60 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("梁板墙后浇带", 7)
        Dim ListViewItem61 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("空调板", 8)
        Dim ListViewItem62 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("腰线")
        Dim ListViewItem63 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("独基承台", "802.png")
        Dim ListViewItem64 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("独基承台偏心", "804.png")
        Dim ListViewItem65 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("独基承台转角", "805.png")
        Dim ListViewItem66 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem67 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布满堂基", "803.png")
        Dim ListViewItem68 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("满堂基边线偏移", "806.png")
        Dim ListViewItem69 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("满堂基合并", "满堂基合并.png")
        Dim ListViewItem70 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("切割满堂基", "满堂基分割.png")
        Dim ListViewItem71 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("设置斜满堂基")
        Dim ListViewItem72 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem73 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制基础梁", "402.png")
        Dim ListViewItem74 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("基础梁尺寸修改", "梁尺寸修改.png")
        Dim ListViewItem75 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem76 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制条基", "801.png")
        Dim ListViewItem77 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem78 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("底板防水", "底板防水.png")
        Dim ListViewItem79 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("侧壁防水", "侧壁防水.png")
        Dim ListViewItem80 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("上口防水", "上口防水.png")
        Dim ListViewItem81 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem82 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("基坑开挖", "基坑开挖.png")
        Dim ListViewItem83 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("基坑切割", "基坑切割.png")
        Dim ListViewItem84 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("基坑合并", "基坑合并.png")
        Dim ListViewItem85 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem86 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("集水井", "集水井.png")
        Dim ListViewItem87 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("集水井旋转", "集水井旋转.png")
        Dim ListViewItem88 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("线条")
        Dim ListViewItem89 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("底板后浇带", "底板后浇带.png")
        Dim ListViewItem90 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置圈梁", 0)
        Dim ListViewItem91 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("自动布置圈梁")
        Dim ListViewItem92 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置反梁", 4)
        Dim ListViewItem93 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("绘制反梁", 9)
        Dim ListViewItem94 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置过梁", 5)
        Dim ListViewItem95 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("自动布置过梁", 6)
        Dim ListViewItem96 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置窗台", 2)
        Dim ListViewItem97 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("布置墙构造柱", 13)
        Dim ListViewItem98 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成内保温", 2)
        Dim ListViewItem99 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("墙体内保温", 3)
        Dim ListViewItem100 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("梁内保温", 1)
        Dim ListViewItem101 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("柱内保温", 0)
        Dim ListViewItem102 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("外墙防水", 4)
        Dim ListViewItem103 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("生成外保温", 5)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GjControl))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ListView4 = New System.Windows.Forms.ListView()
        Me.ImageList4 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.ListView5 = New System.Windows.Forms.ListView()
        Me.ImageList5 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button6 = New System.Windows.Forms.Button()
        Me.ListView6 = New System.Windows.Forms.ListView()
        Me.ImageList6 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button9 = New System.Windows.Forms.Button()
        Me.ListView9 = New System.Windows.Forms.ListView()
        Me.ImageList8 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ListView10 = New System.Windows.Forms.ListView()
        Me.ImageList9 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button11 = New System.Windows.Forms.Button()
        Me.ListView11 = New System.Windows.Forms.ListView()
        Me.ImageList10 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button7 = New System.Windows.Forms.Button()
        Me.ListView7 = New System.Windows.Forms.ListView()
        Me.ImageList7 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button8 = New System.Windows.Forms.Button()
        Me.ListView8 = New System.Windows.Forms.ListView()
        Me.ImageList11 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(3, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(149, 25)
        Me.Button1.TabIndex = 0
        Me.Button1.Tag = "轴网"
        Me.Button1.Text = "轴网"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView1.HotTracking = True
        Me.ListView1.HoverSelection = True
        ListViewItem1.Checked = True
        ListViewItem1.StateImageIndex = 11
        ListViewItem1.Tag = "0"
        ListViewItem1.ToolTipText = "绘制轴网"
        ListViewItem2.Checked = True
        ListViewItem2.StateImageIndex = 11
        ListViewItem2.Tag = "1"
        ListViewItem2.ToolTipText = "移动轴网"
        ListViewItem3.Checked = True
        ListViewItem3.StateImageIndex = 11
        ListViewItem3.Tag = "2"
        ListViewItem3.ToolTipText = "删除轴网"
        ListViewItem4.Checked = True
        ListViewItem4.StateImageIndex = 11
        ListViewItem4.Tag = "4"
        ListViewItem4.ToolTipText = "增加轴线"
        ListViewItem5.Checked = True
        ListViewItem5.StateImageIndex = 11
        ListViewItem5.Tag = "5"
        ListViewItem5.ToolTipText = "删除轴线"
        ListViewItem6.Checked = True
        ListViewItem6.StateImageIndex = 11
        ListViewItem6.Tag = "6"
        ListViewItem6.ToolTipText = "偏移轴线"
        ListViewItem7.Checked = True
        ListViewItem7.StateImageIndex = 11
        ListViewItem7.Tag = "7"
        ListViewItem7.ToolTipText = "旋转轴线"
        ListViewItem8.Checked = True
        ListViewItem8.StateImageIndex = 11
        ListViewItem8.Tag = "8"
        ListViewItem8.ToolTipText = "更换轴名"
        ListViewItem9.StateImageIndex = 0
        ListViewItem9.Tag = "10"
        ListViewItem9.ToolTipText = "轴线延长"
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9})
        Me.ListView1.Location = New System.Drawing.Point(5, 29)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(140, 194)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 1
        Me.ListView1.Tag = "2"
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.List
        Me.ListView1.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "2.png")
        Me.ImageList1.Images.SetKeyName(1, "3.png")
        Me.ImageList1.Images.SetKeyName(2, "4.png")
        Me.ImageList1.Images.SetKeyName(3, "6.png")
        Me.ImageList1.Images.SetKeyName(4, "7.png")
        Me.ImageList1.Images.SetKeyName(5, "8.png")
        Me.ImageList1.Images.SetKeyName(6, "9.png")
        Me.ImageList1.Images.SetKeyName(7, "10.png")
        Me.ImageList1.Images.SetKeyName(8, "ll.png")
        Me.ImageList1.Images.SetKeyName(9, "轴网线延长.png")
        Me.ImageList1.Images.SetKeyName(10, "logo-16.png")
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(0, 229)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(145, 25)
        Me.Button2.TabIndex = 2
        Me.Button2.Tag = "柱"
        Me.Button2.Text = "柱"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ListView2
        '
        Me.ListView2.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView2.HotTracking = True
        Me.ListView2.HoverSelection = True
        ListViewItem10.Checked = True
        ListViewItem10.StateImageIndex = 6
        ListViewItem10.Tag = "100"
        ListViewItem10.ToolTipText = "点击布置柱"
        ListViewItem11.Checked = True
        ListViewItem11.StateImageIndex = 6
        ListViewItem11.Tag = "102"
        ListViewItem11.ToolTipText = "生成柱"
        ListViewItem12.Checked = True
        ListViewItem12.StateImageIndex = 6
        ListViewItem12.Tag = "103"
        ListViewItem12.ToolTipText = "柱转角"
        ListViewItem13.Checked = True
        ListViewItem13.StateImageIndex = 6
        ListViewItem13.Tag = "104"
        ListViewItem13.ToolTipText = "柱偏心"
        ListViewItem14.StateImageIndex = 0
        ListViewItem14.Tag = "105"
        ListViewItem14.ToolTipText = "柱批量偏心"
        Me.ListView2.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13, ListViewItem14})
        Me.ListView2.Location = New System.Drawing.Point(3, 260)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.ShowItemToolTips = True
        Me.ListView2.Size = New System.Drawing.Size(140, 116)
        Me.ListView2.SmallImageList = Me.ImageList2
        Me.ListView2.TabIndex = 3
        Me.ListView2.Tag = "4"
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.List
        Me.ListView2.Visible = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "101.png")
        Me.ImageList2.Images.SetKeyName(1, "105.png")
        Me.ImageList2.Images.SetKeyName(2, "104.png")
        Me.ImageList2.Images.SetKeyName(3, "102.png")
        Me.ImageList2.Images.SetKeyName(4, "103.png")
        Me.ImageList2.Images.SetKeyName(5, "柱批量偏心.png")
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(2, 382)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(147, 25)
        Me.Button3.TabIndex = 4
        Me.Button3.Tag = "墙,栏板(杆)"
        Me.Button3.Text = "墙,栏板(杆)"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ListView3
        '
        Me.ListView3.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView3.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView3.HotTracking = True
        Me.ListView3.HoverSelection = True
        ListViewItem15.StateImageIndex = 0
        ListViewItem15.Tag = "200"
        ListViewItem15.ToolTipText = "绘制墙体"
        ListViewItem16.StateImageIndex = 0
        ListViewItem16.Tag = "204"
        ListViewItem16.ToolTipText = "弧墙(弦加半径)"
        ListViewItem17.StateImageIndex = 0
        ListViewItem17.Tag = "205"
        ListViewItem17.ToolTipText = "弧墙（三点）"
        ListViewItem18.StateImageIndex = 0
        ListViewItem18.Tag = "201"
        ListViewItem18.ToolTipText = "生成墙体"
        ListViewItem19.StateImageIndex = 0
        ListViewItem19.Tag = "202"
        ListViewItem19.ToolTipText = "墙体偏移"
        ListViewItem20.StateImageIndex = 0
        ListViewItem20.Tag = "203"
        ListViewItem20.ToolTipText = "墙体复制"
        ListViewItem21.StateImageIndex = 0
        ListViewItem21.Tag = "206"
        ListViewItem21.ToolTipText = "电梯井壁"
        ListViewItem22.StateImageIndex = 0
        ListViewItem22.Tag = "207"
        ListViewItem22.ToolTipText = "墙在柱内相交"
        Me.ListView3.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem15, ListViewItem16, ListViewItem17, ListViewItem18, ListViewItem19, ListViewItem20, ListViewItem21, ListViewItem22})
        Me.ListView3.Location = New System.Drawing.Point(3, 425)
        Me.ListView3.MultiSelect = False
        Me.ListView3.Name = "ListView3"
        Me.ListView3.ShowItemToolTips = True
        Me.ListView3.Size = New System.Drawing.Size(142, 161)
        Me.ListView3.SmallImageList = Me.ImageList3
        Me.ListView3.TabIndex = 5
        Me.ListView3.Tag = "6"
        Me.ListView3.UseCompatibleStateImageBehavior = False
        Me.ListView3.View = System.Windows.Forms.View.List
        Me.ListView3.Visible = False
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "201.png")
        Me.ImageList3.Images.SetKeyName(1, "202.png")
        Me.ImageList3.Images.SetKeyName(2, "203.png")
        Me.ImageList3.Images.SetKeyName(3, "204.png")
        Me.ImageList3.Images.SetKeyName(4, "弧线半径加弦.png")
        Me.ImageList3.Images.SetKeyName(5, "弧线三点.png")
        Me.ImageList3.Images.SetKeyName(6, "电梯井壁.png")
        Me.ImageList3.Images.SetKeyName(7, "墙在柱内相交.png")
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(1, 580)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(147, 25)
        Me.Button4.TabIndex = 6
        Me.Button4.Tag = "梁"
        Me.Button4.Text = "梁"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ListView4
        '
        Me.ListView4.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView4.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView4.HotTracking = True
        Me.ListView4.HoverSelection = True
        ListViewItem23.StateImageIndex = 0
        ListViewItem23.Tag = "300"
        ListViewItem23.ToolTipText = "绘制梁"
        ListViewItem24.StateImageIndex = 0
        ListViewItem24.Tag = "303"
        ListViewItem24.ToolTipText = "弧梁(三点)"
        ListViewItem25.StateImageIndex = 0
        ListViewItem25.Tag = "304"
        ListViewItem25.ToolTipText = "弧梁(弦加半径)"
        ListViewItem26.StateImageIndex = 0
        ListViewItem26.Tag = "301"
        ListViewItem26.ToolTipText = "生成梁"
        ListViewItem27.StateImageIndex = 0
        ListViewItem27.Tag = "315"
        ListViewItem27.ToolTipText = "设置斜梁"
        ListViewItem28.StateImageIndex = 0
        ListViewItem28.Tag = "320"
        ListViewItem28.ToolTipText = "梁截面修改"
        ListViewItem29.StateImageIndex = 0
        ListViewItem29.Tag = "321"
        ListViewItem29.ToolTipText = "梁在柱内相交"
        ListViewItem30.Tag = "322"
        Me.ListView4.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem23, ListViewItem24, ListViewItem25, ListViewItem26, ListViewItem27, ListViewItem28, ListViewItem29, ListViewItem30})
        Me.ListView4.Location = New System.Drawing.Point(2, 611)
        Me.ListView4.MultiSelect = False
        Me.ListView4.Name = "ListView4"
        Me.ListView4.ShowItemToolTips = True
        Me.ListView4.Size = New System.Drawing.Size(143, 199)
        Me.ListView4.SmallImageList = Me.ImageList4
        Me.ListView4.TabIndex = 7
        Me.ListView4.Tag = "8"
        Me.ListView4.UseCompatibleStateImageBehavior = False
        Me.ListView4.View = System.Windows.Forms.View.List
        Me.ListView4.Visible = False
        '
        'ImageList4
        '
        Me.ImageList4.ImageStream = CType(resources.GetObject("ImageList4.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList4.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList4.Images.SetKeyName(0, "301.png")
        Me.ImageList4.Images.SetKeyName(1, "303.png")
        Me.ImageList4.Images.SetKeyName(2, "309.png")
        Me.ImageList4.Images.SetKeyName(3, "弧线三点.png")
        Me.ImageList4.Images.SetKeyName(4, "弧线半径加弦.png")
        Me.ImageList4.Images.SetKeyName(5, "过梁.png")
        Me.ImageList4.Images.SetKeyName(6, "反梁.png")
        Me.ImageList4.Images.SetKeyName(7, "单梁打断.png")
        Me.ImageList4.Images.SetKeyName(8, "梁连通.png")
        Me.ImageList4.Images.SetKeyName(9, "设置斜梁.png")
        Me.ImageList4.Images.SetKeyName(10, "修改梁尺寸.png")
        Me.ImageList4.Images.SetKeyName(11, "梁柱内相交.png")
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(1, 816)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(147, 25)
        Me.Button5.TabIndex = 8
        Me.Button5.Tag = "板,楼梯"
        Me.Button5.Text = "板,楼梯"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'ListView5
        '
        Me.ListView5.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView5.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView5.HotTracking = True
        Me.ListView5.HoverSelection = True
        ListViewItem31.StateImageIndex = 0
        ListViewItem31.Tag = "400"
        ListViewItem31.ToolTipText = "板"
        ListViewItem32.StateImageIndex = 0
        ListViewItem32.Tag = "403"
        ListViewItem32.ToolTipText = "设置斜板"
        ListViewItem33.StateImageIndex = 0
        ListViewItem33.Tag = "406"
        ListViewItem33.ToolTipText = "板边线偏移"
        ListViewItem34.StateImageIndex = 0
        ListViewItem34.Tag = "407"
        ListViewItem34.ToolTipText = "楼板挖洞"
        ListViewItem35.StateImageIndex = 0
        ListViewItem35.Tag = "408"
        ListViewItem35.ToolTipText = "板分割"
        ListViewItem36.StateImageIndex = 0
        ListViewItem36.Tag = "409"
        ListViewItem36.ToolTipText = "板合并"
        ListViewItem37.Tag = "410"
        ListViewItem37.ToolTipText = "布置楼梯"
        Me.ListView5.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem31, ListViewItem32, ListViewItem33, ListViewItem34, ListViewItem35, ListViewItem36, ListViewItem37})
        Me.ListView5.Location = New System.Drawing.Point(3, 847)
        Me.ListView5.MultiSelect = False
        Me.ListView5.Name = "ListView5"
        Me.ListView5.ShowItemToolTips = True
        Me.ListView5.Size = New System.Drawing.Size(144, 140)
        Me.ListView5.SmallImageList = Me.ImageList5
        Me.ListView5.TabIndex = 9
        Me.ListView5.Tag = "10"
        Me.ListView5.UseCompatibleStateImageBehavior = False
        Me.ListView5.View = System.Windows.Forms.View.List
        Me.ListView5.Visible = False
        '
        'ImageList5
        '
        Me.ImageList5.ImageStream = CType(resources.GetObject("ImageList5.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList5.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList5.Images.SetKeyName(0, "401.png")
        Me.ImageList5.Images.SetKeyName(1, "404.png")
        Me.ImageList5.Images.SetKeyName(2, "402.png")
        Me.ImageList5.Images.SetKeyName(3, "405.png")
        Me.ImageList5.Images.SetKeyName(4, "403.png")
        Me.ImageList5.Images.SetKeyName(5, "板边线偏移.png")
        Me.ImageList5.Images.SetKeyName(6, "按板挖洞.bmp")
        Me.ImageList5.Images.SetKeyName(7, "板分隔.png")
        Me.ImageList5.Images.SetKeyName(8, "板合并.png")
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(1, 993)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(147, 25)
        Me.Button6.TabIndex = 10
        Me.Button6.Tag = "门窗洞"
        Me.Button6.Text = "门窗洞"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'ListView6
        '
        Me.ListView6.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView6.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView6.HotTracking = True
        Me.ListView6.HoverSelection = True
        ListViewItem38.StateImageIndex = 0
        ListViewItem38.Tag = "500"
        ListViewItem38.ToolTipText = "布置门窗洞"
        ListViewItem39.StateImageIndex = 0
        ListViewItem39.Tag = "501"
        ListViewItem39.ToolTipText = "中点布置门窗洞"
        ListViewItem40.StateImageIndex = 0
        ListViewItem40.Tag = "502"
        ListViewItem40.ToolTipText = "布置转角飘窗"
        Me.ListView6.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem38, ListViewItem39, ListViewItem40})
        Me.ListView6.Location = New System.Drawing.Point(2, 1024)
        Me.ListView6.MultiSelect = False
        Me.ListView6.Name = "ListView6"
        Me.ListView6.ShowItemToolTips = True
        Me.ListView6.Size = New System.Drawing.Size(147, 77)
        Me.ListView6.SmallImageList = Me.ImageList6
        Me.ListView6.TabIndex = 11
        Me.ListView6.Tag = "12"
        Me.ListView6.UseCompatibleStateImageBehavior = False
        Me.ListView6.View = System.Windows.Forms.View.List
        Me.ListView6.Visible = False
        '
        'ImageList6
        '
        Me.ImageList6.ImageStream = CType(resources.GetObject("ImageList6.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList6.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList6.Images.SetKeyName(0, "501.png")
        Me.ImageList6.Images.SetKeyName(1, "502.png")
        Me.ImageList6.Images.SetKeyName(2, "503.png")
        Me.ImageList6.Images.SetKeyName(3, "布置飘窗.png")
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(2, 1481)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(145, 25)
        Me.Button9.TabIndex = 14
        Me.Button9.Tag = "装饰"
        Me.Button9.Text = "装饰"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'ListView9
        '
        Me.ListView9.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView9.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView9.HotTracking = True
        Me.ListView9.HoverSelection = True
        ListViewItem41.StateImageIndex = 0
        ListViewItem41.Tag = "600"
        ListViewItem41.ToolTipText = "生成装饰"
        ListViewItem42.StateImageIndex = 0
        ListViewItem42.Tag = "601"
        ListViewItem42.ToolTipText = "外墙装饰"
        ListViewItem43.StateImageIndex = 0
        ListViewItem43.Tag = "602"
        ListViewItem43.ToolTipText = "内墙装饰"
        ListViewItem44.StateImageIndex = 0
        ListViewItem44.Tag = "612"
        ListViewItem44.ToolTipText = "踢脚线装饰"
        ListViewItem45.StateImageIndex = 0
        ListViewItem45.Tag = "603"
        ListViewItem45.ToolTipText = "布柱装饰"
        ListViewItem46.StateImageIndex = 0
        ListViewItem46.Tag = "604"
        ListViewItem46.ToolTipText = "布梁侧装饰"
        ListViewItem47.StateImageIndex = 0
        ListViewItem47.Tag = "605"
        ListViewItem47.ToolTipText = "绘制装饰"
        ListViewItem48.StateImageIndex = 0
        ListViewItem48.Tag = "606"
        ListViewItem48.ToolTipText = "生成楼地面"
        ListViewItem49.StateImageIndex = 0
        ListViewItem49.Tag = "607"
        ListViewItem49.ToolTipText = "生成天棚"
        ListViewItem50.StateImageIndex = 0
        ListViewItem50.Tag = "611"
        ListViewItem50.ToolTipText = "天棚变斜"
        ListViewItem51.StateImageIndex = 0
        ListViewItem51.Tag = "608"
        ListViewItem51.ToolTipText = "屋面装饰"
        ListViewItem52.StateImageIndex = 0
        ListViewItem52.Tag = "609"
        ListViewItem52.ToolTipText = "屋面变斜"
        ListViewItem53.StateImageIndex = 0
        ListViewItem53.Tag = "610"
        ListViewItem53.ToolTipText = "屋面起卷"
        ListViewItem54.Tag = "620"
        ListViewItem54.ToolTipText = "吊顶高度"
        Me.ListView9.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem41, ListViewItem42, ListViewItem43, ListViewItem44, ListViewItem45, ListViewItem46, ListViewItem47, ListViewItem48, ListViewItem49, ListViewItem50, ListViewItem51, ListViewItem52, ListViewItem53, ListViewItem54})
        Me.ListView9.Location = New System.Drawing.Point(3, 1512)
        Me.ListView9.MultiSelect = False
        Me.ListView9.Name = "ListView9"
        Me.ListView9.ShowItemToolTips = True
        Me.ListView9.Size = New System.Drawing.Size(140, 244)
        Me.ListView9.SmallImageList = Me.ImageList8
        Me.ListView9.TabIndex = 15
        Me.ListView9.Tag = "16"
        Me.ListView9.UseCompatibleStateImageBehavior = False
        Me.ListView9.View = System.Windows.Forms.View.List
        Me.ListView9.Visible = False
        '
        'ImageList8
        '
        Me.ImageList8.ImageStream = CType(resources.GetObject("ImageList8.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList8.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList8.Images.SetKeyName(0, "601.png")
        Me.ImageList8.Images.SetKeyName(1, "DrawerSmall77.bmp")
        Me.ImageList8.Images.SetKeyName(2, "603.png")
        Me.ImageList8.Images.SetKeyName(3, "604.png")
        Me.ImageList8.Images.SetKeyName(4, "611.png")
        Me.ImageList8.Images.SetKeyName(5, "605.png")
        Me.ImageList8.Images.SetKeyName(6, "606.png")
        Me.ImageList8.Images.SetKeyName(7, "612.png")
        Me.ImageList8.Images.SetKeyName(8, "609.png")
        Me.ImageList8.Images.SetKeyName(9, "613.png")
        Me.ImageList8.Images.SetKeyName(10, "DrawerSmall89.bmp")
        Me.ImageList8.Images.SetKeyName(11, "DrawerSmall24.bmp")
        Me.ImageList8.Images.SetKeyName(12, "DrawerSmall25.bmp")
        Me.ImageList8.Images.SetKeyName(13, "外墙装饰.png")
        Me.ImageList8.Images.SetKeyName(14, "梁侧装饰.png")
        Me.ImageList8.Images.SetKeyName(15, "踢脚线装饰.png")
        Me.ImageList8.Images.SetKeyName(16, "天棚变斜.png")
        Me.ImageList8.Images.SetKeyName(17, "614.png")
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(3, 1762)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(143, 25)
        Me.Button10.TabIndex = 16
        Me.Button10.Tag = "杂项"
        Me.Button10.Text = "杂项"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'ListView10
        '
        Me.ListView10.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView10.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView10.HotTracking = True
        Me.ListView10.HoverSelection = True
        ListViewItem55.Tag = "700"
        ListViewItem55.ToolTipText = "外墙脚手架"
        ListViewItem56.Tag = "701"
        ListViewItem56.ToolTipText = "建筑面积"
        ListViewItem57.Tag = "704"
        ListViewItem57.ToolTipText = "分割建筑面积"
        ListViewItem58.Tag = "702"
        ListViewItem58.ToolTipText = "建筑面积系数调整"
        ListViewItem59.Tag = "703"
        ListViewItem59.ToolTipText = "布置平整场地"
        ListViewItem60.Tag = "706"
        ListViewItem60.ToolTipText = "梁板墙后浇带"
        ListViewItem61.Tag = "707"
        ListViewItem61.ToolTipText = "空调板"
        ListViewItem62.Tag = "709"
        ListViewItem62.ToolTipText = "腰线"
        Me.ListView10.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem55, ListViewItem56, ListViewItem57, ListViewItem58, ListViewItem59, ListViewItem60, ListViewItem61, ListViewItem62})
        Me.ListView10.LargeImageList = Me.ImageList9
        Me.ListView10.Location = New System.Drawing.Point(6, 1793)
        Me.ListView10.MultiSelect = False
        Me.ListView10.Name = "ListView10"
        Me.ListView10.ShowItemToolTips = True
        Me.ListView10.Size = New System.Drawing.Size(141, 158)
        Me.ListView10.SmallImageList = Me.ImageList9
        Me.ListView10.TabIndex = 17
        Me.ListView10.Tag = "18"
        Me.ListView10.UseCompatibleStateImageBehavior = False
        Me.ListView10.View = System.Windows.Forms.View.List
        Me.ListView10.Visible = False
        '
        'ImageList9
        '
        Me.ImageList9.ImageStream = CType(resources.GetObject("ImageList9.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList9.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList9.Images.SetKeyName(0, "绘制建筑面积.png")
        Me.ImageList9.Images.SetKeyName(1, "分割建筑面积.png")
        Me.ImageList9.Images.SetKeyName(2, "脚手架.png")
        Me.ImageList9.Images.SetKeyName(3, "建筑面积系数.png")
        Me.ImageList9.Images.SetKeyName(4, "平整场地.png")
        Me.ImageList9.Images.SetKeyName(5, "绘制外脚手架.bmp")
        Me.ImageList9.Images.SetKeyName(6, "绘制建筑面积.bmp")
        Me.ImageList9.Images.SetKeyName(7, "梁板后浇带.png")
        Me.ImageList9.Images.SetKeyName(8, "空调板.png")
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(5, 1957)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(143, 25)
        Me.Button11.TabIndex = 18
        Me.Button11.Tag = "基础"
        Me.Button11.Text = "基础"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'ListView11
        '
        Me.ListView11.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView11.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.ListView11.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView11.HotTracking = True
        Me.ListView11.HoverSelection = True
        ListViewItem63.Tag = "801"
        ListViewItem63.ToolTipText = "独基承台"
        ListViewItem64.Tag = "802"
        ListViewItem64.ToolTipText = "独基承台偏心"
        ListViewItem65.Tag = "803"
        ListViewItem65.ToolTipText = "独基承台转角"
        ListViewItem66.Tag = "10000"
        ListViewItem67.Tag = "804"
        ListViewItem67.ToolTipText = "布满堂基"
        ListViewItem68.Tag = "807"
        ListViewItem68.ToolTipText = "满堂基边线偏移"
        ListViewItem69.Tag = "812"
        ListViewItem69.ToolTipText = "满堂基合并"
        ListViewItem70.Tag = "813"
        ListViewItem70.ToolTipText = "切割满堂基"
        ListViewItem71.Tag = "821"
        ListViewItem71.ToolTipText = "设置斜满堂基"
        ListViewItem72.Tag = "10000"
        ListViewItem73.Tag = "805"
        ListViewItem73.ToolTipText = "绘制基础梁"
        ListViewItem74.Tag = "820"
        ListViewItem74.ToolTipText = "基础梁尺寸修改"
        ListViewItem75.Tag = "10000"
        ListViewItem76.Tag = "800"
        ListViewItem76.ToolTipText = "绘制条基"
        ListViewItem77.Tag = "10000"
        ListViewItem78.Tag = "809"
        ListViewItem78.ToolTipText = "底板防水"
        ListViewItem79.Tag = "810"
        ListViewItem79.ToolTipText = "侧壁防水"
        ListViewItem80.Tag = "811"
        ListViewItem80.ToolTipText = "上口防水"
        ListViewItem81.Tag = "10000"
        ListViewItem82.Tag = "815"
        ListViewItem82.ToolTipText = "基坑开挖"
        ListViewItem83.Tag = "816"
        ListViewItem83.ToolTipText = "基坑切割"
        ListViewItem84.Tag = "817"
        ListViewItem84.ToolTipText = "基坑合并"
        ListViewItem85.Tag = "10000"
        ListViewItem86.Tag = "818"
        ListViewItem86.ToolTipText = "集水井"
        ListViewItem87.Tag = "819"
        ListViewItem87.ToolTipText = "集水井旋转"
        ListViewItem88.Tag = "10000"
        ListViewItem89.Tag = "814"
        ListViewItem89.ToolTipText = "底板后浇带"
        Me.ListView11.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem63, ListViewItem64, ListViewItem65, ListViewItem66, ListViewItem67, ListViewItem68, ListViewItem69, ListViewItem70, ListViewItem71, ListViewItem72, ListViewItem73, ListViewItem74, ListViewItem75, ListViewItem76, ListViewItem77, ListViewItem78, ListViewItem79, ListViewItem80, ListViewItem81, ListViewItem82, ListViewItem83, ListViewItem84, ListViewItem85, ListViewItem86, ListViewItem87, ListViewItem88, ListViewItem89})
        Me.ListView11.Location = New System.Drawing.Point(3, 1988)
        Me.ListView11.MultiSelect = False
        Me.ListView11.Name = "ListView11"
        Me.ListView11.OwnerDraw = True
        Me.ListView11.ShowGroups = False
        Me.ListView11.ShowItemToolTips = True
        Me.ListView11.Size = New System.Drawing.Size(144, 506)
        Me.ListView11.SmallImageList = Me.ImageList10
        Me.ListView11.TabIndex = 19
        Me.ListView11.Tag = "20"
        Me.ListView11.UseCompatibleStateImageBehavior = False
        Me.ListView11.View = System.Windows.Forms.View.List
        Me.ListView11.Visible = False
        '
        'ImageList10
        '
        Me.ImageList10.ImageStream = CType(resources.GetObject("ImageList10.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList10.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList10.Images.SetKeyName(0, "801.png")
        Me.ImageList10.Images.SetKeyName(1, "802.png")
        Me.ImageList10.Images.SetKeyName(2, "804.png")
        Me.ImageList10.Images.SetKeyName(3, "805.png")
        Me.ImageList10.Images.SetKeyName(4, "803.png")
        Me.ImageList10.Images.SetKeyName(5, "402.png")
        Me.ImageList10.Images.SetKeyName(6, "构件随轴网偏移.bmp")
        Me.ImageList10.Images.SetKeyName(7, "806.png")
        Me.ImageList10.Images.SetKeyName(8, "满堂基合并.png")
        Me.ImageList10.Images.SetKeyName(9, "满堂基分割.png")
        Me.ImageList10.Images.SetKeyName(10, "底板防水.png")
        Me.ImageList10.Images.SetKeyName(11, "侧壁防水.png")
        Me.ImageList10.Images.SetKeyName(12, "上口防水.png")
        Me.ImageList10.Images.SetKeyName(13, "基坑开挖.png")
        Me.ImageList10.Images.SetKeyName(14, "基坑切割.png")
        Me.ImageList10.Images.SetKeyName(15, "基坑合并.png")
        Me.ImageList10.Images.SetKeyName(16, "集水井.png")
        Me.ImageList10.Images.SetKeyName(17, "底板后浇带.png")
        Me.ImageList10.Images.SetKeyName(18, "基础梁打断.png")
        Me.ImageList10.Images.SetKeyName(19, "集水井旋转.png")
        Me.ImageList10.Images.SetKeyName(20, "梁尺寸修改.png")
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(1, 1107)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(147, 25)
        Me.Button7.TabIndex = 12
        Me.Button7.Tag = "圈,反,过梁"
        Me.Button7.Text = "圈,反,过梁"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'ListView7
        '
        Me.ListView7.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView7.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ListView7.HotTracking = True
        Me.ListView7.HoverSelection = True
        ListViewItem90.StateImageIndex = 0
        ListViewItem90.Tag = "305"
        ListViewItem90.ToolTipText = "布置圈梁"
        ListViewItem91.Tag = "351"
        ListViewItem91.ToolTipText = "自动布置圈梁"
        ListViewItem92.StateImageIndex = 0
        ListViewItem92.Tag = "306"
        ListViewItem92.ToolTipText = "布置反梁"
        ListViewItem93.StateImageIndex = 0
        ListViewItem93.Tag = "312"
        ListViewItem93.ToolTipText = "绘制反梁"
        ListViewItem94.StateImageIndex = 0
        ListViewItem94.Tag = "307"
        ListViewItem94.ToolTipText = "布置过梁"
        ListViewItem95.StateImageIndex = 0
        ListViewItem95.Tag = "308"
        ListViewItem95.ToolTipText = "自动布置过梁"
        ListViewItem96.StateImageIndex = 0
        ListViewItem96.Tag = "310"
        ListViewItem96.ToolTipText = "布置窗台"
        ListViewItem97.StateImageIndex = 0
        ListViewItem97.Tag = "350"
        ListViewItem97.ToolTipText = "布置墙构造柱"
        Me.ListView7.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem90, ListViewItem91, ListViewItem92, ListViewItem93, ListViewItem94, ListViewItem95, ListViewItem96, ListViewItem97})
        Me.ListView7.Location = New System.Drawing.Point(2, 1138)
        Me.ListView7.MultiSelect = False
        Me.ListView7.Name = "ListView7"
        Me.ListView7.ShowItemToolTips = True
        Me.ListView7.Size = New System.Drawing.Size(147, 174)
        Me.ListView7.SmallImageList = Me.ImageList7
        Me.ListView7.TabIndex = 13
        Me.ListView7.Tag = "14"
        Me.ListView7.UseCompatibleStateImageBehavior = False
        Me.ListView7.View = System.Windows.Forms.View.List
        Me.ListView7.Visible = False
        '
        'ImageList7
        '
        Me.ImageList7.ImageStream = CType(resources.GetObject("ImageList7.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList7.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList7.Images.SetKeyName(0, "DrawerSmall33.bmp")
        Me.ImageList7.Images.SetKeyName(1, "DrawerSmall34.bmp")
        Me.ImageList7.Images.SetKeyName(2, "布置窗台.bmp")
        Me.ImageList7.Images.SetKeyName(3, "窗台搁置.bmp")
        Me.ImageList7.Images.SetKeyName(4, "布置反梁.png")
        Me.ImageList7.Images.SetKeyName(5, "布置过梁.png")
        Me.ImageList7.Images.SetKeyName(6, "自动布置过梁.png")
        Me.ImageList7.Images.SetKeyName(7, "过梁搁置.png")
        Me.ImageList7.Images.SetKeyName(8, "单梁打断.png")
        Me.ImageList7.Images.SetKeyName(9, "反梁.png")
        Me.ImageList7.Images.SetKeyName(10, "过梁.png")
        Me.ImageList7.Images.SetKeyName(11, "梁连通.png")
        Me.ImageList7.Images.SetKeyName(12, "设置斜梁.png")
        Me.ImageList7.Images.SetKeyName(13, "布置构造柱.png")
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button8.Location = New System.Drawing.Point(3, 1318)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(144, 23)
        Me.Button8.TabIndex = 20
        Me.Button8.Tag = "墙体保温"
        Me.Button8.Text = "墙体保温防水"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'ListView8
        '
        Me.ListView8.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView8.BackColor = System.Drawing.SystemColors.HighlightText
        ListViewItem98.StateImageIndex = 0
        ListViewItem98.Tag = "617"
        ListViewItem98.ToolTipText = "生成内保温"
        ListViewItem99.StateImageIndex = 0
        ListViewItem99.Tag = "613"
        ListViewItem99.ToolTipText = "墙体内保温"
        ListViewItem100.StateImageIndex = 0
        ListViewItem100.Tag = "614"
        ListViewItem100.ToolTipText = "梁内保温"
        ListViewItem101.StateImageIndex = 0
        ListViewItem101.Tag = "615"
        ListViewItem101.ToolTipText = "柱内保温"
        ListViewItem102.StateImageIndex = 0
        ListViewItem102.Tag = "618"
        ListViewItem102.ToolTipText = "外墙防水"
        ListViewItem103.StateImageIndex = 0
        ListViewItem103.Tag = "619"
        ListViewItem103.ToolTipText = "生成外保温"
        Me.ListView8.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem98, ListViewItem99, ListViewItem100, ListViewItem101, ListViewItem102, ListViewItem103})
        Me.ListView8.Location = New System.Drawing.Point(6, 1347)
        Me.ListView8.Name = "ListView8"
        Me.ListView8.Size = New System.Drawing.Size(139, 128)
        Me.ListView8.SmallImageList = Me.ImageList11
        Me.ListView8.TabIndex = 21
        Me.ListView8.UseCompatibleStateImageBehavior = False
        Me.ListView8.View = System.Windows.Forms.View.List
        '
        'ImageList11
        '
        Me.ImageList11.ImageStream = CType(resources.GetObject("ImageList11.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList11.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList11.Images.SetKeyName(0, "柱保温.png")
        Me.ImageList11.Images.SetKeyName(1, "梁保温.png")
        Me.ImageList11.Images.SetKeyName(2, "内保温.png")
        Me.ImageList11.Images.SetKeyName(3, "墙体保温.png")
        Me.ImageList11.Images.SetKeyName(4, "外墙防水.png")
        Me.ImageList11.Images.SetKeyName(5, "外保温.png")
        '
        'GjControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.ListView8)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.ListView7)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.ListView11)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.ListView10)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.ListView9)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.ListView6)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.ListView5)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.ListView4)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.ListView3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "GjControl"
        Me.Size = New System.Drawing.Size(149, 2823)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ListView4 As System.Windows.Forms.ListView
    Friend WithEvents ImageList4 As System.Windows.Forms.ImageList
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ListView5 As System.Windows.Forms.ListView
    Friend WithEvents ImageList5 As System.Windows.Forms.ImageList
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ListView6 As System.Windows.Forms.ListView
    Friend WithEvents ImageList6 As System.Windows.Forms.ImageList
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ListView9 As System.Windows.Forms.ListView
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents ListView10 As System.Windows.Forms.ListView
    Friend WithEvents ImageList9 As System.Windows.Forms.ImageList
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents ListView11 As System.Windows.Forms.ListView
    Friend WithEvents ImageList10 As System.Windows.Forms.ImageList
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents ListView7 As System.Windows.Forms.ListView
    Friend WithEvents ImageList7 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList8 As System.Windows.Forms.ImageList
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents ListView8 As System.Windows.Forms.ListView
    Friend WithEvents ImageList11 As System.Windows.Forms.ImageList
End Class
