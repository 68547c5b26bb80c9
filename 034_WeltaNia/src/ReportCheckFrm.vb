' Builds a review window that lists components left unmatched in the bill of quantities and lets
' the user inspect them and find them in Revit. The Load handler turns m_dicUnMatchedQD into a
' three-level tree: an all node, one node per component type, and one leaf per class whose Tag
' holds the m_dicUnMatchedQD key. Selecting a tree node collects the keys of its leaves and fills
' tlContent with component rows grouped by name. Clicking a row lists its properties in
' tlCharacter, and double-clicking it centres the element in the active Revit view. Set
' m_dicUnMatchedQD, both hide lists and isSw before the form loads, because everything is built in
' the Load handler.
Imports ReportCommonLib

Public Class ReportCheckFrm
    ''' <summary>
    ''' 清单未匹配构件
    ''' </summary>
    Public m_dicUnMatchedQD As Dictionary(Of String, List(Of DataResluts))
    ''' <summary>
    ''' 定额未匹配构件
    ''' </summary>
    Public m_dicUnMatchedDE As Dictionary(Of String, List(Of DataResluts))

    ''' <summary>
    ''' TreeList level of the per-component rows; group rows sit at level 0. Only level-1 rows carry
    ''' a component id in column 4, so tlContent_Click uses this value to decide whether it can show
    ''' properties.
    ''' </summary>
    Dim m_characterInstanceLevel As Integer = 1

    ''' <summary>
    ''' 不需要显示的项
    ''' </summary>
    Public m_dicNotShowResultType As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' 不需要显示的项
    ''' </summary>
    Public m_dicNotShowClassname As Dictionary(Of String, String) = New Dictionary(Of String, String)

    '是否为市政项目
    Public isSw As Boolean = False

    ''' <summary>
    ''' One leaf entry for the type tree. cpttypeName is the group text, classname is the leaf text,
    ''' and ruleId is the m_dicUnMatchedQD key that ends up in the leaf's Tag.
    ''' </summary>
    Private Structure CptType
        Public id As Integer
        Public cpttypeName As String
        Public classname As String
        Public classId As String
        Public ruleId As String
    End Structure

    Private Sub InitNode(ByRef tv As TreeView)
        tv.Nodes.Clear()

        ' Groups keyed by type name. Nothing or an empty result leaves the tree empty, without
        ' even the all node, so the Load handler has nothing to select.
        Dim dicCptTypeByNotExistClassId As Dictionary(Of String, List(Of CptType)) = GetCptTypeByExistClassId(m_dicUnMatchedQD)

        If dicCptTypeByNotExistClassId Is Nothing OrElse dicCptTypeByNotExistClassId.Count = 0 Then
            Return
        End If
        Dim tn As TreeNode = tv.Nodes.Add("全部")
        Dim tree As TreeNode
        Dim colTreeNode = New Collection()

        For Each key In dicCptTypeByNotExistClassId.Keys
            Dim listType As List(Of CptType) = dicCptTypeByNotExistClassId(key)
            If listType Is Nothing OrElse listType.Count = 0 Then
                Continue For
            End If
            ' Each list holds only entries of its own key, so listType(0).cpttypeName is the group
            ' name. Types in the hide list get no node at all.
            If m_dicNotShowResultType IsNot Nothing AndAlso m_dicNotShowResultType.ContainsKey(listType(0).cpttypeName) Then
                Continue For
            End If

            tree = New TreeNode(listType(0).cpttypeName)
            AddSubNode(tree, listType)
            ' The type name is used as the Collection key. It cannot repeat, because it comes from
            ' a dictionary key.
            colTreeNode.Add(tree, listType(0).cpttypeName)
        Next

        For Each t As TreeNode In colTreeNode
            tn.Nodes.Add(t)
        Next

        tn.Expand()
        ' ExpandAll opens every group, so the leaves are visible straight after loading.
        tv.ExpandAll()
    End Sub

    ''' <summary>
    ''' Groups the mapped "type|ename" keys by type. Each CptType keeps the original
    ''' m_dicUnMatchedQD key as ruleId, so a leaf can later find its components.
    ''' </summary>
    Private Function GetCptTypeByExistClassId(dicUnMatchedQDDE As Dictionary(Of String, List(Of DataResluts))) As Dictionary(Of String, List(Of CptType))
        Dim dicUnMatchedClassId As Dictionary(Of String, String) = GetUnmatchedClassId(dicUnMatchedQDDE)
        If dicUnMatchedClassId Is Nothing OrElse dicUnMatchedClassId.Count = 0 Then
            Return Nothing
        End If

        Dim dicGroupCpttypeByName As Dictionary(Of String, List(Of CptType)) = New Dictionary(Of String, List(Of CptType))
        Dim listCpttype As List(Of CptType) = Nothing
        For Each dic In dicUnMatchedClassId
            ' Keys are read as "type|ename". For example, "A|B" goes into group A, and B is looked
            ' up in the 3D component-type config.
            Dim arrKey = dic.Key.Split("|")
            Dim type = arrKey(0)
            Dim ename = arrKey(1)
            If dicGroupCpttypeByName.ContainsKey(type) Then
                listCpttype = dicGroupCpttypeByName(type)
            Else
                listCpttype = New List(Of CptType)
                dicGroupCpttypeByName.Add(type, listCpttype)
            End If
            Dim dicCpttype As New CptType
            dicCpttype.id = 0
            dicCpttype.cpttypeName = type

            Dim xmlType = AZCommInit.CommInit.AzXmlConfig3D.GetCPTType(ename)
            ' When ename is not found in the config, the entry is dropped but its group stays. A
            ' type can therefore end up with an empty list, which InitNode skips.
            If xmlType IsNot Nothing Then
                dicCpttype.classname = xmlType.Name
                dicCpttype.classId = xmlType.Id
                dicCpttype.ruleId = dic.Value
                listCpttype.Add(dicCpttype)
            End If
        Next

        Return dicGroupCpttypeByName

    End Function

    ''' <summary>
    ''' 获取存在的classId
    ''' </summary>
    ''' <param name="dicUnMatchedQDDE"></param>
    ''' <returns></returns>
    Private Function GetUnmatchedClassId(dicUnMatchedQDDE As Dictionary(Of String, List(Of DataResluts))) As Dictionary(Of String, String)
        ' Returns a map from the config value ("type|ename") back to the unmatched key. Only keys
        ' with at least one component and an entry in RuleIdBySpenClassNameList are included.
        If dicUnMatchedQDDE Is Nothing OrElse dicUnMatchedQDDE.Count = 0 Then
            Return Nothing
        End If
        'key为cpttype, value为classid 
        Dim dicResult As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim dicClassIdBySpenClassName As Dictionary(Of String, String) = AZCommInit.CommInit.AzXmlConfig3D.RuleIdBySpenClassNameList
        Dim listValue As List(Of DataResluts) = Nothing
        Dim cpttype As String = String.Empty
        For Each itemCpttype As String In dicUnMatchedQDDE.Keys
            listValue = dicUnMatchedQDDE(itemCpttype)
            If listValue Is Nothing OrElse listValue.Count <= 0 Then
                Continue For
            End If
            If dicClassIdBySpenClassName.ContainsKey(itemCpttype) Then

                cpttype = dicClassIdBySpenClassName(itemCpttype)
                ' When two unmatched keys map to the same value, the first one seen wins. The
                ' second key's components then get no leaf in the tree.
                If Not dicResult.ContainsKey(cpttype) Then
                    dicResult.Add(cpttype, itemCpttype)
                End If
            End If
        Next
        Return dicResult
    End Function

    ''' <summary>
    ''' 添加子节点
    ''' </summary>
    ''' <param name="PNode"></param>
    ''' <param name="listCpttype"></param>
    Private Sub AddSubNode(PNode As TreeNode, listCpttype As List(Of CptType))
        Dim dstemp As DataSet = Nothing
        Dim ParentName As String = PNode.Text
        Dim ChildName As String = ""
        For Each cpttype As CptType In listCpttype
            ' Classes in m_dicNotShowClassname are hidden in every group.
            If m_dicNotShowClassname IsNot Nothing AndAlso m_dicNotShowClassname.ContainsKey(cpttype.classname) Then
                Continue For
            End If
            ChildName = cpttype.classname
            ' The 板 group accepts only the two named slab classes. Every other group accepts
            ' anything except the names that IsNeedCalc rejects.
            If ParentName = "板" Then
                If ChildName <> "现浇板" AndAlso ChildName <> "板加腋" Then
                    Continue For
                End If
            Else
                If Not IsNeedCalc(ChildName) Then Continue For
            End If

            Dim tnChild = PNode.Nodes.Add(cpttype.classname)
            ' The Tag holds the m_dicUnMatchedQD key. AddClassId and LoadUnmatchedContent read it
            ' back to choose which components to list.
            tnChild.Tag = cpttype.ruleId

        Next
    End Sub

    Private Function IsNeedCalc(curType As String) As Boolean
        ' Class names in this fixed list never get a leaf under a non-slab group.
        Dim notNeedArr As String() = {"土方", "桩基", "暗梁", "房间", "梯段", "砌体加筋"}
        Dim notNeedlist As ArrayList = New ArrayList(notNeedArr)
        If notNeedlist.Contains(curType) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 将treenode顺序按照xml中ComponentType顺序
    ''' </summary>
    ''' <param name="colTreeNode"></param>
    Private Sub OrderTreeNode(ByRef colTreeNode As Collection)
        Dim listXmlData As ArrayList = GetXmlTypeData()
        If listXmlData Is Nothing OrElse listXmlData.Count = 0 Then
            Return
        End If

        Dim colResult = New Collection
        For Each item In listXmlData
            Dim cpttype As String = CStr(item)
            If colTreeNode.Contains(cpttype) Then
                colResult.Add(colTreeNode(cpttype))
            End If
        Next

        colTreeNode = colResult

    End Sub

    Private Function GetXmlTypeData() As ArrayList
        Dim arr As New ArrayList
        Dim xmldoc As New Xml.XmlDocument
        Dim str As String
        str = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\ComponentType.xml"
        Try
        Catch ex As Exception

        End Try

        Return arr
    End Function

    ''' <summary>
    '''显示未匹配清单工程量
    ''' </summary>
    ''' <param name="tvSelectedNode"></param>
    ''' <param name="tv"></param>
    ''' <param name="tl"></param>
    Private Sub LoadUnmatchedContent(tvSelectedNode As TreeNode, tv As TreeView, ByRef tl As DevExpress.XtraTreeList.TreeList)
        Dim tn As TreeNode

        ' Resets every node to white before the new selection is highlighted. Without this,
        ' earlier selections would stay blue.
        For i As Integer = 0 To tv.Nodes.Count - 1
            tn = tv.Nodes(i)
            tn.BackColor = Color.White
            If tn.Nodes.Count = 0 Then
            Else
                SetColor(tn)
            End If
        Next
        tv.Update()


        Dim classId() As String = Nothing
        tn = tvSelectedNode
        tn.BackColor = Color.SkyBlue
        ' A leaf gives its own key. A group or the all node gathers the keys of every leaf below
        ' it. A group node left without children is treated as a leaf, and its Nothing Tag is
        ' skipped later.
        If tn.Nodes.Count = 0 Then

            ReDim classId(0)
            classId(0) = tn.Tag
        Else
            AddClassId(tn, classId)
        End If

        AddUnmatchedInformation(classId, tl)
        tl.ExpandAll()
        tv.Focus()
    End Sub


    Private Sub AddUnmatchedInformation(ByVal classId() As String, ByRef tl As DevExpress.XtraTreeList.TreeList)
        ' The list is cleared first, so an empty or Nothing key array leaves the grid blank.
        tl.Nodes.Clear()
        If classId Is Nothing OrElse classId.Length = 0 Then
            Return
        End If
        Dim ListType As List(Of DataResluts)
        Dim index As Integer = 1
        Dim curType As String = ""
        Dim parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
        ' Component ids already shown, across all keys. A component that appears under several
        ' keys is listed only once, under the first key whose turn comes first.
        Dim dicGjID = New Dictionary(Of Integer, Integer)
        For Each item In classId
            If item IsNot Nothing AndAlso m_dicUnMatchedQD.ContainsKey(item) Then
                ListType = m_dicUnMatchedQD(item)
                If ListType IsNot Nothing AndAlso ListType.Count > 0 Then
                    Dim listRes As ArrayList = New ArrayList

                    For Each itemListType In ListType
                        listRes.Add(itemListType)
                    Next

                    '排序方法
                    listRes.Sort(New UnmatchResultOrder)

                    ' A new parent row starts whenever Gj_name differs from the previous row.
                    ' curType carries over between keys, so equal names are merged only when they
                    ' are adjacent after sorting.
                    For Each itemRes As DataResluts In listRes
                        Dim curItem As DataResluts = itemRes
                        If curType = "" Then
                            curType = curItem.Gj_name
                            ' Parent row columns are number, name, class, key and two blanks.
                            ' Parents are numbered 1, 2, 3 and so on in the order they appear.
                            parentNode = tl.Nodes.Add(New String() {index, curItem.Gj_name, curItem.cptclass, item, "", ""})
                            index = index + 1
                        Else
                            If curItem.Gj_name <> curType Then
                                curType = curItem.Gj_name
                                parentNode = tl.Nodes.Add(New String() {index, curItem.Gj_name, curItem.cptclass, item, "", ""})
                                index = index + 1
                            End If
                        End If

                        If Not dicGjID.ContainsKey(curItem.Gj_id) Then
                            ' Child row columns are blank, position, class, key (column 3) and
                            ' component id (column 4). The click and double-click handlers read
                            ' columns 3 and 4.
                            parentNode.Nodes.Add(New String() {"", curItem.position, curItem.cptclass, item, curItem.Gj_id, ""})
                        End If

                        If Not dicGjID.ContainsKey(curItem.Gj_id) Then
                            dicGjID.Add(curItem.Gj_id, curItem.Gj_id)
                        End If

                    Next
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' 设置非选中node的颜色
    ''' </summary>
    ''' <param name="node"></param>
    Private Sub SetColor(node As TreeNode)
        ' Repaints every descendant white, recursing depth-first into any node that has children.
        If node.Nodes.Count = 0 Then
            Return
        End If

        Dim subNode As TreeNode
        For i As Integer = 0 To node.Nodes.Count - 1
            subNode = node.Nodes(i)
            subNode.BackColor = Color.White
            If subNode.Nodes.Count = 0 Then
            Else
                SetColor(subNode)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Collects leaf Tags depth-first, growing the array by one slot for each leaf. For example,
    ''' groups A (two leaves) and B (one leaf) give a three-element array: A's leaves in tree order,
    ''' then B's leaf.
    ''' </summary>
    Private Sub AddClassId(pnode As TreeNode, ByRef classId As String())
        For i As Integer = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes(i).Nodes.Count = 0 Then
                If classId Is Nothing Then
                    ReDim classId(0)
                Else
                    ReDim Preserve classId(classId.Length)
                End If

                classId(classId.Length - 1) = pnode.Nodes(i).Tag
            Else
                AddClassId(pnode.Nodes(i), classId)
            End If
        Next
    End Sub

    Private Sub AddCharacterList(ByVal classId As String, ByVal gjId As Integer, ByRef tl As DevExpress.XtraTreeList.TreeList)
        tl.Nodes.Clear()
        Dim listCResult As List(Of DataResluts)

        ' Shows the properties of the first component under this key whose Gj_id matches. Nothing
        ' is shown when the key or the id is absent.
        If m_dicUnMatchedQD IsNot Nothing AndAlso m_dicUnMatchedQD.ContainsKey(classId) Then
            listCResult = m_dicUnMatchedQD(classId)
            If listCResult IsNot Nothing AndAlso listCResult.Count > 0 Then
                For Each item As DataResluts In listCResult
                    If item.Gj_id <> gjId Then
                        Continue For
                    End If
                    Dim remark As String = item.remark
                    ' A component without a remark ends the search, so it shows no properties.
                    If remark Is Nothing Then
                        Exit For
                    End If
                    ' remark holds "name∈value" pairs separated by "∑". For example,
                    ' "长度∈3000∑宽度∈200" gives the rows (长度, 3000) and (宽度, 200). Entries with an
                    ' empty name are skipped.
                    Dim arrProperty() As String = remark.Split("∑")
                    For Each property1 In arrProperty
                        If String.IsNullOrWhiteSpace(property1) Then
                            Continue For
                        End If
                        Dim propertyName As String = property1.Substring(0, property1.IndexOf("∈"))
                        Dim propertyValue As String = property1.Substring(property1.IndexOf("∈") + 1)

                        If propertyName Is Nothing OrElse propertyName.Length <= 0 Then
                            Continue For
                        End If
                        tl.Nodes.Add(propertyName, propertyValue)
                    Next

                    ' Only the first matching component is used, even if several share the id.
                    Exit For
                Next

            End If
        End If
    End Sub


    Private Sub tvClassname_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvClassname.NodeMouseClick
        If tvClassname Is Nothing Then
            Return
        End If
        ' Any click on a tree node, including re-clicking the current one, rebuilds the component
        ' list.
        LoadUnmatchedContent(e.Node, tvClassname, tlContent)
    End Sub
    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        If tvClassname Is Nothing Then
            Return
        End If

        tvClassname.ExpandAll()
    End Sub


    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        If tvClassname Is Nothing Then
            Return
        End If

        tvClassname.CollapseAll()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    Private Sub btnCharacter_Click(sender As Object, e As EventArgs) Handles btnCharacter.Click
        ' Shows or hides the property panel beside the component list.
        SplitContainer_Result_Character.Panel2Collapsed = Not SplitContainer_Result_Character.Panel2Collapsed
    End Sub

    Private Sub btnUnmatchExpand_Click(sender As Object, e As EventArgs) Handles btnUnmatchExpand.Click
        ' Acts only on tlContent. The type tree has its own expand and collapse buttons.
        ActiveNodes(True, tlContent)
    End Sub

    Private Sub btnUnmatchCollapse_Click(sender As Object, e As EventArgs) Handles btnUnmatchCollapse.Click
        ActiveNodes(False, tlContent)
    End Sub

    ''' <summary>
    ''' 操作节点，展开/收缩
    ''' </summary>
    ''' <param name="isExpand"></param>
    ''' <param name="tl"></param>
    Private Sub ActiveNodes(isExpand As Boolean, ByRef tl As DevExpress.XtraTreeList.TreeList)
        If isExpand Then
            tl.ExpandAll()
        Else
            tl.CollapseAll()
        End If

    End Sub

    ''' <summary>
    ''' Only component rows (level 1) carry an element id in column 4. Group rows and blank ids are
    ''' ignored.
    ''' </summary>
    Private Sub tlContent_DoubleClick(sender As Object, e As EventArgs) Handles tlContent.DoubleClick
        If tlContent.Selection Is Nothing OrElse tlContent.Selection.Count = 0 Then
            Return
        End If
        Dim row As DevExpress.XtraTreeList.Nodes.TreeListNode = tlContent.Selection(0)
        If row Is Nothing OrElse row.Level <> 1 Then
            Return
        End If
        If row(4) Is Nothing Then
            Return
        End If
        Dim vid As String = row(4)
        Dim fid As Integer = 0
        If Trim(vid) = "" Then Exit Sub

        ' The component id is used directly as the Revit element id integer.
        fid = CInt(vid)

        ShowElementsCenterAndHighlight(m_uidoc, fid)
    End Sub


    ''' <summary>
    ''' Centres the given element in the active view. A non-positive id does nothing.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(uiDoc As Autodesk.Revit.UI.UIDocument, fid As Integer)
        If fid <= 0 Then
            Return
        End If
        Dim idElement As New Autodesk.Revit.DB.ElementId(fid)
        Dim element As Autodesk.Revit.DB.Element = uiDoc.Document.GetElement(idElement)
        Dim view As Autodesk.Revit.DB.View = uiDoc.ActiveView
        ' Centring is refused in a schedule view. The dialog offers only OK, and every result it
        ' can return leads to the early Return.
        If TypeOf view Is Autodesk.Revit.DB.ViewSchedule Then
            Dim td As New Autodesk.Revit.UI.TaskDialog("提示")
            td.MainInstruction = "当前视图不能定位,请切换到非明细表视图."
            td.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Ok
            td.TitleAutoPrefix = False
            Select Case td.Show
                Case Autodesk.Revit.UI.TaskDialogResult.Yes, Autodesk.Revit.UI.TaskDialogResult.No, Autodesk.Revit.UI.TaskDialogResult.Ok, Autodesk.Revit.UI.TaskDialogResult.Cancel, Autodesk.Revit.UI.TaskDialogResult.Close
                    Return
            End Select

        End If

        ' If centring throws, for example because the element no longer resolves, the user gets
        ' the deleted-component prompt instead of an error.
        Try
            PeltaTia.RevitCommonClass.CenterInView(uiDoc, element, 5.0)

        Catch ex As Exception
            Dim prompt As New Prompt
            prompt.ShowComponentDeletedMessage()
        End Try

    End Sub

    Private Sub tlContent_CalcNodeHeight(sender As Object, e As DevExpress.XtraTreeList.CalcNodeHeightEventArgs) Handles tlContent.CalcNodeHeight

    End Sub

    Private Sub ReportCheckFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Municipal projects show columns 0, 1, 2 and 5 in the first four positions. Column 5 is
        ' blank in the rows built here.
        If isSw Then
            tlContent.Columns(0).VisibleIndex = 0
            tlContent.Columns(1).VisibleIndex = 1
            tlContent.Columns(2).VisibleIndex = 2
            tlContent.Columns(5).VisibleIndex = 3
        End If


        ' The tree must be built before selection, because the content loading below reads its
        ' nodes.
        InitNode(tvClassname)

        '加载未匹配清单构件
        If tvClassname IsNot Nothing Then
            If tvClassname.SelectedNode IsNot Nothing Then
                LoadUnmatchedContent(tvClassname.SelectedNode, tvClassname, tlContent)
            Else
                If tvClassname.Nodes.Count > 0 Then
                    ' With nothing selected, the first node (the all node) is loaded, so every
                    ' unmatched component is listed on opening.
                    LoadUnmatchedContent(tvClassname.Nodes(0), tvClassname, tlContent)
                End If
            End If
        End If

    End Sub

    Private Sub tlContent_Click(sender As Object, e As EventArgs) Handles tlContent.Click

        Dim list As DevExpress.XtraTreeList.TreeListMultiSelection = tlContent.Selection
        If list IsNot Nothing AndAlso list.Count > 0 Then
            Dim row As DevExpress.XtraTreeList.Nodes.TreeListNode = list.Item(0)
            ' Group rows and other levels clear the property panel instead of reading a component
            ' id.
            If row.Level <> m_characterInstanceLevel Then
                tlCharacter.Nodes.Clear()
                Exit Sub
            End If
            Dim classId As String = CStr(row.Item(3))
            ' At level 1, column 4 always holds Gj_id, as written by AddUnmatchedInformation.
            Dim gjId As Integer = CInt(row.Item(4))


            AddCharacterList(classId, gjId, tlCharacter)
            tlCharacter.ExpandAll()
        Else
            ' An empty selection also clears the properties, so they never describe a row that is
            ' no longer selected.
            tlCharacter.Nodes.Clear()
        End If
    End Sub

End Class
