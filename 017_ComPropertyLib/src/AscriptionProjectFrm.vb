' Edits which building and installation components belong to each named project section, kept as
' rows of section_project_info with a comma-separated Elems string. Load reads those rows into pds
' and ListBox1, builds a three-level TreeView (category root, component type, leaf) from database
' tables and two XML configuration files, and then shows the selected project's Elems as checked
' leaves. A node's ImageIndex is its check state, following the image list order: 0 is checked, 1
' is unchecked and 2 is mixed. Clicks toggle a node, pass the state down to its descendants and
' recompute its ancestors, and FreshPds then writes the checked leaves back into the selected
' project. Save replaces the whole table with pds, while the reset button for built-in projects
' writes its one row at once.
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Xml
Imports System.IO
Imports RaldaZa.Az3D.Base
Imports SqlDbOperating.SqlPublicModule
Public Class AscriptionProjectFrm
    ''' <summary>
    ''' In-memory copy of the project rows. Edits go here and reach the database only through
    ''' Button5_Click, except that Button7_Click also updates one row directly.
    ''' </summary>
    Dim pds As New List(Of ProjectData)
    ''' <summary>
    ''' True while ListBox1_SelectedIndexChanged sets Checked on leaves, so TreeView1_AfterCheck
    ''' returns at once.
    ''' </summary>
    Dim checkPro As Boolean = False

    ''' <summary>
    ''' Order matters. InitNode must build the tree before SetStatu marks every node checked.
    ''' Setting SelectedIndex to 0 last raises SelectedIndexChanged, which clears the tree and
    ''' re-checks only the first project's elements.
    ''' </summary>
    Private Sub AscriptionProjectFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        init()
        If pds.Count <> 0 Then
            ListBox1.Items.Clear()
            For Each p As ProjectData In pds
                ListBox1.Items.Add(p.ProjectName)
            Next
        End If
        ' OwnerDrawVariable makes ListBox1_MeasureItem and ListBox1_DrawItem supply the 30-pixel
        ' rows and their text.
        ListBox1.DrawMode = DrawMode.OwnerDrawVariable
        InitNode()
        Call SetStatu()
        ListBox1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds one ProjectData per row of section_project_info. An empty SectionName or Elems column
    ''' leaves that property unassigned. It then loads the check images that the tree's state
    ''' handling depends on.
    ''' </summary>
    Private Sub init()
        '从数据库中读取
        Dim sql As String = "select * from section_project_info"
        Dim ds As New DataSet
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, Nothing)
        For Each dataRow As DataRow In ds.Tables(0).Rows
            Dim pd1 As New ProjectData
            If dataRow("SectionName").ToString <> "" Then
                pd1.ProjectName = dataRow("SectionName").ToString
            End If
            If dataRow("Elems").ToString <> "" Then
                pd1.ProjectElems = dataRow("Elems").ToString
            End If
            pds.Add(pd1)
        Next
        Call InitImageList()

    End Sub

    ''' <summary>
    ''' Lets the first BeforeExpand or BeforeCollapse event, raised by the ExpandAll in InitNode,
    ''' pass without flagging a pending expand.
    ''' </summary>
    Dim m_bInit1 As Boolean = True
    ''' <summary>
    ''' Set by BeforeExpand and BeforeCollapse so that the NodeMouseClick following a plus/minus
    ''' click does not toggle the node's check state.
    ''' </summary>
    Dim m_bExpandNode1 As Boolean = False
    Private Sub InitImageList()
        Dim imglist1 As New ImageList
        ' The order of these images defines ImageIndex across the form: 0 checked, 1 unchecked, 2
        ' indeterminate.
        imglist1.Images.Add(My.Resources.Resources.CheckChecked)
        imglist1.Images.Add(My.Resources.Resources.CheckUnchecked)
        imglist1.Images.Add(My.Resources.Resources.CheckIndeterminate)
        Me.TreeView1.ImageList = imglist1
    End Sub

    Private Sub ListBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ListBox1.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()
        Dim y As Double = (e.Bounds.Height - e.Font.Height) / 2
        Using sf As New StringFormat()
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            ' Text is left aligned and centred vertically within the row bounds.
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), e.Font, Brushes.Black, e.Bounds, sf)
        End Using
    End Sub
    ''' <summary>
    ''' Passes the current names to the AddPro dialog. On OK, the new project is added with no
    ''' elements to both the list and pds.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim frm As New AddPro
        For i As Integer = 0 To ListBox1.Items.Count - 1
            frm.names.Add(ListBox1.Items(i).ToString)
        Next
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ListBox1.Items.Add(frm.TextBox1.Text)
            Dim pd1 As New ProjectData
            pd1.ProjectName = frm.TextBox1.Text
            pds.Add(pd1)
        End If
    End Sub

    ''' <summary>
    ''' Root categories to show. InitNode acts only on the values 土建 and 安装, and a value listed
    ''' twice makes dict.Add throw.
    ''' </summary>
    Public types As New List(Of String)
    ''' <summary>
    ''' Built-in projects: Button2 cannot delete them, and they are the only ones Button7 can reset
    ''' to defaults.
    ''' </summary>
    Dim DelStr As String() = New String() {
    "基础工程", "主体工程", "二次构件", "装饰装修", "其它土建",
    "强电",
    "弱电",
    "采暖",
    "燃气",
    "消防",
    "给排水",
    "空调风",
    "空调水"}
    ''' <summary>
    ''' Installation specialties. Leaves under these categories are stored as leaf-specialty, so the
    ''' same leaf name under two specialties stays distinct.
    ''' </summary>
    Dim azStrs As String() = New String() {
    "强电",
    "弱电",
    "采暖",
    "燃气",
    "消防",
    "给排水",
    "空调风",
    "空调水"}
    ''' <summary>
    ''' Removes the first project whose name matches the selected item. Selection moves to index 0
    ''' before the item is removed, so SelectedIndexChanged redraws the tree from the first project.
    ''' The removal reaches the database only on save.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If ListBox1.SelectedItems.Count = 0 Then Exit Sub
        If DelStr.Contains(ListBox1.Items(ListBox1.SelectedIndex).ToString) Then Exit Sub
        For Each p As ProjectData In pds
            If p.ProjectName = ListBox1.Items(ListBox1.SelectedIndex).ToString Then
                pds.Remove(p)
                Exit For
            End If
        Next
        Dim k As Integer = ListBox1.SelectedIndex
        ListBox1.SelectedIndex = 0
        ListBox1.Items.Remove(ListBox1.Items(k))
    End Sub

    ''' <summary>
    ''' Each row of pub_cpt_type becomes a node keyed by its cpttype in a VB Collection, so a
    ''' repeated cpttype raises an error. Under 土建, ComponentType.xml reorders and filters these
    ''' nodes; under 安装, the nodes come from the installation XML. A category whose builder returns
    ''' Nothing or an empty list gets no root.
    ''' </summary>
    Private Sub InitNode()
        Me.TreeView1.Nodes.Clear()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' A failed query leaves the tree empty.
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") Then Exit Sub
        '根据图层信息创建父节点
        Dim cols As New Collection
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim parentNod As New TreeNode(dr.Item("cpttype"))
            '添加子节点
            Me.AddSubNode(parentNod, dr.Item("id"))
            cols.Add(parentNod, dr.Item("cpttype"))
        Next
        Dim dict As New Dictionary(Of String, List(Of TreeNode))
        For Each type As String In types
            If type = ("土建") Then
                Dim nodes = OrderTreeNode(cols)
                If nodes Is Nothing OrElse nodes.Count = 0 Then Continue For
                dict.Add(type, nodes)
            ElseIf type = ("安装") Then
                '生成安装属性节点
                Dim anzhuang = GetAZXmlTypeData()
                If anzhuang Is Nothing OrElse anzhuang.Count = 0 Then Continue For
                dict.Add(type, anzhuang)
            End If
        Next
        For Each typeKey In dict.Keys
            Dim rt1 = TreeView1.Nodes.Add(typeKey)
            For Each item In dict(typeKey)
                rt1.Nodes.Add(item)
            Next
        Next
        ' ExpandAll raises BeforeExpand, which sets m_bExpandNode1 after the first event. Clearing
        ' it here keeps the user's next click from being ignored.
        TreeView1.ExpandAll()
        m_bExpandNode1 = False
    End Sub

    ''' <summary>
    ''' Adds the typename rows whose pid equals the parent's id. Under 板 only 现浇板 is kept; under any
    ''' other parent, IsNeedCalc drops the excluded types. A failed query leaves the parent without
    ''' children, but InitNode still adds it.
    ''' </summary>
    Private Sub AddSubNode(ByVal PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim state = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") Then Exit Sub
        '现浇板创建子节点
        Dim key = PNode.Text
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim vvalue As String = ds.Tables(0).Rows(i).Item("typename")
            If key = ("板") Then
                If vvalue <> ("现浇板") Then
                    Continue For
                End If
            Else
                If Not IsNeedCalc(vvalue) Then Continue For
            End If
            PNode.Nodes.Add(ds.Tables(0).Rows(i).Item("typename"))
        Next
    End Sub

    ''' <summary>
    ''' Exact-match test against a fixed list of types left out of the tree. For example, 土方 returns
    ''' False and 框架柱 returns True.
    ''' </summary>
    Private Function IsNeedCalc(curType As String) As Boolean
        Dim b As String() = {
            "垫层", "砖模", "土方", "桩基", "暗梁", "房间", "梯段"
        }
        Dim noCacColl As New ArrayList(b)
        If noCacColl.Contains(curType) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns the nodes in the order of the names in ComponentType.xml. Types in the database but
    ''' not the file are dropped, names in the file but not the database are skipped, and an empty
    ''' name list gives Nothing.
    ''' </summary>
    Private Function OrderTreeNode(ByRef colTreeNode As Collection) As List(Of TreeNode)
        Dim strList = GetXmlTypeData()
        If strList Is Nothing OrElse strList.Count = 0 Then Return Nothing
        Dim rst As New List(Of TreeNode)
        For Each i In strList
            If colTreeNode.Contains(i) Then
                rst.Add(colTreeNode(i))
            End If
        Next
        Return rst
    End Function

    ''' <summary>
    ''' Reads the Name attribute of each child of the root element in
    ''' PropertyConfig\ComponentType.xml, which sits beside the executing assembly. Any exception
    ''' ends the read silently, and the names gathered so far are returned.
    ''' </summary>
    Private Function GetXmlTypeData() As List(Of String)
        Dim lst As New List(Of String)
        Dim axXml As XmlDocument = New XmlDocument
        Dim strLibPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\ComponentType.xml"
        Try
            Dim libXmlConfig As ProjectXmlAndImge.docConfigLib = New ProjectXmlAndImge.docConfigLib
            axXml = libXmlConfig.loadXml(strLibPath)
            Dim xmlnode As XmlNode = axXml.SelectSingleNode("//root")
            For Each xe As XmlElement In xmlnode.ChildNodes
                lst.Add(xe.GetAttribute("Name"))
            Next
        Catch ex As Exception

        End Try
        Return lst
    End Function
    ''' <summary>
    ''' Loads the installation configuration and keeps it, with the list of specialty names, in
    ''' azXmlConfig and arrXmlType; Button7_Click later relies on both. Each specialty becomes a
    ''' node with its classification items as children, and a specialty with no children is left
    ''' out.
    ''' </summary>
    Private Function GetAZXmlTypeData() As List(Of TreeNode)
        Dim strLibPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\PropertyConfig\晨曦安装属性设置new.xml"
        Dim axXml As XmlDocument = PeltaTia.XmlHelp.GetDecryptContent(strLibPath)
        azXmlConfig = New RaldaZa.Az3D.Base.AzXmlConfig3D(axXml)
        arrXmlType = GetAZXmlTypeData(azXmlConfig)
        Dim rsts As New List(Of TreeNode)
        If arrXmlType Is Nothing OrElse arrXmlType.Count = 0 Then Return Nothing
        '依次添加节点
        For Each xxx In arrXmlType
            Dim t = AzTVClass_Load(xxx, azXmlConfig)
            If t.Nodes.Count = 0 Then
            Else
                rsts.Add(t)
            End If
        Next
        Return rsts
    End Function

    ''' <summary>
    ''' Collects each specialty's ToString. These strings are later matched against
    ''' SpecialtyItem.Name, so a specialty gets children only when the two agree. Any exception
    ''' returns the partial list.
    ''' </summary>
    Private Function GetAZXmlTypeData(ByVal azXmlConfig As RaldaZa.Az3D.Base.AzXmlConfig3D) As List(Of String)
        Dim test As New List(Of String)
        Try
            Dim x As SpecialtyItem
            For Each x In azXmlConfig.SpecialtysByCptTypeList
                test.Add(x.ToString) '添加属性 
            Next
        Catch ex As System.Exception

        End Try
        Return test
    End Function

    Dim azXmlConfig As RaldaZa.Az3D.Base.AzXmlConfig3D
    Dim arrXmlType As List(Of String)
    ' 将安装属性加入到TreeView中
    Private Function AzTVClass_Load(ByVal ClassName As String, ByVal azXmlConfig As RaldaZa.Az3D.Base.AzXmlConfig3D) As TreeNode
        Dim TN_Class As New TreeNode(ClassName)
        For Each SP In azXmlConfig.SpecialtysByCptTypeList
            If SP.Name <> ClassName Then
            Else
                For Each SI In SP.ClassificationItemList
                    TN_Class.Nodes.Add(SI.Name.ToString)
                Next
            End If
        Next
        Return TN_Class
    End Function

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        If checkPro Then
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Walks the root, category and leaf levels and joins the leaves with ImageIndex 0 into the
    ''' selected project's Elems. Leaves under a specialty in azStrs get a -specialty suffix.
    ''' Checked 框架柱 and 框架梁 give 框架柱,框架梁, while a leaf X under 强电 gives X-强电. With nothing checked,
    ''' Elems becomes an empty string. Only pds changes.
    ''' </summary>
    Private Sub FreshPds()
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim a As New List(Of String)
        For Each rt As TreeNode In TreeView1.Nodes
            For Each sub1 As TreeNode In rt.Nodes
                For Each sub2 As TreeNode In sub1.Nodes
                    If sub2.ImageIndex = 0 Then
                        If azStrs.Contains(sub1.Text) Then
                            a.Add(sub2.Text & "-" & sub1.Text)
                        Else
                            a.Add(sub2.Text)
                        End If
                    End If
                Next
            Next
        Next

        For Each p As ProjectData In pds
            If p.ProjectName = ListBox1.SelectedItem.ToString Then
                Dim s As String = ""
                '将建筑专业类型拼接成“element”的数据格式
                '例如：框架柱,墙柱,柱帽,框架梁,次梁,
                For i As Integer = 0 To a.Count - 1
                    ' The last item gets no trailing comma, so the result equals a comma join.
                    If i = a.Count - 1 Then
                        s = s & a.Item(i)
                    Else
                        s = s & a.Item(i) & ","
                    End If
                Next
                p.ProjectElems = s
                Exit For
            End If
        Next
    End Sub

    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            Dim subNode As TreeNode = Node.Nodes(i)
            If subNode.Nodes.Count > 0 Then CheckNode(subNode, subNode.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Closes without writing pds to the database.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves by deleting every row of section_project_info and inserting one row per entry of pds.
    ''' The table then mirrors the in-memory list, including additions and deletions made since
    ''' load.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim delSql As String = "delete from section_project_info"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(delSql, True, "", CommandType.Text)
        For Each pd As ProjectData In pds
            Dim sql As String = "insert into section_project_info (SectionName,Elems) values(?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pd.ProjectName, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(pd.ProjectElems, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks every node checked, then stores all leaves in the selected project.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call SetStatu()
        FreshPds()
    End Sub

    ''' <summary>
    ''' Unchecks every node, so the selected project's Elems becomes empty.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call SetStatu1()
        FreshPds()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the selected project's Elems: everything is cleared, then each leaf
    ''' matching an entry is checked. An entry without a dash matches that leaf name under any
    ''' category. An entry a-b matches a leaf when both its name and its category's name are among a
    ''' and b, so X-强电 matches leaf X under 强电.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        checkPro = True
        SetStatu1()
        For Each p As ProjectData In pds
            If p.ProjectName = ListBox1.SelectedItem.ToString Then
                Dim As_List = Split(p.ProjectElems, ",").ToList()
                For Each rt As TreeNode In TreeView1.Nodes
                    For Each sub1 As TreeNode In rt.Nodes
                        For Each sub2 As TreeNode In sub1.Nodes
                            For Each item In As_List
                                Dim as_abc() As String = item.Split("-")
                                If as_abc.Length = 1 Then
                                    If as_abc.Contains(sub2.Text) Then
                                        ' Checked and StateImageIndex are set as well, but
                                        ' FreshPds and the cascade read only ImageIndex.
                                        sub2.Checked = True
                                        ' Setting ImageIndex to 1 first makes ChangeStatu always
                                        ' toggle it to 0, even if an earlier entry already matched
                                        ' this leaf. ChangeStatu then updates the category and
                                        ' root to mixed or checked.
                                        sub2.ImageIndex = 1
                                        sub2.StateImageIndex = 1
                                        Call ChangeStatu(sub2)
                                    End If
                                ElseIf as_abc.Length = 2 Then
                                    If as_abc.Contains(sub2.Text) AndAlso as_abc.Contains(sub1.Text) Then
                                        sub2.Checked = True
                                        sub2.ImageIndex = 1
                                        sub2.StateImageIndex = 1
                                        Call ChangeStatu(sub2)
                                    End If
                                End If
                            Next
                        Next
                    Next
                Next
            End If
        Next
        checkPro = False
        ' Built-in projects can be reset but not deleted; other projects can be deleted but not
        ' reset.
        If DelStr.Contains(ListBox1.SelectedItem.ToString) Then
            Button2.Enabled = False
            Button7.Enabled = True
        Else
            Button2.Enabled = True
            Button7.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Marks each root, each category and the category's leaves as checked (ImageIndex 0).
    ''' </summary>
    Private Sub SetStatu()
        For Each x As TreeNode In TreeView1.Nodes
            x.ImageIndex = 0
            x.SelectedImageIndex = 0
            For Each y As TreeNode In x.Nodes
                SetStatus(True, y)
                SetChildNodeStatus(y, True)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same walk as SetStatu, but marks everything unchecked (ImageIndex 1).
    ''' </summary>
    Private Sub SetStatu1()
        For Each x As TreeNode In TreeView1.Nodes
            x.ImageIndex = 1
            x.SelectedImageIndex = 1
            For Each y As TreeNode In x.Nodes
                SetStatus(False, y)
                SetChildNodeStatus(y, False)
            Next
        Next
    End Sub

    Private Sub SetStatus(ByVal Status As Boolean, ByVal node1 As TreeNode)
        If Status = True Then
            node1.ImageIndex = 0
            node1.SelectedImageIndex = 0
        Else
            node1.ImageIndex = 1
            node1.SelectedImageIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Applies Status to every direct child of the given node; deeper levels are reached by
    ''' recursing on each grandchild. In this three-level tree, the nodes reached are the leaves
    ''' under a category.
    ''' </summary>
    Private Sub SetChildNodeStatus(ByVal nodes As TreeNode, ByVal Status As Boolean)
        For Each dd As TreeNode In nodes.Nodes
            SetStatus(Status, dd)
            '递归
            For Each ss As TreeNode In dd.Nodes
                SetChildNodeStatus(ss, Status)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Restores a built-in project's default elements and writes them to its row at once. Civil
    ''' projects use fixed lists. For an installation specialty, the list is built from azXmlConfig
    ''' as class-specialty entries, so classes A and B under 强电 give A-强电,B-强电. The pds entry and
    ''' the tree are then updated to match.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        If Not DelStr.Contains(ListBox1.SelectedItem.ToString) Then Exit Sub
        Dim sql As String = "update section_project_info set Elems=? where SectionName=?"
        g_db.SqlParameters.Clear()
        Dim s = ""
        Select Case ListBox1.SelectedItem.ToString
            Case "基础工程"
                s = "预制桩,冲(钻)孔灌注桩,沉管灌注桩,人工挖孔灌注桩,条形基础(桩承台),独立基础(桩承台),筏板基础,基础梁,集水井,设备基础,基坑开挖,柱墩,砖基础"
            Case "主体工程"
                s = "框架柱,墙柱,柱帽,框架梁,次梁,独立梁,连梁,悬挑梁,现浇板,板加腋,楼梯,砼外墙,砼内墙,梁加腋"
            Case "二次构件"
                s = "构造柱,砌体柱,砌体外墙,砌体内墙,间壁墙,圈梁,反梁,过梁,窗台,压顶"
            Case "装饰装修"
                s = "楼地面,内墙面,天棚,独立柱面,外墙面,屋面装饰,梁侧装饰,踢脚线,墙裙"
            Case "其它土建"
                s = "底板防水,侧壁防水,上口防水,底板后浇带,栏板,栏杆,幕墙,门,窗,洞,飘窗,转角飘窗,门联窗,壁龛,砖墙保温,砼墙保温,梁保温,柱保温,外墙防水,外墙脚手架,建筑面积,梁板墙后浇带,空调板,坡道,台阶,散水,地沟,腰线,挑檐天沟,泛水,雨篷,点构件,线构件,面构件,体构件,型钢"
            Case "强电", "弱电", "采暖", "燃气", "消防", "给排水", "空调风", "空调水"
                Dim str1 = ListBox1.SelectedItem.ToString
                ' Relies on arrXmlType having been filled by GetAZXmlTypeData during InitNode. A
                ' specialty missing from it exits before any update.
                If Not arrXmlType.Contains(str1) Then
                    Exit Sub
                End If
                For Each x As RaldaZa.Az3D.Base.SpecialtyItem In azXmlConfig.SpecialtysByCptTypeList
                    If x.Name <> str1 Then Continue For '和构件类别相同的集合
                    For Each y As RaldaZa.Az3D.Base.ClassificationItem In x.ClassificationItemList
                        s = s & y.Name.ToString & "-" & str1 & ","
                    Next
                Next
                If Not String.IsNullOrEmpty(s) Then
                    s = s.TrimEnd(",")
                End If
        End Select

        g_db.SqlParameters.Add(s, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ListBox1.SelectedItem.ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        For Each p As ProjectData In pds
            If p.ProjectName = ListBox1.SelectedItem.ToString Then
                p.ProjectElems = s
                SetStatu1()
                Dim entries As String() = Split(s, ",")
                For Each rt As TreeNode In TreeView1.Nodes
                    For Each sub1 As TreeNode In rt.Nodes
                        For Each sub2 As TreeNode In sub1.Nodes
                            ' Unlike the selection handler, an entry must equal the leaf name, or
                            ' leaf-category, exactly.
                            If entries.Contains(sub2.Text) OrElse entries.Contains(sub2.Text & "-" & sub1.Text) Then
                                sub2.Checked = True
                                ' Same set-to-1-then-toggle step as in the selection handler,
                                ' leaving each match checked.
                                sub2.ImageIndex = 1
                                sub2.StateImageIndex = 1
                                Call ChangeStatu(sub2)
                            End If
                        Next
                    Next
                Next
                checkPro = False
            End If
        Next
    End Sub

    Private Sub ListBox1_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles ListBox1.MeasureItem
        ' Fixed row height, used because DrawMode is OwnerDrawVariable.
        e.ItemHeight = 30
    End Sub

    ''' <summary>
    ''' A click on a node toggles it unless the click expanded or collapsed it. Either way, the
    ''' selected project's Elems is refreshed from the tree.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(sender As Object,
            e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        '如果是展开或关闭节点时，节点的图标发生改变，则不改变节点的Checked属性 
        If Not m_bExpandNode1 Then
            Call ChangeStatu(e.Node)
        Else
            m_bExpandNode1 = False
        End If
        FreshPds()
    End Sub

    ''' <summary>
    ''' Toggles one node: unchecked becomes checked, and checked or mixed becomes unchecked.
    ''' Descendants then copy the new state and ancestors are recomputed.
    ''' </summary>
    Sub ChangeStatu(ByVal Node As TreeNode)
        If Node.ImageIndex = 1 Then
            Node.ImageIndex = 0
            Node.SelectedImageIndex = 0
        Else
            Node.ImageIndex = 1
            Node.SelectedImageIndex = 1
        End If
        '设置子节点集状态
        Call ChangeSubNodeStatus(Node)
        '设置父节点的状态
        Call ChangeParentNodeStatus(Node)
    End Sub

    ''' <summary>
    ''' Copies the node's state to every descendant. A checked node checks them; any other state
    ''' unchecks them.
    ''' </summary>
    Sub ChangeSubNodeStatus(ByVal Node As TreeNode)

        If Node.Nodes.Count > 0 Then
            If Node.Nodes.Count = 0 Then Exit Sub
            For Each dd As TreeNode In Node.Nodes
                If Node.ImageIndex = 0 Then
                    If dd.ImageIndex <> 0 Then
                        dd.ImageIndex = 0
                        dd.SelectedImageIndex = 0
                    End If
                Else
                    If dd.ImageIndex = 1 Then
                    Else
                        dd.ImageIndex = 1
                        dd.SelectedImageIndex = 1
                    End If
                End If
                '递归
                ChangeSubNodeStatus(dd)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes ancestors after Node changed. When Node is checked, an unchecked parent first
    ''' becomes mixed, and the parent becomes checked once every sibling is checked. When Node is
    ''' unchecked or mixed, any sibling not unchecked makes the parent and its ancestors mixed,
    ''' while all-unchecked siblings make the parent unchecked. Example: checking one of three
    ''' unchecked leaves makes its category and root mixed; checking the other two makes the
    ''' category checked, and the root is reconsidered.
    ''' </summary>
    Sub ChangeParentNodeStatus(ByVal Node As TreeNode)
        If Node.Parent IsNot Nothing Then
            If Node.ImageIndex = 0 Then
                If Node.Parent.ImageIndex = 1 Then
                    Node.Parent.ImageIndex = 2
                    Node.Parent.SelectedImageIndex = 2
                    ChangeParentNodeStatus(Node.Parent)
                End If
                For Ins As Integer = 0 To Node.Parent.Nodes.Count - 1
                    ' A sibling that is not checked leaves the parent as it is and stops the scan.
                    If Node.Parent.Nodes(Ins).ImageIndex <> 0 Then Exit Sub
                    If Ins = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 0 Then
                            Node.Parent.ImageIndex = 0
                            Node.Parent.SelectedImageIndex = 0
                            ChangeParentNodeStatus(Node.Parent)
                        End If
                    End If
                Next
            Else
                If Node.ImageIndex = 2 Then
                    ChageParentsnode(Node.Parent)
                End If

                For A As Integer = 0 To Node.Parent.Nodes.Count - 1
                    If Node.Parent.Nodes(A).ImageIndex <> 1 Then
                        ChageParentsnode(Node.Parent)
                        Exit For
                    End If
                    If A = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 1 Then
                            Node.Parent.ImageIndex = 1
                            Node.Parent.SelectedImageIndex = 1
                            ChangeParentNodeStatus(Node.Parent)
                        End If
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks Node and its ancestors mixed, stopping at the first one already mixed, since that
    ''' node's ancestors are then expected to be mixed too.
    ''' </summary>
    Sub ChageParentsnode(ByVal Node As TreeNode)

        If Node Is Nothing Then Exit Sub
        If Node.ImageIndex <> 2 Then
            Node.ImageIndex = 2
            Node.SelectedImageIndex = 2
            If Node.Parent IsNot Nothing Then
                ChageParentsnode(Node.Parent)

            End If
        End If

    End Sub

    ''' <summary>
    ''' The first collapse or expand event after load only consumes m_bInit1. Later events flag the
    ''' next node click as an expand/collapse click.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True '以便在加载后的单击事件中不改变图标
        End If
    End Sub

    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True '以便在加载后的单击事件中不改变图标
        End If
    End Sub

    ''' <summary>
    ''' ExpandAll raises BeforeExpand, so the flag is cleared to keep the next click from being
    ''' ignored.
    ''' </summary>
    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        '使用ExpandAll方法展开所有节点
        TreeView1.ExpandAll()
        m_bExpandNode1 = False
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        TreeView1.CollapseAll()
        ' Same reset after CollapseAll, which raises BeforeCollapse.
        m_bExpandNode1 = False
    End Sub
End Class
