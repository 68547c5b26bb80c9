' Edits which component types belong to each construction section and saves the result to the
' section_project_info table. On load, the sections and their comma-separated element lists are
' read into pds, and the list box shows the section names. A two-level tree of component types is
' built from pub_cpt_type and pub_cpt_class and ordered by an XML file. Check state lives in each
' node's ImageIndex (0 included, 1 excluded, 2 partial), and every click, select-all or clear-all
' rewrites the selected section's entry in pds through FreshPds. Only the save button writes pds
' to the database; the restore-defaults button updates its own row at once.
Imports System.Xml
Imports System.IO.Path
Imports System.Reflection.Assembly
Imports System.Data.OleDb
Imports SqlDbOperating.SqlPublicModule
Imports System.Windows.Forms

Public Class AscriptionProjectFrm
    ''' <summary>
    ''' In-memory copy of every section row; entries are found by name, and Button5 writes the whole
    ''' list back.
    ''' </summary>
    Dim pds As New List(Of ProjectData)
    ''' <summary>
    ''' Raised while ListBox1_SelectedIndexChanged sets Checked on nodes, so TreeView1_AfterCheck
    ''' returns early.
    ''' </summary>
    Dim checkPro As Boolean = False '是否在选择段名称，是则未true
    ''' <summary>
    ''' 窗口加载
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AscriptionProjectFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Init must run first: it fills pds and attaches the image list that the tree nodes and
        ' SetStatu rely on.
        Init()

        If pds.Count <> 0 Then
            ListBox1.Items.Clear()
            For Each pd In pds
                ListBox1.Items.Add(pd.ProjectName)
            Next
        End If
        ' Owner-drawn variable mode makes the list box call ListBox1_MeasureItem and
        ' ListBox1_DrawItem, giving each name a 30-pixel row.
        ListBox1.DrawMode = DrawMode.OwnerDrawVariable

        InitNode()
        '将TreeView1折叠
        TreeView1.Nodes(0).Expand()
        ' When the first root has children, expanding it uses up the m_bInit1 one-shot in
        ' BeforeExpand, and the collapse then sets m_bExpandNode1. The flag is reset next, or the
        ' user's first node click would be ignored.
        TreeView1.Nodes(0).Collapse()
        m_bExpandNode1 = False
        ' All nodes start at image 0, so every type shows as included until a section is selected.
        SetStatu()
    End Sub
    ''' <summary>
    ''' 初始化信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init()
        Dim s_sql As String = "select * from section_project_info"
        Dim ds As New DataSet
        g_db.QueryInterfacePara(s_sql, ds)
        ' Blank SectionName or Elems values leave the ProjectData defaults in place rather than
        ' storing an empty string.
        For Each rw As DataRow In ds.Tables(0).Rows
            Dim pd As New ProjectData
            If rw("SectionName").ToString() <> "" Then
                pd.ProjectName = rw("SectionName").ToString()
            End If
            If rw("Elems").ToString() <> "" Then
                pd.ProjectElems = rw("Elems").ToString()
            End If
            pds.Add(pd)
        Next
        InitImageList()
    End Sub
    Private Sub InitImageList()
        Dim m_ImageList As New ImageList
        With m_ImageList
            .Images.Add(My.Resources.Resources.CheckChecked)
            .Images.Add(My.Resources.Resources.CheckUnchecked)
            .Images.Add(My.Resources.Resources.CheckIndeterminate)
        End With
        TreeView1.ImageList = m_ImageList
    End Sub

    Private Sub ListBox1_DrawItem(sender As System.Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()
        Dim Spering As Double = (e.Bounds.Height - e.Font.Height) / 2
        Dim StringFomat As New StringFormat '表示集中的 Display 操作
        StringFomat.Alignment = StringAlignment.Near ' 获取或设置文本的水平对齐方式
        StringFomat.LineAlignment = StringAlignment.Center ' 获取或设置文本的垂直对齐方式
        ' Text is left-aligned and vertically centred in the 30-pixel bounds set by
        ' ListBox1_MeasureItem.
        e.Graphics.DrawString(ListBox1.Items(e.Index).ToString, e.Font, New SolidBrush(Color.Black), e.Bounds, StringFomat)

    End Sub

    '新建施工段，获取施工段名称
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim addForm As New AddPro
        Dim Lenght = ListBox1.Items.Count - 1
        ' The current names are handed to the AddPro dialog before it is shown.
        For i = 0 To Lenght
            addForm.names.Add(ListBox1.Items(i).ToString())
        Next
        If addForm.ShowDialog() = DialogResult.OK Then
            ' A new section starts with no element list; it gets one only when nodes are clicked
            ' while it is selected, via FreshPds.
            ListBox1.Items.Add(addForm.TextBox1.Text)
            Dim pd As New ProjectData
            pd.ProjectName = addForm.TextBox1.Text
            pds.Add(pd)
        End If
    End Sub

    '删除施工段
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim dictname = New String() {"主体工程", "其它土建", "装饰装修", "二次构件", "基础工程"}
        If ListBox1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' The five built-in section names cannot be deleted; Button7 restores their defaults
        ' instead.
        If dictname.Contains(ListBox1.Items(ListBox1.SelectedIndex).ToString()) Then
            Exit Sub
        End If
        For Each pd In pds
            If pd.ProjectName = ListBox1.Items(ListBox1.SelectedIndex).ToString() Then
                ' Exit For right after Remove stops the loop over the list it just modified, so
                ' only the first entry with that name is removed.
                pds.Remove(pd)
                Exit For
            End If
        Next
        Dim index = ListBox1.SelectedIndex
        ' Selecting index 0 first raises ListBox1_SelectedIndexChanged, so the tree shows the
        ' first section; the chosen item is then removed by its saved index.
        ListBox1.SelectedIndex = 0
        ListBox1.Items.Remove(ListBox1.Items(index))
    End Sub
    ''' <summary>
    ''' 初始化树状列表
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitNode()
        TreeView1.Nodes.Clear()
        Dim ds As DataSet = Nothing
        Dim blnSuccess As Boolean
        g_db.SqlParameters.Clear()
        ' Rows come back ordered by id; that order survives only if OrderTreeNode finds no XML
        ' type list.
        blnSuccess = g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息")
        If blnSuccess = False Then Exit Sub
        Dim row As DataRow
        Dim t_node As TreeNode
        Dim t_col As New Collection
        For Each row In ds.Tables(0).Rows
            t_node = New TreeNode(CStr(row.Item("cpttype")))
            AddSubNode(t_node, CInt(row.Item("id")))
            ' Each root is keyed by its type name so OrderTreeNode can look it up by the names in
            ' the XML file.
            t_col.Add(t_node, CStr(row.Item("cpttype")))
        Next
        OrderTreeNode(t_col)
        For Each t_node In t_col
            TreeView1.Nodes.Add(t_node)
        Next

    End Sub

    ''' <summary>
    ''' 添加树状节点
    ''' </summary>
    ''' <param name="PNode"></param>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub AddSubNode(ByVal PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim blnSuccess As Boolean
        Dim blneeydCalc As Boolean = True
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        ' The single ? placeholder is filled positionally from SqlParameters, which was cleared so
        ' no value from an earlier query remains.
        blnSuccess = g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！")
        If blnSuccess = False Then Exit Sub
        Dim i As Integer
        Dim pText As String = PNode.Text
        Dim CurType As String
        For i = 0 To ds.Tables(0).Rows.Count - 1
            CurType = CStr(ds.Tables(0).Rows(i).Item("typename"))
            ' Under the one parent type handled specially, only a single child type is kept; under
            ' every other parent, types listed in IsNeedCalc are skipped.
            If pText = "板" Then  ''如果父类是“板”
                If CurType <> "现浇板" Then '只添加现浇板
                    Continue For
                End If
            Else '如果父类不是“板”，那么要根据type来判断是否需要计算
                blneeydCalc = IsNeedCalc(CurType)
                If blneeydCalc = False Then '不计算
                    Continue For
                End If
            End If

            PNode.Nodes.Add(CStr(ds.Tables(0).Rows(i).Item("typename")))
        Next

    End Sub

    ''' <summary>
    ''' 判断该构件子节构件是否需要计算
    ''' </summary>
    ''' <param name="curType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsNeedCalc(ByVal curType As String) As Boolean
        ' Child types in this list are never added to the tree, so they can never appear in an
        ' element list built by FreshPds.
        Dim unNeedtypes() As String = {"垫层", "砖模", "土方", "桩基", "暗梁", "房间", "梯段"}
        Dim unNeedCalcComponentType As ArrayList = New ArrayList(unNeedtypes)
        If unNeedCalcComponentType.Contains(curType) = True Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' 按照xml配置文件对构件排序
    ''' </summary>
    ''' <param name="colTreeNode"></param>
    ''' <remarks></remarks>
    Private Sub OrderTreeNode(ByRef colTreeNode As Collection)

        Dim types As ArrayList = GetXmlTypeData()
        ' With no XML list, the collection is left untouched and the id order from InitNode stays.
        If types Is Nothing OrElse types.Count = 0 Then
            Exit Sub
        End If
        Dim col As New Collection

        ' Roots follow the XML order. A root whose type name is not in the XML list is dropped
        ' from the tree, and XML names with no matching root are ignored.
        For Each nodeName As String In types
            If colTreeNode.Contains(nodeName) Then
                col.Add(colTreeNode.Item(nodeName))
            End If
        Next

        ' ByRef lets the caller's variable point at the reordered collection.
        colTreeNode = col
    End Sub

    ''' <summary>
    ''' 获取配置文件xml中的子节点数值
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetXmlTypeData() As ArrayList
        '文件路径
        Dim typelist As New ArrayList
        Dim xmlDoc As New XmlDocument
        Dim strfile As String = GetDirectoryName(GetExecutingAssembly.Location) & "\PropertyConfig\ComponentType.xml"
        ' Any failure while loading or reading the file is swallowed, so the caller gets whatever
        ' names were read before it, possibly none.
        Try
            Dim u_config As New ProjectXmlAndImge.docConfigLib
            xmlDoc = u_config.loadXml(strfile)
            Dim rootNode As XmlNode = xmlDoc.SelectSingleNode("//root")

            Dim x_row As Xml.XmlElement
            For Each x_row In rootNode.ChildNodes
                ' Each child of root contributes its Name attribute, in document order.
                typelist.Add(x_row.GetAttribute("Name"))
            Next

        Catch ex As Exception

        End Try
        Return typelist
    End Function


    Private Sub TreeView1_AfterCheck(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        If checkPro = True Then
            Exit Sub
        End If
    End Sub
    Private Sub FreshPds()
        If ListBox1.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' Only second-level nodes are read; a child counts as part of the section when its
        ' ImageIndex is 0.
        Dim listchild As New List(Of String)
        For Each node As TreeNode In TreeView1.Nodes
            For Each subNode As TreeNode In node.Nodes
                If subNode.ImageIndex = 0 Then
                    listchild.Add(subNode.Text)
                End If
            Next
        Next
        For Each pd In pds
            If pd.ProjectName = ListBox1.SelectedItem.ToString() Then
                Dim str As String = ""
                ' Joins the names with commas and no trailing comma: checked A and B give "A,B",
                ' and none gives an empty string.
                For i = 0 To listchild.Count - 1
                    If i = listchild.Count - 1 Then
                        str = str + listchild(i)
                    Else
                        str = str + listchild(i) + ","
                    End If
                Next
                pd.ProjectElems = str
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 更改所有子节点
    ''' </summary>
    ''' <param name="Node"></param>
    ''' <remarks></remarks>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        ' Sets Checked on every descendant to the given state, depth-first; it leaves untouched
        ' the ImageIndex values that FreshPds reads.
        If Node.Nodes.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            Dim nodechild As TreeNode = Node.Nodes(i)
            If nodechild.Nodes.Count > 0 Then
                CheckNode(nodechild, nodechild.Checked)
            End If
        Next
    End Sub


    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        Me.Close()
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Saving replaces the whole table: every row is deleted, then each pds entry is inserted,
        ' so sections deleted from the list vanish from the table.
        Dim sql As String = "delete from section_project_info"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True)
        For Each pd In pds
            sql = "insert into section_project_info (SectionName,Elems) values(?,?)"
            ' Parameters are cleared before each insert so the two placeholders get only this
            ' entry's name and elements.
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pd.ProjectName)
            g_db.SqlParameters.Add(pd.ProjectElems)
            g_db.ExecSQLPara(sql, True)
        Next
        Me.Close()
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' Select all: every node goes to image 0, then the selected section's list is rebuilt from
        ' the tree.
        SetStatu()
        FreshPds()
    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        ' Clear all: every node goes to image 1, leaving the selected section with an empty list.
        SetStatu1()
        FreshPds()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        checkPro = True
        ' Every node is reset to excluded (1); each listed child is set to 1, then ChangeStatu
        ' flips it to 0 and updates its parent. For example, a root with children A and B and
        ' elements "A" ends with A at 0, B at 1 and the root at 2.
        SetStatu1()
        For Each pd In pds
            If pd.ProjectName = ListBox1.SelectedItem.ToString() Then
                ' An empty element list splits into one empty string, which matches no node that
                ' has text.
                Dim ss() As String = Split(pd.ProjectElems, ",")
                For Each node As TreeNode In TreeView1.Nodes
                    For Each subNode As TreeNode In node.Nodes
                        If ss.Contains(subNode.Text) Then
                            subNode.Checked = True
                            subNode.ImageIndex = 1
                            subNode.StateImageIndex = 1
                            ChangeStatu(subNode)
                        End If
                    Next
                Next
                Exit For
            End If
        Next
        checkPro = False
        ' Built-in sections can be restored but not deleted; user sections are the reverse.
        Dim dictname = New String() {"基础工程", "主体工程", "二次构件", "装饰装修", "其它土建"}
        If dictname.Contains(ListBox1.SelectedItem.ToString()) Then
            Button2.Enabled = False
            Button7.Enabled = True
        Else
            Button2.Enabled = True
            Button7.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Marks every root and child with image 0, the included state read by FreshPds; deeper levels
    ''' are not touched.
    ''' </summary>
    Private Sub SetStatu()
        For Each node As TreeNode In TreeView1.Nodes
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
            For Each subNode As TreeNode In node.Nodes
                subNode.ImageIndex = 0
                subNode.SelectedImageIndex = 0
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same walk as SetStatu, but with image 1, the excluded state.
    ''' </summary>
    Private Sub SetStatu1()
        For Each node As TreeNode In TreeView1.Nodes
            node.ImageIndex = 1
            node.SelectedImageIndex = 1
            For Each subNode As TreeNode In node.Nodes
                subNode.ImageIndex = 1
                subNode.SelectedImageIndex = 1
            Next
        Next
    End Sub
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        If ListBox1.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim nowPros = New String() {"基础工程", "主体工程", "二次构件", "装饰装修", "其它土建"}
        If nowPros.Contains(ListBox1.SelectedItem.ToString) = False Then
            Exit Sub
        End If

        ' Unlike other edits, this writes the default list to the table straight away, then
        ' mirrors it into pds and the tree.
        Dim sql As String = "update section_project_info set Elems=? where SectionName=?"
        g_db.SqlParameters.Clear()

        Dim str As String = ""
        Select Case ListBox1.SelectedItem.ToString()
            Case "基础工程"
                str = "预制桩,冲(钻)孔灌注桩,沉管灌注桩,人工挖孔灌注桩,条形基础(桩承台),独立基础(桩承台),筏板基础,基础梁,集水井,设备基础,基坑开挖,柱墩,砖基础"

            Case "主体工程"
                str = "框架柱,墙柱,柱帽,框架梁,次梁,独立梁,连梁,悬挑梁,现浇板,板加腋,楼梯,砼外墙,砼内墙,梁加腋"

            Case "二次构件"
                str = "构造柱,砌体柱,砌体外墙,砌体内墙,间壁墙,圈梁,反梁,过梁,窗台,压顶"

            Case "装饰装修"
                str = "楼地面,内墙面,天棚,独立柱面,外墙面,屋面装饰,梁侧装饰,踢脚线,墙裙"

            Case "其它土建"
                str = "底板防水,侧壁防水,上口防水,底板后浇带,栏板,栏杆,幕墙,门,窗,洞,飘窗,转角飘窗,门联窗,壁龛,砖墙保温,砼墙保温,梁保温,柱保温,外墙防水,外墙脚手架,建筑面积,梁板墙后浇带,空调板,坡道,台阶,散水,地沟,腰线,挑檐天沟,泛水,雨篷,点构件,线构件,面构件,体构件,型钢"

        End Select
        ' Parameter order matches the placeholders: element list first, then section name.
        g_db.SqlParameters.Add(str)
        g_db.SqlParameters.Add(ListBox1.SelectedItem.ToString())
        g_db.ExecSQLPara(sql, True)

        For Each pd In pds
            If pd.ProjectName = ListBox1.SelectedItem.ToString() Then
                pd.ProjectElems = str
                SetStatu1()
                ' Same reset-and-flip sequence as ListBox1_SelectedIndexChanged, so listed
                ' children end at image 0.
                For Each node As TreeNode In TreeView1.Nodes
                    For Each subNode As TreeNode In node.Nodes
                        If Split(str, ",").Contains(subNode.Text) Then
                            subNode.Checked = True
                            subNode.ImageIndex = 1
                            subNode.StateImageIndex = 1
                            ChangeStatu(subNode)
                        End If
                    Next
                Next
                checkPro = False
            End If
        Next
    End Sub

    Private Sub ListBox1_MeasureItem(sender As System.Object, e As System.Windows.Forms.MeasureItemEventArgs) Handles ListBox1.MeasureItem
        e.ItemHeight = 30
    End Sub
    ''' <summary>
    ''' Set by the expand and collapse handlers so that the next NodeMouseClick only clears it
    ''' instead of toggling the node.
    ''' </summary>
    Dim m_bExpandNode1 As Boolean        '点击未展开的节点标记为true,单击展开节点事件的响应将不会改变节点状态
#Region "treeview改变的相关函数"
    Private Sub TreeView1_NodeMouseClick(sender As System.Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick    '单击treeview节点触发的事件
        ' A click that only expanded or collapsed a node leaves its state alone; either way, the
        ' selected section's list is rebuilt afterwards.
        If m_bExpandNode1 = False Then
            ChangeStatu(e.Node)
        Else
            m_bExpandNode1 = False       '只有m_bExpandNode1=false时，单击才会根据图片索引值选择或不选，
        End If   '否则仅仅是展开节点，不改变节点状态
        FreshPds()
    End Sub
    '单击checkbox
    Public Sub ChangeStatu(ByVal Node As TreeNode)     '点击节点前的复选框时改变节点状态
        ' Toggles between 0 and 1; a partial node (2) becomes 1, so all of its children are then
        ' excluded.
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
    '改变子节点状态，父节点选中，则所有子节点选中，父节点不选中，则子节点都不选中
    Public Sub ChangeSubNodeStatus(ByVal Node As TreeNode)
        If Node.Nodes.Count > 0 Then
            If Not Node.Nodes.Count = 0 Then
                For Each n As TreeNode In Node.Nodes
                    ' A parent at 2 falls to the else branch and pushes 1 onto all descendants,
                    ' the same as a parent at 1.
                    If Node.ImageIndex = 0 Then        '父节点不选中，所有子节点不选中
                        If Not n.ImageIndex = 0 Then
                            n.ImageIndex = 0
                            n.SelectedImageIndex = 0
                        End If
                    Else
                        If Not n.ImageIndex = 1 Then   '父节点选中，所有子节点都选中
                            n.ImageIndex = 1
                            n.SelectedImageIndex = 1
                        End If
                    End If
                    ChangeSubNodeStatus(n)    '子节点递归调用
                Next
            End If
        End If
    End Sub
    '改变父节点状态，父节点未选中则全部子节点都未选中，父节点图片索引为2则至少有一个子节点为选中
    Public Sub ChangeParentNodeStatus(ByVal Node As TreeNode)
        If Not Node.Parent Is Nothing Then
            ' The node is now included: a fully excluded parent becomes partial, and a parent
            ' whose children are all at 0 becomes 0; each change climbs one level further up.
            If Node.ImageIndex = 0 Then   '改变为未选中，则所有子节点都为未选中，否则，父节点的图片索引为2(部分选中)或1(全选)
                If Node.Parent.ImageIndex = 1 Then   '兄弟节点有选中的，父节点也为选中
                    Node.Parent.ImageIndex = 2
                    Node.Parent.SelectedImageIndex = 2
                    ChangeParentNodeStatus(Node.Parent)
                End If
                For i As Integer = 0 To Node.Parent.Nodes.Count - 1   '兄弟节点没有选中的，父节点也不选中
                    If Not Node.Parent.Nodes(i).ImageIndex = 0 Then
                        Exit For
                    End If
                    If i = Node.Parent.Nodes.Count - 1 AndAlso Not Node.Parent.ImageIndex = 0 Then
                        Node.Parent.ImageIndex = 0
                        Node.Parent.SelectedImageIndex = 0
                        ChangeParentNodeStatus(Node.Parent)
                        Exit Sub
                    End If
                Next
                Exit Sub    '所有子节点为选中则不需要向上递归查找父节点
            End If
            If Node.ImageIndex = 2 Then        '单击后checkbox为部分选中的状态，父节点状态记为选中
                ChageParentsnode(Node.Parent)  '父节点的父节点递归
            End If
            ' The node is excluded or partial: any sibling not at 1 makes the parent and its
            ' ancestors partial, while all siblings at 1 make the parent 1 and repeat the check
            ' one level up. For example, excluding one of three included children finds a sibling
            ' at 0 and marks the parent 2.
            For i As Integer = 0 To Node.Parent.Nodes.Count - 1   '兄弟节点中有未选中的，则父节点状态为部分选中 ，兄弟节点全部选中，父节点状态为选中
                If Not Node.Parent.Nodes(i).ImageIndex = 1 Then
                    ChageParentsnode(Node.Parent)                 '父节点的父节点递归
                    Exit For
                End If
                If i = Node.Parent.Nodes.Count - 1 AndAlso Not Node.Parent.ImageIndex = 1 Then    '兄弟节点全部选中
                    Node.Parent.ImageIndex = 1
                    Node.Parent.SelectedImageIndex = 1
                    ChangeParentNodeStatus(Node.Parent)
                End If
            Next
        End If
    End Sub
    '更改父节点
    Public Sub ChageParentsnode(ByVal Node As TreeNode)
        If Node Is Nothing Then '父节点为空，无父节点
            Exit Sub
        End If
        ' Climbing stops at the first node that is already at 2.
        If Not Node.ImageIndex = 2 Then
            Node.ImageIndex = 2
            Node.SelectedImageIndex = 2
            If Not Node.Parent Is Nothing Then   '父节点的父节点
                ChageParentsnode(Node.Parent)    '父节点的父节点递归
            End If
        End If
    End Sub
    ''' <summary>
    ''' One-shot flag so that the programmatic Expand in the Load handler does not count as a user
    ''' click on an expander.
    ''' </summary>
    Private m_bInit1 As Boolean = True
    Private Sub TreeView1_BeforeCollapse(sender As System.Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub
    Private Sub TreeView1_BeforeExpand(sender As System.Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If    '点击节点前的加号或减号时m_bExpandNode1 = True
    End Sub
#End Region

End Class
