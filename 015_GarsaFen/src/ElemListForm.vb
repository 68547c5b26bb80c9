' Shows the document's components in two tri-state check trees, TreeView1 for civil (土建) parts and
' TreeView2 for installation (安装) parts. In these trees a checked node means its elements are
' visible in the active view and an unchecked node means they are hidden. Init_TJ must run first:
' it builds both trees from library dictionaries keyed by category name and type id, creates the
' HideEventHandler and its ExternalEvent, and sets each node's state from the elements' hidden
' status. Clicking a node toggles it, spreads the new state to its children and ancestors,
' rebuilds the key-to-ElementId map with GetAllElement and raises the external event, so the
' handler applies the change inside Revit's API context. Tab changes, Button1 and closing the form
' also load the shared handler's fields and raise the same event.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ElemListForm
    ''' <summary>
    ''' Assigned only in Init_TJ, and every tree-building and state method calls GetElement or
    ''' ActiveView on it, so none of them may run before Init_TJ.
    ''' </summary>
    Dim doc As Document
    ''' <summary>
    ''' Shared flag that is True from Init_TJ until FormClosed, readable without a form instance.
    ''' </summary>
    Public Shared BelemList As Boolean = False
    ''' <summary>
    ''' One handler instance is reused for every request; Raise takes no arguments, so the form
    ''' passes all data by setting the handler's public fields just before each Raise.
    ''' </summary>
    Dim m_Handler As HideEventHandler
    Dim m_ExEvent As ExternalEvent
    ''' <summary>
    ''' m_bInit1 and m_bInit3 let the first BeforeExpand of each tree pass as an initial expansion;
    ''' m_bExpandNode1 is shared by both trees and makes the next NodeMouseClick be skipped once.
    ''' </summary>
    Dim m_bInit1 As Boolean = True
    Dim m_bExpandNode1 As Boolean = False
    Dim m_bInit3 As Boolean = True
    Dim m_bExpandNode3 As Boolean = False
    ''' <summary>
    ''' Display style of the active view when the form opened, handed back to the handler on close
    ''' and when the civil tab is selected.
    ''' </summary>
    Dim m_OldDisplayStyle As DisplayStyle = Nothing
    ''' <summary>
    ''' Copied into the handler inside Init_TJ, so it must be set before Init_TJ is called.
    ''' </summary>
    Public funName As String = ""
    Public TjElemNameList As New List(Of String) '土建存储构件名集合
    Public AZElemNameList As New List(Of String) '安装存储构件名集合

    ''' <summary>
    ''' Category name to a map from a type element id, stored as Integer, to the ids of the elements
    ''' of that type; the tree nodes are built from these keys.
    ''' </summary>
    Public AllElementDic As New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))
    Public AllAZElementDic As New Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId)))

    ''' <summary>
    ''' Order matters: doc must be set before the trees are built, the trees must exist before their
    ''' states are computed, and the handler must exist before any click or tab event can use it.
    ''' </summary>
    Public Sub Init_TJ(ByVal uiDoc As UIDocument)
        BelemList = True
        doc = uiDoc.Document
        InitTreeView()
        InitTreeViewAZ()
        m_Handler = New HideEventHandler()
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.funName = funName
        m_OldDisplayStyle = doc.ActiveView.DisplayStyle
        Dim d As Double = 0
        Dim dx As Double = 0
        Try
            ' Any exception is swallowed, so d and dx stay 0 and the form keeps its default
            ' location.
            RevitLibIxreVik.RevitVersionClass.GetRectangle(uiDoc, dx, 0, d, 0)
        Catch ex As Exception
        End Try
        ' d becomes the X and dx the Y coordinate, each pushed by a fixed offset; the Double
        ' values are converted implicitly to the Integer arguments of Point.
        If d <> 0 OrElse dx <> 0 Then
            Me.Location = New System.Drawing.Point(d + 260, dx + 170)
        End If
        InitImageList()
        Call InitElemNode_TJ() '初始化节点
        Call InitElemNode_AZ()
        ' Expanding from code fires BeforeExpand, which uses up the m_bInit flags so this
        ' expansion is not taken as a user click on the plus/minus sign.
        TreeView1.Nodes(0).Expand() '展开第一个节点，第一个级节点
        TreeView2.Nodes(0).Expand() '展开第一个节点，第一个级节点
    End Sub
    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     InitTreeView
    ' Description:
    '     初始化节点
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Private Sub InitTreeView()
        AllElementDic = ComponentFunctionLib.GetElementClass.GetListNameDicAndElemID()
        TreeView1.Nodes.Clear()
        ' Tree shape is root 全部, then one node per category whose Name and Text are the category
        ' key, then one node per type whose Tag holds the Integer type id.
        Dim ALL As TreeNode = TreeView1.Nodes.Add("全部")
        For Each item As KeyValuePair(Of String, Dictionary(Of Integer, List(Of ElementId))) In AllElementDic
            Dim rootNode As TreeNode = ALL.Nodes.Add(item.Key)
            rootNode.Name = item.Key
            rootNode.ImageIndex = 0
            For Each item2 As KeyValuePair(Of Integer, List(Of ElementId)) In item.Value
                ' The visible text is the name of the type element, looked up by building an
                ' ElementId from the Integer key.
                Dim ElemNode As TreeNode = rootNode.Nodes.Add(doc.GetElement(New ElementId(item2.Key)).Name)
                ElemNode.ImageIndex = 0
                ElemNode.Tag = item2.Key
            Next
        Next
    End Sub
    Private Sub InitTreeViewAZ()
        Dim XmlDatas As Dictionary(Of String, List(Of String))
        XmlDatas = ComponentFunctionLib.GetElementClass.GetXMLDatas(False, True) '不含土建数据
        AllAZElementDic = ComponentFunctionLib.GetElementClass.GetAZListNameDicAndElemID(XmlDatas)
        TreeView2.Nodes.Clear()
        Dim ALL As TreeNode = TreeView2.Nodes.Add("全部")
        For Each item As KeyValuePair(Of String, Dictionary(Of Integer, List(Of ElementId))) In AllAZElementDic
            Dim rootNode As TreeNode = ALL.Nodes.Add(item.Key)
            rootNode.Name = item.Key
            rootNode.ImageIndex = 0
            For Each item2 As KeyValuePair(Of Integer, List(Of ElementId)) In item.Value
                Dim ElemNode As TreeNode = rootNode.Nodes.Add(doc.GetElement(New ElementId(item2.Key)).Name)
                ElemNode.ImageIndex = 0
                ElemNode.Tag = item2.Key
            Next
        Next
    End Sub
    ''' <summary>
    ''' Image order is the state code used everywhere in this form: 0 checked, 1 unchecked, 2
    ''' indeterminate.
    ''' </summary>
    Private Sub InitImageList()
        Dim imageList As New ImageList()
        imageList.Images.Add(My.Resources.Resources.CheckChecked)
        imageList.Images.Add(My.Resources.Resources.CheckUnchecked)
        imageList.Images.Add(My.Resources.Resources.CheckIndeterminate)
        TreeView1.ImageList = imageList '关键代码
        TreeView2.ImageList = imageList '关键代码
    End Sub
    ''' <summary>
    ''' Post-order pass: leaves are set first from element visibility, then each parent from its
    ''' children, so a parent always sees its children's final states.
    ''' </summary>
    Private Sub GetcurNodeState(nodes As TreeNode, coll As Dictionary(Of String, List(Of ElementId)))
        If nodes.Nodes.Count > 0 Then '二级、三级节点
            For index As Integer = 0 To nodes.Nodes.Count - 1
                GetcurNodeState(nodes.Nodes(index), coll)
            Next
            Dim checkedcount As Integer = 0
            Dim uncheckedCount As Integer = 0
            For index As Integer = 0 To nodes.Nodes.Count - 1
                ' Children in state 2 count toward neither total, so any indeterminate child makes
                ' the parent indeterminate.
                If nodes.Nodes(index).ImageIndex = 0 Then
                    checkedcount += 1
                ElseIf nodes.Nodes(index).ImageIndex = 1 Then
                    uncheckedCount += 1
                End If
            Next
            If checkedcount = nodes.Nodes.Count Then
                nodes.ImageIndex = 0
            ElseIf uncheckedCount = nodes.Nodes.Count Then
                nodes.ImageIndex = 1
            Else
                nodes.ImageIndex = 2
            End If
        Else    '一级节点
            Dim elemlist As New List(Of ElementId)
            ' A category node with no type children has no Tag and is looked up by its text; a
            ' type node's Integer Tag is converted to its string form, which matches the key
            ' GetAllElement stored.
            If nodes.Tag Is Nothing Then
                elemlist = coll(nodes.Text)  '获取对应的编号
            Else
                elemlist = coll(nodes.Tag)
            End If
            Dim isHide As Integer = 0
            Dim SHOW As Integer = 0
            ' Stops as soon as both a hidden and a shown element have been seen: for [hidden,
            ' shown, ...] the loop ends at the second element with state 2.
            For index As Integer = 0 To elemlist.Count - 1
                If doc.GetElement(elemlist(index)).IsHidden(doc.ActiveView) Then
                    isHide = 1
                    If SHOW = 1 Then
                        Exit For
                    End If
                Else
                    SHOW = 1
                    If isHide = 1 Then
                        Exit For
                    End If
                End If
            Next
            ' An empty list gives checked in gray; all shown gives checked; all hidden gives
            ' unchecked; a mix gives indeterminate.
            If isHide = 0 And SHOW = 0 Then
                nodes.ImageIndex = 0
                nodes.ForeColor = System.Drawing.Color.Gray
            ElseIf isHide = 0 And SHOW = 1 Then
                nodes.ImageIndex = 0
                nodes.ForeColor = System.Drawing.Color.Black
            ElseIf isHide = 1 And SHOW = 0 Then
                nodes.ForeColor = System.Drawing.Color.Black
                nodes.ImageIndex = 1
            Else
                nodes.ForeColor = System.Drawing.Color.Black
                nodes.ImageIndex = 2
            End If
        End If
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     Init
    ' Description:
    '     初始化节点显示
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Public Sub InitElemNode_TJ()
        ' Rebuilds the civil name list and key map, then sets every TreeView1 node from the
        ' current hidden state of its elements.
        TjElemNameList = New List(Of String)
        Dim dicemTJ As New Dictionary(Of String, List(Of ElementId))
        Dim TX As Transaction = New Transaction(doc, "Other")
        TX.Start()
        ' Reveal-hidden mode is turned on inside a transaction that is rolled back, so the view is
        ' not left in that mode.
        doc.ActiveView.EnableRevealHiddenMode()
        GetAllElement(TreeView1, AllElementDic, TjElemNameList, dicemTJ)
        If Not TX Is Nothing Then
            If TX.HasStarted() Then
                TX.RollBack()
            End If
        End If
        ' Runs after the rollback, so IsHidden is read against the view's normal settings.
        GetcurNodeState(TreeView1.Nodes(0), dicemTJ)
        Dim hideCount As Integer = 0, checkedCount As Integer = 0
        ' Sets the root from its category children by the same all-checked, all-unchecked or mixed
        ' rule.
        For index As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1
            If TreeView1.Nodes(0).Nodes(index).ImageIndex = 0 Then
                checkedCount += 1
            ElseIf TreeView1.Nodes(0).Nodes(index).ImageIndex = 1 Then
                hideCount += 1
            End If
        Next

        If checkedCount = TreeView1.Nodes(0).Nodes.Count Then
            TreeView1.Nodes(0).ImageIndex = 0
        ElseIf hideCount = TreeView1.Nodes(0).Nodes.Count Then
            TreeView1.Nodes(0).ImageIndex = 1
        Else
            TreeView1.Nodes(0).ImageIndex = 2
        End If
        If Not TX Is Nothing Then
            If TX.HasStarted() Then
                TX.Commit()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as InitElemNode_TJ, applied to TreeView2 and the installation data.
    ''' </summary>
    Public Sub InitElemNode_AZ()
        AZElemNameList = New List(Of String)
        Dim dicemTJ As New Dictionary(Of String, List(Of ElementId))
        Dim TX As Transaction = New Transaction(doc, "Other")
        TX.Start()
        doc.ActiveView.EnableRevealHiddenMode()
        GetAllElement(TreeView2, AllAZElementDic, AZElemNameList, dicemTJ)
        If Not TX Is Nothing Then
            If TX.HasStarted() Then
                TX.RollBack()
            End If
        End If
        GetcurNodeState(TreeView2.Nodes(0), dicemTJ)
        Dim hideCount As Integer = 0, checkedCount As Integer = 0
        For index As Integer = 0 To TreeView2.Nodes(0).Nodes.Count - 1
            If TreeView2.Nodes(0).Nodes(index).ImageIndex = 0 Then
                checkedCount += 1
            ElseIf TreeView2.Nodes(0).Nodes(index).ImageIndex = 1 Then
                hideCount += 1
            End If
        Next

        If checkedCount = TreeView2.Nodes(0).Nodes.Count Then
            TreeView2.Nodes(0).ImageIndex = 0
        ElseIf hideCount = TreeView2.Nodes(0).Nodes.Count Then
            TreeView2.Nodes(0).ImageIndex = 1
        Else
            TreeView2.Nodes(0).ImageIndex = 2
        End If
        If Not TX Is Nothing Then
            If TX.HasStarted() Then
                TX.Commit()
            End If
        End If
    End Sub
    ''' <summary>
    ''' For category 墙 with types 101 to [a,b] and 102 to [c], coll gets "101" to [a,b], "102" to
    ''' [c] and "墙" to [a,b,c], and the name list gains "101", "102", "墙"; the name list is only
    ''' appended to, never cleared here.
    ''' </summary>
    Public Sub GetAllElement(ByVal TreeView1 As TreeView, ByVal AllElementDic As Dictionary(Of String, Dictionary(Of Integer, List(Of ElementId))), ByRef TjElemNameList As List(Of String), ByRef coll As Dictionary(Of String, List(Of ElementId)))
        For Each node As TreeNode In TreeView1.Nodes(0).Nodes
            If node.Nodes.Count <> 0 Then   '不是叶子节点
                For Each item As TreeNode In node.Nodes
                    Dim coll2 As New List(Of ElementId)
                    TjElemNameList.Add(item.Tag)
                    ' Dictionary.Add throws on a repeated key, so each type id may appear only
                    ' once across the tree and coll must be new for each call.
                    coll.Add(item.Tag, coll2)
                    If AllElementDic.ContainsKey(node.Text) AndAlso AllElementDic(node.Text).ContainsKey(item.Tag) Then
                        coll2.AddRange(AllElementDic(node.Text)(item.Tag))
                    End If
                Next
            End If
            Dim coll1 As New List(Of ElementId)
            TjElemNameList.Add(node.Text)
            ' A category key is added only if a type key with the same text is not already
            ' present; its list joins every type list of that category.
            If Not coll.ContainsKey(node.Text) Then
                coll.Add(node.Text, coll1)
                If AllElementDic.ContainsKey(node.Text) Then
                    coll1.AddRange(AllElementDic(node.Text).SelectMany(Function(x) x.Value))
                End If
            End If
        Next
    End Sub


    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     TreeView1_NodeMouseClick
    ' Description:
    '     树形结构用点击事件处理
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick, TreeView2.NodeMouseClick
        ' Clicks on the plus/minus sign, and the first click after a user expansion, only reset
        ' the flag; every other click toggles the node and sends a request.
        If Not m_bExpandNode1 AndAlso CType(sender, TreeView).HitTest(e.Location).Location <> TreeViewHitTestLocations.PlusMinus Then
            ChangeStatu(e.Node) ' 仅实现视觉效果 
            Dim dicElementtj As New Dictionary(Of String, List(Of ElementId))
            m_Handler.m_Event = EnumResultEvent_ESH.ShowHide
            ' TabIndex 0 selects the civil tree and its data; any other value uses the
            ' installation tree.
            If TabControl1.SelectedTab.TabIndex = 0 Then
                '土建
                m_Handler.TjElemNameList = TjElemNameList
                GetAllElement(TreeView1, AllElementDic, TjElemNameList, dicElementtj)
            Else
                m_Handler.TjElemNameList = AZElemNameList
                GetAllElement(TreeView2, AllAZElementDic, AZElemNameList, dicElementtj)
            End If

            m_Handler.m_Tab = TabControl1.SelectedTab.Text
            m_Handler.m_node = e.Node
            ' A fresh map is built on each click, so the handler gets ids that match the tree's
            ' current keys.
            m_Handler.col = dicElementtj
            m_ExEvent.Raise()
        Else
            ' 关闭展开点 
            m_bExpandNode1 = False
        End If
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     TreeView1_BeforeExpand
    ' Description:
    '     树形结构用展开事件处理
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand, TreeView2.BeforeExpand
        ' Each tree's first expansion is the one made from code in Init_TJ; any later one on
        ' either tree sets m_bExpandNode1 for the click handler.
        If sender Is TreeView2 AndAlso m_bInit3 Then
            m_bInit3 = False
        ElseIf sender IsNot TreeView2 AndAlso m_bInit1 Then ' 初始化状态的展开操作
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     ChangeStatu
    ' Description:
    '     按下状态按钮进行转换
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Sub ChangeStatu(ByVal Node As TreeNode)
        ' Unchecked becomes checked; checked and indeterminate both become unchecked, so a click
        ' never leaves a node at state 2.
        If (Node.ImageIndex = 1) Then ' 此Node初始状态为false
            Node.ImageIndex = 0
            Node.SelectedImageIndex = 0
        Else ' 此结点初始状态为true
            Node.ImageIndex = 1
            Node.SelectedImageIndex = 1
        End If
        ' 改变所有子节点的状态
        ChangeSubNodeStatus(Node)
        ' 改变全部父节点的状态
        ChangeParentNodeStatus(Node)
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     ChangeParentNodeStatus
    ' Description:
    '     改变全部父节点的状态
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Sub ChangeParentNodeStatus(ByVal Node As TreeNode)
        ' A checked node turns an unchecked parent indeterminate, and makes the parent checked
        ' only when every sibling is checked; an unchecked node makes the parent unchecked only
        ' when all siblings are unchecked, else indeterminate. Each parent that changes is
        ' processed the same way upward.
        If Node.Parent IsNot Nothing Then
            If Node.ImageIndex = 0 Then ' 此Node选中 

                If Node.Parent.ImageIndex = 1 Then
                    Node.Parent.ImageIndex = 2
                    Node.Parent.SelectedImageIndex = 2
                    ChangeParentNodeStatus(Node.Parent)
                End If

                For i As Integer = 0 To Node.Parent.Nodes.Count - 1 Step 1
                    If Not Node.Parent.Nodes(i).ImageIndex = 0 Then
                        Return
                    Else
                        If i = Node.Parent.Nodes.Count - 1 Then
                            If Not Node.Parent.ImageIndex = 0 Then
                                Node.Parent.ImageIndex = 0
                                Node.Parent.SelectedImageIndex = 0
                                ChangeParentNodeStatus(Node.Parent)
                            End If
                            Return
                        End If
                    End If
                Next
            Else ' 此结点有子节点取消选择
                ' An indeterminate node forces every ancestor to indeterminate.
                If Node.ImageIndex = 2 Then
                    ChageParentsnode(Node.Parent)
                End If
                ' The clicked node itself is one of these siblings; the first sibling not
                ' unchecked marks the ancestors indeterminate and ends the scan.
                For i As Integer = 0 To Node.Parent.Nodes.Count - 1 Step 1
                    If Not Node.Parent.Nodes(i).ImageIndex = 1 Then
                        ChageParentsnode(Node.Parent)
                        Exit For
                    Else
                        If i = Node.Parent.Nodes.Count - 1 Then
                            If Not Node.Parent.ImageIndex = 1 Then
                                Node.Parent.ImageIndex = 1
                                Node.Parent.SelectedImageIndex = 1
                                ChangeParentNodeStatus(Node.Parent)
                            End If
                        End If
                    End If
                Next
            End If
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Walks upward setting state 2 and stops at the first ancestor already in state 2.
    ''' </summary>
    Sub ChageParentsnode(ByVal Node As TreeNode)
        If Node Is Nothing Then
            Return
        Else
            If Not Node.ImageIndex = 2 Then
                Node.ImageIndex = 2
                Node.SelectedImageIndex = 2
                If Not Node.Parent Is Nothing Then
                    ChageParentsnode(Node.Parent)
                End If
            End If
        End If
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     ChangeSubNodeStatus
    ' Description:
    '     改变所有子节点的状态
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Sub ChangeSubNodeStatus(ByVal Node As TreeNode)
        ' Copies the node's state to every descendant: 0 stays 0, and any other state becomes 1.
        If Node.Nodes.Count > 0 Then
            If Node.Nodes.Count <> 0 Then
                For Each nodes As TreeNode In Node.Nodes
                    If Node.ImageIndex = 0 Then
                        If Not nodes.ImageIndex = 0 Then
                            nodes.ImageIndex = 0
                            nodes.SelectedImageIndex = 0
                        End If
                    Else
                        If Not nodes.ImageIndex = 1 Then
                            nodes.ImageIndex = 1
                            nodes.SelectedImageIndex = 1
                        End If
                    End If
                    ChangeSubNodeStatus(nodes)
                Next
            End If
        Else
            Return
        End If
    End Sub

    ' <_AR_SUBROUTINE_GUID_>
    ' Routine Name:
    '     通过节点获取构件
    ' Description:
    '     None
    ' Parameters:
    '     None
    ' Return: None
    ' </_AR_SUBROUTINE_GUID_>
    Sub GetAllElems3(ByVal node As TreeNode, ByRef elems As List(Of ElementId))
        ' Collects element ids of the leaves under node by their text in the active view; ByRef
        ' lets an empty or Nothing list be replaced by the first result, while later leaves append
        ' to it.
        If node.Nodes Is Nothing OrElse node.Nodes.Count = 0 Then
            If elems Is Nothing OrElse elems.Count = 0 Then
                elems = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, node.Text, doc.ActiveView)
            Else
                elems.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, node.Text, doc.ActiveView))
            End If
        Else
            For Each nodes As TreeNode In node.Nodes
                GetAllElems3(nodes, elems)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hands the original display style to the handler and raises the event so it can run after the
    ''' form is gone.
    ''' </summary>
    Private Sub ElemListForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        BelemList = False
        m_Handler.m_DisplayStyle = m_OldDisplayStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        m_Handler.m_Event = EnumResultEvent_ESH.ChangeTab
        ' Only selecting the tab titled 土建构件 gives the handler the original display style; other
        ' tabs leave the field as it was.
        If TabControl1.SelectedTab.Text = "土建构件" Then
            m_Handler.m_DisplayStyle = m_OldDisplayStyle
        End If

        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Gives the handler the form's size and location and a Refresh request, then closes; closing
    ''' runs FormClosed, which resets the display style field and raises the event again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        m_Handler.size = Me.Size
        m_Handler.formpt = Me.Location
        m_Handler.m_Event = EnumResultEvent_ESH.Refresh
        m_Handler.m_Tab = TabControl1.SelectedTab.Text
        m_ExEvent.Raise()
        Me.Close()

    End Sub

End Class
