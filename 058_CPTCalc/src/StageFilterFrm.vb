' Lets the user choose stages, floor numbers and per-floor element names for a stage computation,
' then hands the choices to StageComputeResultFrm and ReportCommonLib.ViewClass. On load, the
' caller-supplied m_listStage and m_listFloor fill the stage and floor trees, which are
' pre-checked from the shared s_dicStageName and s_colFloorNum. s_dicFloorElemenetName is copied
' into m_dicFloorElemName. Clicking a floor rebinds the element-name tree from that copy, and each
' check change there is written back into it under the selected floor. OK stores the checked
' floors and the edited copy in shared fields and closes with DialogResult.Yes, while Cancel just
' closes.
Imports Autodesk.Revit.DB
Imports CommonLib

Public Class StageFilterFrm
    '符合条件的 Stage
    Public m_listStage As List(Of Element)
    '所有的阶段 <阶段名称,选中的阶段Id>
    Public Shared s_dicStageName As Dictionary(Of String, Collection)
    '所有的楼层号列表,如F1,F2
    Public Shared s_colFloorNum As Collection
    '保存   所有楼层号列表，  阶段名称   和   构件名称，  是否筛选
    Public Shared s_dicFloorElemenetName As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean)))
    '楼层号列表集合
    Public m_listFloor As List(Of Level)

    Public tlZdyHzData As DevExpress.XtraTreeList.TreeList
    Public tlQddeHzData As DevExpress.XtraTreeList.TreeList
    Public m_level As Integer = 0

    Private Sub StageFilterFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        BindFilterType()
        BindFloor()

        '复制数据
        CopyData(s_dicFloorElemenetName, m_dicFloorElemName)
        ' The copy must exist before a floor is selected, because BindElementName reads
        ' m_dicFloorElemName. SelectedNode is set before binding because the AfterCheck events
        ' raised while binding use it to pick the floor. The first floor under the root is chosen
        ' so the element tree is filled when the form opens.
        If (Not tvFloor Is Nothing) AndAlso tvFloor.Nodes.Count > 0 AndAlso tvFloor.Nodes(0).Nodes.Count > 0 Then
            tvFloor.SelectedNode = tvFloor.Nodes(0).Nodes(0)
            BindElementName(tvFloor.SelectedNode.Text)
        End If
    End Sub

    '绑定阶段信息
    Private Sub BindFilterType()
        ' Builds one top-level node per distinct stage element name, with one child per name
        ' listed in the type comments of that element's type. Checks come from s_dicStageName,
        ' which must already be assigned when the form loads.
        tvStage.Nodes.Clear()

        '获取所有符合条件的阶段
        Dim dic As New Dictionary(Of String, Collection)
        If Not m_listStage Is Nothing AndAlso m_listStage.Count > 0 Then
            For Each stage As Element In m_listStage
                ' Only the first element with a given name is read; later elements with the same
                ' name are skipped even if their types list other stages.
                If Not dic.ContainsKey(stage.Name) Then
                    '获取阶段类型名称
                    Dim stageName = RevitLib.RevitDBOClass.GetProperValue(PubModule.m_doc.GetElement(stage.GetTypeId()), PubModule.m_doc, REVIT_TYPECOMMENTS)
                    If Not String.IsNullOrWhiteSpace(stageName) Then
                        Dim stageCol As New Collection
                        '去除所有的空格，只保留类型名称
                        stageName = stageName.Replace(" ", "")
                        ' Example: type comments "A, B,A" become "A,B,A", split into A, B, A, and
                        ' the key check below leaves the collection holding A and B. VB Collection
                        ' keys ignore case, so "a" and "A" would also merge into one entry.
                        Dim arrStageName As String() = stageName.Split(",")
                        '将所有的阶段添加到列表中
                        For Each str As String In arrStageName
                            If Not stageCol.Contains(str) Then
                                stageCol.Add(str, str)
                            End If
                        Next

                        If stageCol.Count Then
                            dic.Add(stage.Name, stageCol)
                        End If
                    End If
                End If
            Next
        End If

        '绑定阶段到tvStage
        If dic.Count Then
            For Each pair As KeyValuePair(Of String, Collection) In dic
                Dim masternode As TreeNode = tvStage.Nodes.Add(pair.Key)
                Dim selectTag As Collection = Nothing
                '选中之前已经选中的名称
                If s_dicStageName.ContainsKey(pair.Key) Then
                    selectTag = s_dicStageName(pair.Key)
                    ' The parent is checked before its children are added, so the AfterCheck
                    ' cascade through CheckNode finds no children and does not overwrite the
                    ' per-child states set below.
                    masternode.Checked = True
                Else
                    masternode.Checked = False
                End If
                '将各个阶段名称添加
                For Each subsection As String In pair.Value
                    Dim subnode As TreeNode = masternode.Nodes.Add(subsection)
                    If Not selectTag Is Nothing AndAlso selectTag.Contains(subsection) Then
                        subnode.Checked = True
                    Else
                        subnode.Checked = False
                    End If
                Next
            Next

            tvStage.ExpandAll()
        End If

    End Sub

    '绑定所有的楼层号
    Private Sub BindFloor()
        ' The single root node acts as a select-all switch: checking it cascades to every floor
        ' through tvFloor_AfterCheck.
        tvFloor.Nodes.Clear()
        '添加一个根节点
        Dim rootNode As TreeNode = tvFloor.Nodes.Add("楼层号(全选)")
        If Not m_listFloor Is Nothing AndAlso m_listFloor.Count Then
            '遍历所有的楼层号
            For Each floor As Level In m_listFloor
                ' Node text is the level's floor-number parameter value, the same string used as
                ' the first key of m_dicFloorElemName, which is how BindElementName finds the
                ' element names for a clicked floor. Levels sharing a floor number each get their
                ' own node.
                Dim floorName = RevitLib.RevitDBOClass.GetProperValue(floor, PubModule.m_doc, REVIT_LEVEL_FLOORNO)
                If Not String.IsNullOrWhiteSpace(floorName) Then
                    Dim node As TreeNode = rootNode.Nodes.Add(floorName)
                    If Not s_colFloorNum Is Nothing AndAlso s_colFloorNum.Contains(floorName) Then
                        node.Checked = True
                    Else
                        node.Checked = False
                    End If
                End If
            Next

            '查看所有的节点是否时被选中
            Dim isSel As Boolean = True
            ' The root is checked only when every floor node is checked. When no level yields a
            ' floor number, the loop body never runs and the root ends up checked with no
            ' children.
            For Each eachnode As TreeNode In rootNode.Nodes
                If Not eachnode.Checked Then
                    isSel = False
                    Exit For
                End If
            Next

            If isSel Then
                rootNode.Checked = True
            End If

            tvFloor.ExpandAll()
        End If
    End Sub

    '复制数据
    Private Sub CopyData(ByVal dicSourceData As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean))), ByRef dicDestData As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean))))
        ' Copies three levels deep into new inner dictionaries, so check changes in this form
        ' alter only the destination until btnOK_Click publishes it. Keys already in the
        ' destination keep their existing values. An empty or Nothing source leaves the
        ' destination untouched, so m_dicFloorElemName stays Nothing and the element tree stays
        ' empty.
        If Not dicSourceData Is Nothing AndAlso dicSourceData.Count Then
            If dicDestData Is Nothing Then
                dicDestData = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean)))
            End If

            Dim FloorElementDic As Dictionary(Of String, Dictionary(Of String, Boolean)) = Nothing
            Dim elemName_Dic As Dictionary(Of String, Boolean) = Nothing
            For Each floor As String In dicSourceData.Keys
                If dicDestData.ContainsKey(floor) Then
                    FloorElementDic = dicDestData(floor)
                Else
                    FloorElementDic = New Dictionary(Of String, Dictionary(Of String, Boolean))
                    dicDestData.Add(floor, FloorElementDic)
                End If

                For Each stageName As String In dicSourceData(floor).Keys
                    If FloorElementDic.ContainsKey(stageName) Then
                        elemName_Dic = FloorElementDic(stageName)
                    Else
                        elemName_Dic = New Dictionary(Of String, Boolean)
                        FloorElementDic.Add(stageName, elemName_Dic)
                    End If

                    For Each elemName As String In dicSourceData(floor)(stageName).Keys
                        If Not elemName_Dic.ContainsKey(elemName) Then
                            elemName_Dic.Add(elemName, dicSourceData(floor)(stageName)(elemName))
                        End If
                    Next
                Next
            Next
        End If
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        CheckTreeView(tvStage, True)
    End Sub

    Private Sub btnNotAll_Click(sender As Object, e As EventArgs) Handles btnNotAll.Click
        CheckTreeView(tvStage, False)
    End Sub

    '设置TreeView的节点
    Private Sub CheckTreeView(ByVal tvData As TreeView, ByVal check As Boolean)
        ' Each Checked assignment here also raises tvStage.AfterCheck, which cascades through
        ' CheckNode, so the children are set by both paths to the same value.
        For Each pcMasterNode As TreeNode In tvData.Nodes
            pcMasterNode.Checked = check
            If pcMasterNode.Nodes.Count > 0 Then
                CheckTreeNode(pcMasterNode, check)
            End If
        Next
    End Sub

    Private Sub CheckTreeNode(ByVal tvNode As TreeNode, ByVal check As Boolean)
        If tvNode.Nodes.Count Then
            For Each pcChildNode As TreeNode In tvNode.Nodes
                pcChildNode.Checked = check
                If pcChildNode.Nodes.Count > 0 Then
                    CheckTreeNode(pcChildNode, check)
                End If
            Next
        End If
    End Sub


    '阶段筛选取消按钮
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Only the checked floor nodes under the root are recorded, not the root's own state.
        ' Floors whose numbers repeat collapse into one Collection key.
        Dim floorCol As New Collection
        If tvFloor.Nodes.Count > 0 Then
            Dim rootNode As TreeNode = tvFloor.Nodes(0)
            If rootNode.Nodes.Count Then
                For Each node As TreeNode In rootNode.Nodes
                    If node.Checked AndAlso Not floorCol.Contains(node.Text) Then
                        floorCol.Add(node.Text, node.Text)
                    End If
                Next
            End If
        End If
        '将所有的信息保存到类中
        StageComputeResultFrm.s_colFloorNum = floorCol
        ' The edited copy, not the shared field read on load, becomes the element-name selection
        ' for the result form and for the report.
        StageComputeResultFrm.s_dicFloorElemenetName = m_dicFloorElemName

        ReportCommonLib.ViewClass.floorCol = floorCol
        ReportCommonLib.ViewClass.dicStageName = StageComputeResultFrm.s_dicStageName
        ReportCommonLib.ViewClass.s_dicFloorElemenetName = m_dicFloorElemName

        ' Yes tells the caller the selections were stored; closing through btnCancel_Click stores
        ' nothing.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    '设置节点显示隐藏
    Private Sub SetNodeVisible(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal dicFilterName As Dictionary(Of String, Boolean), ByVal level As Integer)
        '获取指定节点的隐藏或显示  (主节点的设置，决定子节点的设置)
        If node.Level = level Then
            Dim visible As Boolean = False
            If dicFilterName Is Nothing OrElse dicFilterName.Count = 0 Then
                visible = False
            ElseIf dicFilterName.ContainsKey(node(1)) Then
                If dicFilterName(node(1)) Then
                    visible = True
                Else
                    visible = False
                End If
            Else
                visible = False
            End If

            node.Visible = visible

            For Each childNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                SetNodeVisible(childNode, visible)
            Next
        End If
    End Sub

    Private Sub SetNodeVisible(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal visible As Boolean)
        node.Visible = visible

        If node.Nodes.Count > 0 Then
            For Each childNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                childNode.Visible = visible
                SetNodeVisible(childNode, visible)
            Next
        End If
    End Sub

    Private Sub tvFilter_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStage.AfterCheck
        ' Checking or clearing a stage node pushes the same state to all of its stage-name
        ' children.
        CheckNode(e.Node, e.Node.Checked)
    End Sub

    '当节点被选中或者取消时
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        ' Pushes a node's state down to every descendant. In tvElemName, each child assignment
        ' raises AfterCheck again, so every level-1 child also passes through ChangeNodeStatus
        ' individually.
        If Node.Nodes.Count = 0 Then
            Return
        Else
            Dim i As Integer
            For i = 0 To Node.Nodes.Count - 1 Step 1
                Node.Nodes(i).Checked = state
                Dim nodeTmp As TreeNode = Node.Nodes(i)
                If nodeTmp.Nodes.Count > 0 Then
                    CheckNode(nodeTmp, nodeTmp.Checked)
                End If
            Next i
        End If
    End Sub

    Private Sub CheckParent(ByVal node As TreeNode)
        If node.Nodes.Count <= 0 Then
            Dim parent As TreeNode = node.Parent
            If Not parent Is Nothing Then
                Dim allCheck As Boolean = True
                Dim allUnCheck As Boolean = True

                For Each childNode As TreeNode In node.Parent.Nodes
                    '如果存在一个子节点被选中，则将父节点设置为选中状态
                    If childNode.Checked Then
                        allUnCheck = False
                    End If
                    '如果存在一个子节点没有被选中，则将父节点设置成未选中状态
                    If Not childNode.Checked Then
                        allCheck = False
                    End If
                Next

                If allCheck Then
                    parent.Checked = True
                End If

                If allUnCheck Then
                    parent.Checked = False
                End If
            End If
        End If
    End Sub

    Private Sub tvFloor_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvFloor.AfterCheck
        ' On the floor tree, checking the root checks or clears every floor node at once.
        CheckNode(e.Node, e.Node.Checked)
    End Sub

    '楼层构件名称的设置
    Private m_dicFloorElemName As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean)))

    '将每个构件名称设置为是否被统计，防止再次改变楼层时，排除掉之前的设置
    Private Sub tvElemName_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvElemName.AfterCheck
        '对当前节点的子节点进行设置
        CheckNode(e.Node, e.Node.Checked)

        '对构件名称的字典进行设置
        ChangeNodeStatus(e.Node, m_dicFloorElemName)
    End Sub

    ''' <summary>
    ''' Writes the tree's check state into m_dicFloorElemName under the floor currently selected in
    ''' tvFloor. A top-level stage node refreshes all of its children's entries, reading states
    ''' CheckNode has already set; a child node refreshes only its own entry. Names missing from the
    ''' dictionary are ignored, so no new keys are ever added. Example: unchecking element W under
    ''' stage S with floor F2 selected sets m_dicFloorElemName("F2")("S")("W") to False.
    ''' </summary>
    Private Sub ChangeNodeStatus(ByVal node As TreeNode, ByVal dicFloorElemName As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean))))
        If Not tvFloor.SelectedNode Is Nothing AndAlso Not dicFloorElemName Is Nothing Then
            Dim floorNo As String = tvFloor.SelectedNode.Text
            If dicFloorElemName.ContainsKey(floorNo) Then
                Dim dicElemName = dicFloorElemName(floorNo)
                Dim elem_Dic As Dictionary(Of String, Boolean) = Nothing
                If node.Level = 0 Then
                    If dicElemName.ContainsKey(node.Text) Then
                        elem_Dic = dicElemName(node.Text)
                        '在可选范围内，遍历所有的子节点，更新他的状态
                        For Each subnode As TreeNode In node.Nodes
                            If elem_Dic.ContainsKey(subnode.Text) Then
                                elem_Dic.Remove(subnode.Text)
                                ' Removing and re-adding the key replaces the stored flag with the
                                ' node's current state.
                                elem_Dic.Add(subnode.Text, subnode.Checked)
                            End If
                        Next

                    End If
                ElseIf node.Level = 1 Then
                    If dicElemName.ContainsKey(node.Parent.Text) Then
                        elem_Dic = dicElemName(node.Parent.Text)
                        If elem_Dic.ContainsKey(node.Text) Then
                            elem_Dic.Remove(node.Text)
                            elem_Dic.Add(node.Text, node.Checked)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub tvFloor_Click(sender As Object, e As EventArgs) Handles tvFloor.Click

    End Sub

    Private Sub tvElemName_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvElemName.NodeMouseClick
        Dim node As TreeNode = e.Node
    End Sub

    '还原颜色，不管TreeNode有没有子节点
    Private Sub SetColor(ByVal node As TreeNode)
        ' Only descendants are whitened, not the node passed in, which is why
        ' tvFloor_NodeMouseClick sets each top-level node's color itself.
        If Not node.Nodes.Count = 0 Then
            For index As Integer = 0 To node.Nodes.Count - 1
                Dim nodeChild As TreeNode = node.Nodes(index)
                nodeChild.BackColor = System.Drawing.Color.White
                If Not nodeChild.Nodes.Count = 0 Then
                    SetColor(nodeChild)
                End If
            Next
        End If
    End Sub

    Private Sub tvFloor_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvFloor.NodeMouseClick
        ' Level 0 is the select-all root, so clicking it never rebinds the element tree.
        If (Not e.Node Is Nothing) AndAlso (e.Node.Level <> 0) Then
            '第一步：遍历所有的节点，将节点还原
            For j As Integer = 0 To tvFloor.Nodes.Count - 1
                Dim node As TreeNode = tvFloor.Nodes(j)
                ' Every node is reset to white first, so only the clicked floor stays highlighted.
                node.BackColor = System.Drawing.Color.White
                '还原子节点的颜色
                If Not node.Nodes.Count = 0 Then
                    SetColor(node)
                End If
            Next

            '第二步：改变选中节点的颜色
            Dim node_sel As TreeNode = e.Node
            node_sel.BackColor = System.Drawing.Color.SkyBlue '加蓝
            ' SelectedNode must change before BindElementName runs, because ChangeNodeStatus reads
            ' it during the AfterCheck events that binding raises.
            tvFloor.SelectedNode = e.Node
            BindElementName(e.Node.Text)
        End If
    End Sub

    '绑定构件名称
    Private Sub BindElementName(ByVal floorNo As String)
        ' A blank floor number, or one missing from m_dicFloorElemName, leaves the tree empty.
        tvElemName.Nodes.Clear()

        If Not String.IsNullOrWhiteSpace(floorNo) AndAlso Not m_dicFloorElemName Is Nothing AndAlso m_dicFloorElemName.ContainsKey(floorNo) Then
            Dim dicFloorElement = m_dicFloorElemName(floorNo)

            For Each pair As KeyValuePair(Of String, Dictionary(Of String, Boolean)) In dicFloorElement
                Dim masterNode As TreeNode = tvElemName.Nodes.Add(pair.Key)
                masterNode.Tag = pair.Key
                Dim dicElemName = pair.Value

                ' The entries are copied into a list first because setting a child to checked
                ' raises tvElemName.AfterCheck. ChangeNodeStatus then removes and re-adds that key
                ' in this same dictionary, and enumerating the dictionary itself would fail once
                ' it is modified.
                For Each subPair As KeyValuePair(Of String, Boolean) In New List(Of KeyValuePair(Of String, Boolean))(dicElemName)
                    Dim childNode As TreeNode = masterNode.Nodes.Add(subPair.Key)
                    childNode.Tag = subPair.Key
                    ' Children are added unchecked, so only entries whose flag is True raise
                    ' AfterCheck; False entries keep the default state silently.
                    childNode.Checked = subPair.Value
                Next
            Next

            Me.tvElemName.ExpandAll()
        End If
    End Sub

End Class
