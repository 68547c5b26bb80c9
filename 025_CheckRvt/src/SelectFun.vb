' Runs a WinForms dialog that lets the user pick check items from a two-level tree and set a few
' rule parameters, saving both through dataSaveStorage. Tick states are drawn with the tree's
' ImageList rather than built-in checkboxes: image 0 is checked, 1 unchecked and 2 partial, and
' each toggle spreads down to children and up to ancestors. On load the tree is expanded, marked
' from the QLJC and GFJC collections, and the parameter boxes are filled from stored
' "JC,Check,<name>" entries. Clicking a child node shows its help text and, for some rules, extra
' checkboxes whose state comes from "KeyWord,<name>" entries. The OK button rebuilds QLJC and GFJC
' from the ticked children and writes the keyword strings back.
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports CheckRvt.InspectDocumentExFrm
Public Class SelectFun
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the expand/collapse handlers so that NodeMouseClick does not treat a click on the
    ''' expander glyph as a tick toggle; NodeMouseClick clears it again.
    ''' </summary>
    Dim m_bExpandNode1 As Boolean = False
    ''' <summary>
    ''' Lets the first expand or collapse event after construction pass without setting
    ''' m_bExpandNode1.
    ''' </summary>
    Dim m_bInit1 As Boolean = True
    ''' <summary>
    ''' These two flags are set once the 踢脚 or 墙 panel has been shown. The OK button writes that
    ''' rule's keyword only then, so checkboxes never loaded from storage cannot overwrite the saved
    ''' keyword with default unchecked states.
    ''' </summary>
    Dim m_bLoadedTJ As Boolean = False
    Dim m_bLoadedQ As Boolean = False
    Dim ValueBZ As String = ""
    Dim ValueQJ As String = ""
    Dim ValueFJ As String = ""
    Dim ValueZSGJ As String = ""
    Dim ValueQHD As String = ""
    Dim ValueQGD As String = ""
    ''' <summary>
    ''' Must be assigned by the caller before the form loads, because SetCheck and the text-change
    ''' handlers use it without a null check.
    ''' </summary>
    Public dataSaveStorage As DataSaveInDataStorage
    ''' <summary>
    ''' Pairs a category (Item1) with a rule name (Item2). A clicked node is matched by its text
    ''' against Item2, and a node with no entry shows only its help text.
    ''' </summary>
    Dim KeyRulesList As New List(Of Tuple(Of String, String)) From {
        New Tuple(Of String, String)("结构", "踢脚"),
        New Tuple(Of String, String)("结构", "数据范围"),
        New Tuple(Of String, String)("结构", "墙"),
        New Tuple(Of String, String)("结构", "剪力墙厚度"),
        New Tuple(Of String, String)("结构", "洞口宽度"),
        New Tuple(Of String, String)("结构", "洞口定位距离")
    }

    ''' <summary>
    ''' Order matters here. ExpandAll raises BeforeExpand, which sets m_bExpandNode1, so the flag is
    ''' cleared right after. SetStatu then marks every node checked, and SetCheck overrides the two
    ''' roots and their children from the saved selections.
    ''' </summary>
    Private Sub SelectFun_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.TreeView1.ExpandAll()
        m_bExpandNode1 = False
        InitImageList()
        SetStatu()
        SetCheck()

    End Sub
    '初始化图标
    Private Sub InitImageList()
        ' The insertion order fixes the image indexes used throughout: 0 checked, 1 unchecked, 2
        ' partial.
        Dim ImageList = New System.Windows.Forms.ImageList

        ImageList.Images.Add(My.Resources.Resources.CheckChecked)

        ImageList.Images.Add(My.Resources.Resources.CheckUnchecked)

        ImageList.Images.Add(My.Resources.Resources.CheckIndeterminate)

        TreeView1.ImageList = ImageList
    End Sub

    '根据保存的选中的属性设置node状态
    Public Sub SetCheck()
        ' Root 0 reflects QLJC and root 1 reflects GFJC; a child is ticked when its text is in
        ' that collection.
        Dim ParentNode = TreeView1.Nodes(0)
        Dim Count = 0
        For Each Child As TreeNode In ParentNode.Nodes

            If QLJC.Contains(Child.Text) Then

                Count += 1

                Child.ImageIndex = 0
                Child.SelectedImageIndex = 0


            Else

                Child.ImageIndex = 1
                Child.SelectedImageIndex = 1
            End If
        Next

        ' The parent state comes from the count of ticked children. For example, 3 of 5 gives
        ' partial (2), 0 of 5 gives unchecked and 5 of 5 gives checked.
        If Count = 0 Then
            ParentNode.ImageIndex = 1
            ParentNode.SelectedImageIndex = 1
        ElseIf Count < ParentNode.Nodes.Count Then
            ParentNode.ImageIndex = 2
            ParentNode.SelectedImageIndex = 2
        Else
            ParentNode.ImageIndex = 0
            ParentNode.SelectedImageIndex = 0
        End If

        Dim ParentNodeGFJC = TreeView1.Nodes(1)
        Dim CountGFJC = 0
        For Each Child As TreeNode In ParentNodeGFJC.Nodes

            If GFJC.Contains(Child.Text) Then

                CountGFJC += 1

                Child.ImageIndex = 0
                Child.SelectedImageIndex = 0


            Else

                Child.ImageIndex = 1
                Child.SelectedImageIndex = 1
            End If
        Next

        If CountGFJC = 0 Then
            ParentNodeGFJC.ImageIndex = 1
            ParentNodeGFJC.SelectedImageIndex = 1
        ElseIf CountGFJC < ParentNodeGFJC.Nodes.Count Then
            ParentNodeGFJC.ImageIndex = 2
            ParentNodeGFJC.SelectedImageIndex = 2
        Else
            ParentNodeGFJC.ImageIndex = 0
            ParentNodeGFJC.SelectedImageIndex = 0
        End If

        ' These two parameters are overwritten under their plain keys on every load. The pipe and
        ' duct tolerances below are only seeded when no value is stored yet.
        Dim ValueString = "0"
        dataSaveStorage.SetPropertyValue("剪力墙厚度", ValueString)
        ValueString = "-1"

        dataSaveStorage.SetPropertyValue("洞口宽度", ValueString)
        If dataSaveStorage.GetProperValue("管道底模板标高误差") = "" Then
            ValueString = "100"

            dataSaveStorage.SetPropertyValue("管道底模板标高误差", ValueString)
        End If

        If dataSaveStorage.GetProperValue("管道保温后外边敦标高误差") = "" Then
            ValueString = "0"

            dataSaveStorage.SetPropertyValue("管道保温后外边敦标高误差", ValueString)
        End If
        If dataSaveStorage.GetProperValue("风管底模板标高误差") = "" Then
            ValueString = "1"

            dataSaveStorage.SetPropertyValue("风管底模板标高误差", ValueString)
        End If

        If dataSaveStorage.GetProperValue("风管吊点") = "" Then
            dataSaveStorage.SetPropertyValue("风管吊点", "")
        End If
        ' Assigning Text raises TextChanged, so each value read here is written straight back
        ' through UpdateCheckConfig in the same "结构,<name>,<value>" form.
        QTQHD.Text = GetSetValue(New Tuple(Of String, String)("结构", "剪力墙厚度"), False)
        HoleWidth.Text = GetSetValue(New Tuple(Of String, String)("结构", "洞口宽度"), False)
        HoleDistance.Text = GetSetValue(New Tuple(Of String, String)("结构", "洞口定位距离"), False)

    End Sub

    '设置图标状态
    Private Sub SetStatu()
        ' Marks every root and its direct children as checked; deeper levels are not touched.
        TreeView1.Nodes(0).ImageIndex = 0
        TreeView1.Nodes(0).SelectedImageIndex = 0
        For Each item As TreeNode In TreeView1.Nodes

            item.ImageIndex = 0
            item.SelectedImageIndex = 0
            For Each Child As TreeNode In item.Nodes
                Child.ImageIndex = 0
                Child.SelectedImageIndex = 0
            Next

        Next
    End Sub

    ''' <summary>
    ''' Every expand or collapse after the first one sets the flag, so that NodeMouseClick skips the
    ''' tick toggle for the click that hit the expander glyph.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub

    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If

    End Sub

    '改变子node状态
    Public Sub ChangeSubNodeStatus(Node As TreeNode)

        ' Pushes the node's own state down the whole subtree. A checked node (0) checks every
        ' descendant, and an unchecked or partial node unchecks them, so the partial state never
        ' reaches children.
        If Node.Nodes.Count > 0 Then
            If Node.Nodes.Count Then
                For Each Child As TreeNode In Node.Nodes
                    If Node.ImageIndex = 0 Then
                        If Child.ImageIndex <> 0 Then
                            Child.ImageIndex = 0
                            Child.SelectedImageIndex = 0
                        End If
                    Else
                        If Child.ImageIndex <> 1 Then
                            Child.ImageIndex = 1
                            Child.SelectedImageIndex = 1
                        End If
                    End If
                    ChangeSubNodeStatus(Child)
                Next
            End If
        End If


    End Sub

    '鼠标点击treeview的node
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim s As String = ""
        ' Bounds covers only the node's label, so a click to its left hit either the tick image or
        ' the expander glyph; m_bExpandNode1 tells the two apart.
        If e.X < e.Node.Bounds.X Then '点了前面的选择框
            If Not m_bExpandNode1 Then '没有展开子节点
                ChangeStatu(e.Node)

            Else
                m_bExpandNode1 = False
            End If

        End If
        '全部隐藏
        Label1.Visible = False
        ' Every detail control is hidden first, and only the ones belonging to the clicked rule
        ' are shown again below.
        LDMcheck.Visible = False
        TPcheck.Visible = False
        QMcheck.Visible = False
        BHD2.Visible = False
        QTQHD.Visible = False
        QTQHDCheck.Visible = False
        HoleWidth.Visible = False
        HoleWidthCheck.Visible = False
        HoleDistance.Visible = False
        HoleDistanceCheck.Visible = False

        '只有子节点能进去

        If e.Node.Level = 0 Then
            ' Root nodes only toggle; they show no help text or parameters.
            Exit Sub
        Else

            ' getSM returns an empty label text for node names it has no entry for.
            Label1.Text = getSM(e.Node.Text)
            Label1.Visible = True
            ' FirstOrDefault returns Nothing when no KeyRulesList entry has this name, which ends
            ' the handler after the help text is shown.
            Dim relatedKey As Tuple(Of String, String) = KeyRulesList.FirstOrDefault(Function(t) t.Item2 = e.Node.Text)
            If relatedKey IsNot Nothing Then
                If relatedKey.Item2.Equals("墙面") Then
                Else
                    ' Reads the raw "KeyWord,<name>" string; the checkbox states below come from
                    ' substring tests on it.
                    s = GetSetValue(relatedKey, True)
                End If

            Else
                Exit Sub

            End If


            If relatedKey.Item2.Equals("踢脚") Then
                m_bLoadedTJ = True
                LDMcheck.Visible = True
                TPcheck.Visible = True
                QMcheck.Visible = True
                ' Substring matching, so a stored keyword such as "楼地面,墙面" ticks LDMcheck and
                ' QMcheck and leaves TPcheck clear.
                If s.Contains("楼地面") Then
                    LDMcheck.CheckState = CheckState.Checked
                Else
                    LDMcheck.CheckState = CheckState.Unchecked
                End If

                If s.Contains("踢脚") Then
                    TPcheck.CheckState = CheckState.Checked
                Else
                    TPcheck.CheckState = CheckState.Unchecked
                End If

                If s.Contains("墙面") Then
                    QMcheck.CheckState = CheckState.Checked

                Else
                    QMcheck.CheckState = CheckState.Unchecked
                End If

            End If
            If e.Node.Text = "墙" Then
                If relatedKey.Item2.Equals("墙") Then
                    m_bLoadedQ = True
                    ' The wall keyword is saved without separators, e.g. "剪力墙厚度洞口宽度", so Contains
                    ' is what reads it. Setting these CheckStates also fires the CheckedChanged
                    ' handlers that push the flags to the owner form.
                    If s.Contains("剪力墙厚度") Then
                        QTQHDCheck.CheckState = CheckState.Checked
                    Else
                        QTQHDCheck.CheckState = CheckState.Unchecked
                    End If

                    If s.Contains("洞口宽度") Then
                        HoleWidthCheck.CheckState = CheckState.Checked
                    Else
                        HoleWidthCheck.CheckState = CheckState.Unchecked
                    End If

                    If s.Contains("洞口定位距离") Then
                        HoleDistanceCheck.CheckState = CheckState.Checked
                    Else
                        HoleDistanceCheck.CheckState = CheckState.Unchecked
                    End If
                End If
                ' The values come from the JC,Check entries and are shown whether or not their
                ' checkbox is ticked.
                QTQHD.Text = GetSetValue(New Tuple(Of String, String)("结构", "剪力墙厚度"), False)

                QTQHD.Visible = True
                QTQHDCheck.Visible = True
                HoleWidth.Text = GetSetValue(New Tuple(Of String, String)("结构", "洞口宽度"), False)
                HoleWidth.Visible = True
                HoleWidthCheck.Visible = True
                HoleDistance.Text = GetSetValue(New Tuple(Of String, String)("结构", "洞口定位距离"), False)
                HoleDistance.Visible = True
                HoleDistanceCheck.Visible = True

            End If
        End If


    End Sub

    '改变选中node的状态
    Public Sub ChangeStatu(Node As TreeNode)


        ' Unchecked becomes checked, while checked and partial both become unchecked. Children are
        ' then set to match, and ancestors are recomputed from sibling states.
        If Node.ImageIndex = 1 Then
            Node.ImageIndex = 0
            Node.SelectedImageIndex = 0

        Else
            Node.ImageIndex = 1
            Node.SelectedImageIndex = 1

        End If
        ChangeSubNodeStatus(Node)
        ChangeParentNodeStatus(Node)
    End Sub

    '改变父node状态
    Public Sub ChangeParentNodeStatus(Node As TreeNode)
        ' Stops at a root. Worked case: the parent is partial and has three children, two of them
        ' checked, and the third has just been checked. The first test is skipped because the
        ' parent is not 1, the scan finds all three at 0, sets the parent to 0 and recurses
        ' upward.
        If Node.Parent IsNot Nothing Then
            If Node.ImageIndex = 0 Then

                If Node.Parent.ImageIndex = 1 Then
                    Node.Parent.ImageIndex = 2
                    Node.Parent.SelectedImageIndex = 2
                    ChangeParentNodeStatus(Node.Parent)
                End If


                ' Exits at the first sibling that is not checked; reaching the last index means
                ' all siblings are checked.
                For i = 0 To Node.Parent.Nodes.Count - 1
                    If Node.Parent.Nodes(i).ImageIndex <> 0 Then
                        Exit For
                    End If
                    If i = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 0 Then
                            Node.Parent.ImageIndex = 0
                            Node.Parent.SelectedImageIndex = 0
                            ChangeParentNodeStatus(Node.Parent)
                            Exit Sub
                        End If
                    End If
                Next

            Else
                ' A partial node forces every ancestor to partial.
                If Node.ImageIndex = 2 Then
                    ChageParentsnode(Node.Parent)
                End If


                ' Any sibling that is not unchecked leaves the parent chain partial. Only when all
                ' siblings are unchecked is the parent set to 1 and the walk continued upward.
                For i = 0 To Node.Parent.Nodes.Count - 1
                    If Node.Parent.Nodes(i).ImageIndex <> 1 Then
                        ChageParentsnode(Node.Parent)
                        Exit For
                    End If
                    If i = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 1 Then
                            Node.Parent.ImageIndex = 1
                            Node.Parent.SelectedImageIndex = 1
                            ChangeParentNodeStatus(Node.Parent)
                            Exit Sub
                        End If
                    End If
                Next


            End If
        End If
    End Sub

    '改变非叶子父亲节点为部分选择
    Public Sub ChageParentsnode(Node As TreeNode)
        If Node Is Nothing Then
            Exit Sub
        End If
        ' Walks up setting the partial image and stops at the first node that is already partial.
        If Node.ImageIndex <> 2 Then
            Node.ImageIndex = 2
            Node.SelectedImageIndex = 2
            If Node.Parent IsNot Nothing Then
                ChageParentsnode(Node.Parent)
            End If
        End If

    End Sub

    '点击确定保存
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Rebuilds both selection lists from scratch. Only children are collected, and the root's
        ' Index picks the list: 0 goes to QLJC and 1 to GFJC, while children of any further root
        ' are ignored.
        QLJC.Clear()
        GFJC.Clear()
        For Each item As TreeNode In TreeView1.Nodes
            For Each subitem As TreeNode In item.Nodes
                If subitem.ImageIndex = 0 Then
                    Select Case item.Index
                        Case Is = 0
                            QLJC.Add(subitem.Text)
                        Case Is = 1
                            GFJC.Add(subitem.Text)
                    End Select
                End If
            Next
        Next

        ' Selecting wall thickness or hole width also adds 洞口定位距离 to QLJC.
        If QLJC.Contains("剪力墙厚度") OrElse QLJC.Contains("洞口宽度") Then
            QLJC.Add("洞口定位距离")
        End If
        '更新关键字数据
        For Each item As TreeNode In TreeView1.Nodes
            For Each subitem As TreeNode In item.Nodes
                ' Keyword is the Text of each ticked checkbox joined by commas; TrimEnd then drops
                ' the trailing comma, so "楼地面,踢脚," becomes "楼地面,踢脚".
                If subitem.Text = "踢脚" AndAlso m_bLoadedTJ Then
                    Dim Keyword = ""

                    If LDMcheck.Checked Then
                        Keyword = Keyword + LDMcheck.Text + ","
                    End If
                    If TPcheck.Checked Then
                        Keyword = Keyword + TPcheck.Text + ","
                    End If
                    If QMcheck.Checked Then
                        Keyword = Keyword + QMcheck.Text + ","
                    End If
                    If Keyword Is Nothing Then
                        Continue For
                    End If
                    Keyword = Keyword.TrimEnd(",")
                    UpdateKeyword(New Tuple(Of String, String)("结构", "踢脚"), Keyword)
                End If
                If subitem.Text = "墙" AndAlso m_bLoadedQ Then
                    Dim Keyword = ""

                    ' The names are concatenated without separators; NodeMouseClick finds them
                    ' again with Contains.
                    If QTQHDCheck.Checked Then
                        Keyword = Keyword + "剪力墙厚度"
                    End If
                    If HoleWidthCheck.Checked Then
                        Keyword = Keyword + "洞口宽度"
                    End If
                    If HoleDistanceCheck.Checked Then
                        Keyword = Keyword + "洞口定位距离"
                    End If
                    UpdateKeyword(New Tuple(Of String, String)("结构", "墙"), Keyword)
                End If
            Next
        Next
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps a child node's text to the help text shown in Label1; any other text yields an empty
    ''' string.
    ''' </summary>
    Private Function getSM(reason As String) As String
        Dim Result As String = ""

        Select Case reason


            Case "风管"
                Result = "1、工程中如果存在不同系统的风管时，要区分相同系统名称的风管;同系统的风管命名不能出现多个相同名称(类型或实例属性系统名称)；系统名称命名要符合以下规定：暖通前缀(系统名称+系统缩写)命名规范，系统缩写建议英文大写，抄图应与系统名称所标注一致。
一、模型创建
1、视图
检查模块-选择专项检查-风管：（见文件夹say/风管01.PNG)
a. 风管土建条件：检查模型中风管底标高±5mm内是否存在结构专业梁（板）；
b. 风管、部件保温：直/变径/弯头/三通/阀门/闸阀需保温模型与平面系统图批注一致；
c. 保温厚度应与平面系统图批注一致，
d. 风管吊点间距是否符合规范要求，检查在下面模型中进行
2、相交模型检测：检查暖通风管管道间，风管与桥架间，通过修改版MEP法比较软件对比新旧模型，查看管道间相交且不修改的情况，不允许提交相交模型。
1）检查风管与风管交叉文件夹/风管与风管检查.PNG
（图标说明：有实体相交，保温层相交：没有实体相交，保温层相交，保温层同系统相交：文本注释，标识为图例：不相交）
2) 风管平面图中线、图层一览表中线均弹出线，检查是否符合规范。
3、模型净距－管线设备净距:，检查风管与风管风管与桥架间，是否符合GB50974-2014 设计概算预算编制办法 2019 EPC规范文件
风管示例：文件夹say/风管防腐.PNG，说明:当柱子与风管仅存在防腐层相交时，默认为满足要求。
4、保温：检查风管直/变径/弯头/三通/阀门/闸阀，保温是否正常创建
模型示例：文件夹 say/风管保温.PNG
5、 机械风预留洞附上：文件夹/say/机械风预留洞附上.png说明，门上方的风管是否有机械风开洞，
方便土建在修配楼板或墙的时候直接留空。
6. 风管系统分析：查看风管是否存在串管
7. 检查风管关闭阀，自动排气阀，风管关闭阀底是否有开启或排气的空间
8. 是否符合风管上翻规范
9. 风管出口检查
1) 工程示例见文件夹/say/风管出口检查.PNG说明：
小系统八个出口：安装的时候要求大管径（圆700以上,正方形700以上，宽大于600），小系统四个出口：安装的要求中管径（圆400到700，正方形或矩形（宽在400到600 ））
2) 风管与回风管之间是否串管
3) 是否设置无烟区域下单独排风（三）
10. 风管的连接方式检查
1）风管与消防设备的是用法兰连接
2) 要求出口风口断开。
二、视图管控
 视图过滤器管控
风管视图过滤器需要添加：
1，系统类型，2风管材质，3：风管类型，易于设计查找风管材质部位（文件夹say/风管_1.PNG,风管_2.PNG）
三、系统分析
模型建完后，应机电所有专业使用（暖通、水管、电气桥架等）的““系统分析””工具，进行系统串管检查，如有串管应及时调整。
1、风管间的串管检查（文件夹say/风管系统分析.png）
2、风管与立管串管检查（文件夹say/风管与立管.png）
四、检查项
1.检查模型中风管底标高±5mm内是否存在结构专业梁（板）；
2.风管、部件保温(直/变径/弯头/三通/阀门/闸阀)：模型与平面系统图批注一致；
3.保温厚度应与平面系统图批注一致；
4. 风管与风管/管道/桥架/结构/椅是否相交且不修改
5. 有侦烟器要求的区域上方是否有送风口
6. 风阀建模位置是否有不利于打开的机电点位
7. 机械风预留洞附上
"
            Case "排水管排水塑料管"
                Result = "重力排水：管道应根据管道的实际尺寸及要求进行建模、装配，提交的排水塑料管说明
检查:1、参照汇总表，核查检查模型中的管段、公称通径、坡度、坡度方向等与对应的平面布置图一致；
2、管道交叉的地方管道相交建模，如果没有标记相应的文字说明；洗衣机水箱处的地漏放在最里面引入后就近连接，应在水箱处标记接入处的管中心标高；
3、排水管根部做成排水角或是与排水横管平顺连接（见排水示例），不能直上直下；呼吸管要建模;呼吸管出检查井时，或接入雨水管时，必须与雨水管进行连接；
 压力排水：
1、按照系统绘制图，根据设计要求，核查检查模型中的管段、公称通径、坡度、坡度方向等与对应的平面布置图一致；
2、核查检查模型中的都是直上直下的管道连接方式，没有斜接的管道；
3、检查排水机房的机电系统图，模型中的管段是否与系统图一致；
4、检查这些管道，有明确需要采用的管道连接方式：
4.1排入化粪池前的管道
4.2排入隔油池的管道
可以采用螺纹连接，
其他采用热熔连接

"
            Case "给水管（镀锌钢管)"

                Result = "1、按照相应的平面布置图及给水轴测图的要求绘制各系统模型。给水系统的管道材质为衬塑钢管/Sus管/铜管/球墨铸铁管，管材应另行注明，并说明连接方式
检查:2、应按照各相应的平面布置图管道图层一览表的要求进行创建，并标记对应的平面图CAD图层编号。模型中添加注释：DN300以上（包含DN300）的为球墨铸铁管，压力-1.6Mpa（根据设计需求而定），DN300以下的为镀锌钢管，压力-1.6Mpa（根据设计需求而定）
3、管径、坡度、坡度方向、管道标高等与对应的平面布置图一致；
4、模型中应建长度不大于300mm的短管的倒空管段，并注明管道编号及所在管段首端或末端的标高；
5、模型中镀锌钢管以管中心标高建模（无管件情况）栅格、立管底部开大弯头，底部与大丰管连接；标记：
设计要求实例以下规范文件自行脑补。《建筑给排水与节水(13S201)》06页
6、部分繁杂阀件公称通径>DN32的管道，应建管件、阀门、附件和设备的模型。
7、给水系统需要建模的阀门包括蝶阀、止回阀、球阀、排气阀，洗涤盆、水池、浴盆、洗脸盆、厨房盆、水龙头、地漏包木要建实体。
8、给水系统的规范
1）根据GB 50242－2002C《建筑给排水及采暖工程施工质量验收规范》4.1、与排水支管连接时，排水支管管径不得大于100mm；其在排水立管上开口和墙体或非同楼层楼板中开口时，开口处距排水支管的接口不得大于1.0m。
2) 《给水排水设计手册》1册，175页
室内给排水管的最小覆土深度：一般埋地管道的最小覆上深度不小于500mm*

"
            Case "给水管（塑料管)"

                Result = "1、创建模型时，添加注释：DN300以上（不含DN300）的为球墨铸铁管，DN300以下的为球墨铸铁管，DN300以下的为PP-R或PVC-U，压力-1.6Mpa（根据设计需求而定）。

2、 按照相应的平面布置图及给水轴测图的要求进行绘制，应注意管道的入户平面位置、标高、坡度和坡度方向等，系统复杂的地方需做节点建模、应按照管道材料表和各相应的平面布置图表层一览表的要求进行创建，并标记对应的CAD图层编号；

3、给水管建模时，应以管道中心标高进行建模；为保证管道安装空间，横管桥架宽度或者间距小于100需建模，在模型中添加说明，或建模，避让成功。

4、PPR管、PVC-U等塑料管采用热熔连接，避免后续施工支吊架，阀件安装出现空间不足的永久碰撞
5、水表及相邻阀件的摆放位置要满足GB50555-2010中7.4.1条和7.4.2条以及 03S402给排水标准图集第17章给排水未尽事宜的要求，详见下面模型。
文件夹：Sy/给水02.PNG,给水01.PNG
6、如遇电表，配电箱的设备要求：距离不小于100mm，直接埋图中的集水井完全在电梯里 的集水井仅示意分析，不用建模。分析文件示例/SY/给水管管线碰撞检查.PNG
2穿门，见下图：SY/给水管穿门.PNG穿越土建结构墙、圈梁、构造柱、梁处，需要建立
模型文件夹/sy/给水管套管.PNG。
9、当综合管线密集、管道的常规施工方法难以保证安装以及满足规范的距离和空间要求时，管道应建立模型后再提交
"
            Case "废水管"
                Result = "1、消火栓管道应按照相应的平面布置图及管道图层一览表的要求进行创建，并标记对应的平面图CAD图层编号。
	所属系统、管径、标高等与对应的平面布置图一致，消火栓按设计说明要求创建；
2、模型中添加注释（说明消火栓处的消火栓箱详见31S201图集大样要求）。"
            Case "消火栓"

                Result = "1、消火栓管道应按照相应的平面布置图及管道图层一览表的要求进行创建，并标记对应的平面图CAD图层编号。
	所属系统、管径、标高等与对应的平面布置图一致，消火栓按设计说明要求创建；
2、模型中添加注释（说明消火栓处的消火栓箱详见31S201图集大样要求）。"
            Case "自动喷水管"


                Result = "1、自动喷水管道应按照相应的平面布置图、水吊架大样图、管道图层一览表的要求进行创建。各系统管道交叉时的高程关系需参照各相应的平面布置图，定位管道。支管与平管连接件均要进行建模。严禁桥梁、桥架结构与网络管线的碰撞。
	2、保证水管的坡度满足要求，左右坡度见节点大样图，上坡不大于0.002
3、水管喷头要保证上面上空间高度不小于0.7米之间是否重叠"
            Case "水喷淋管"

                Result = "1.所属系统、管径、标高等与喷淋布置图一致，自喷管或喷淋管与喷头配件地下车库0.001,地上0.002以上所有坡度都属于流出管路。给排水注意远离PC构件过灯位置同一高度只能有一种管道"
            Case "溶媒气体灭火系统管"
                Result = "1. 管道安装地下建筑数据范围：包括地沟,但上返至该楼层地板;地上高层为：楼层本身100-2900"
        End Select

        Return Result
    End Function

    '全不选
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Only roots and their direct children are set, with no parent/child propagation needed
        ' because both levels get the same state.
        For Each item As TreeNode In TreeView1.Nodes
            item.ImageIndex = 1
            item.SelectedImageIndex = 1
            For Each subitem As TreeNode In item.Nodes
                subitem.ImageIndex = 1
                subitem.SelectedImageIndex = 1
            Next
        Next
    End Sub

    '全选
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        For Each item As TreeNode In TreeView1.Nodes
            item.ImageIndex = 0
            item.SelectedImageIndex = 0
            For Each subitem As TreeNode In item.Nodes
                subitem.ImageIndex = 0
                subitem.SelectedImageIndex = 0
            Next
        Next
    End Sub

    Private Sub QTQHD_TextChanged(sender As Object, e As EventArgs) Handles QTQHD.TextChanged

        ' Every edit is saved at once as "结构,剪力墙厚度,<text>", including the assignments made in
        ' SetCheck and NodeMouseClick.
        UpdateCheckConfig(QTQHD.Text, New Tuple(Of String, String)("结构", "剪力墙厚度"))
    End Sub

    Private Sub HoleWidth_TextChanged(sender As Object, e As EventArgs) Handles HoleWidth.TextChanged

        UpdateCheckConfig(HoleWidth.Text, New Tuple(Of String, String)("结构", "洞口宽度"))
    End Sub

    Private Sub HoleDistance_TextChanged(sender As Object, e As EventArgs) Handles HoleDistance.TextChanged
        UpdateCheckConfig(HoleDistance.Text, New Tuple(Of String, String)("结构", "洞口定位距离"))
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles QTQHDCheck.CheckedChanged
        ' Pushes the tick into the owner form. The cast expects the owner to be an
        ' InspectDocumentExFrm; with no owner, the state is kept only in the checkbox.
        If Me.Owner IsNot Nothing Then
            CType(Owner, InspectDocumentExFrm).ischeckWallThick = Me.QTQHDCheck.Checked
        End If
    End Sub

    Private Sub HoleWidthCheck_CheckedChanged(sender As Object, e As EventArgs) Handles HoleWidthCheck.CheckedChanged
        If Me.Owner IsNot Nothing Then
            CType(Owner, InspectDocumentExFrm).ischeckHoleWidth = Me.HoleWidthCheck.Checked
        End If
    End Sub

    Private Sub HoleDistanceCheck_CheckedChanged(sender As Object, e As EventArgs) Handles HoleDistanceCheck.CheckedChanged
        If Me.Owner IsNot Nothing Then
            CType(Owner, InspectDocumentExFrm).IscheckHoleDistance = Me.HoleDistanceCheck.Checked
        End If
    End Sub
    '获取对应的cheak 配置
    Private Function GetSetValue(tuple As Tuple(Of String, String), Optional statu As Boolean = False) As String
        ' Only the 结构 category is read; any other category returns an empty string. With statu
        ' True the raw keyword string is returned. Otherwise the "JC,Check,<name>" entry written
        ' by UpdateCheckConfig is split and its third field returned: "结构,洞口宽度,200" gives "200",
        ' and an entry with fewer than three fields gives an empty string.
        Dim valueString = ""
        If tuple.Item1 = "结构" Then
            Dim Keyvalue = "JC,Check," & tuple.Item2

            If statu Then
                Keyvalue = "KeyWord," & tuple.Item2
                valueString = dataSaveStorage.GetProperValue(Keyvalue)
            Else
                Dim strArray() = dataSaveStorage.GetProperValue(Keyvalue).Split(",")
                If strArray.Length > 2 Then
                    valueString = strArray(2)
                End If
            End If
        End If

        Return valueString
    End Function

    '获取对应的表
    Private Function GetTableValue(ByRef dt As DataTable, tuple As Tuple(Of String, String)) As DataRow


        ' Returns Nothing when no row matches both columns; And evaluates both comparisons for
        ' every row.
        Dim result = dt.AsEnumerable().FirstOrDefault(Function(r) r("关键字") = tuple.Item1 And r("规则文件名称") = tuple.Item2)

        Return result

    End Function

    '保存关键字中选着的内容信息
    Private Sub UpdateKeyword(tuple As Tuple(Of String, String), KeyWord As String)
        ' Stored under "KeyWord,<name>", the key GetSetValue reads when statu is True.
        Dim Keyvalue = "KeyWord," & tuple.Item2

        dataSaveStorage.SetPropertyValue(Keyvalue, KeyWord)


    End Sub

    '保存checke状态
    Private Sub UpdateCheckConfig(ValueString As String, tuple As Tuple(Of String, String))
        Dim Keyvalue = "JC,Check," & tuple.Item2

        ' The value repeats the category and name so that GetSetValue's Split finds the user value
        ' at index 2. A value containing a comma is cut off at that comma when read back.
        dataSaveStorage.SetPropertyValue(Keyvalue, tuple.Item1 + "," + tuple.Item2 + "," + ValueString)

    End Sub
End Class
