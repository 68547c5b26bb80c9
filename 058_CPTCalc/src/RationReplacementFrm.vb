''' <summary>
''' Lets the user pick a replacement for the material in m_needReplacement from the m_dicCLBKeyIsBh
''' library. On load the library is grouped by code prefix: the first two characters give the big
''' category and the first four give the small one. The category tree is then built from the two
''' category dictionaries, and the small category matching the target material's code is selected.
''' The grid is then filled with same-named materials from that category. A node click refills the
''' grid without the name filter, and OK or a double-click copies the selected row into
''' m_replacement and closes with DialogResult.OK.
''' </summary>
Public Class RationReplacementFrm
    ''' <summary>
    ''' Set only by RetriveCLB, as a new CLB built from grid cell values; callers should read it
    ''' after the dialog returns DialogResult.OK.
    ''' </summary>
    Public m_replacement As CLB
    ''' <summary>
    ''' Big categories keyed by id; entries of m_dicCLLB2 become its children when their parentId
    ''' equals that key.
    ''' </summary>
    Public m_dicCLLB1 As Dictionary(Of Integer, CLLB)
    Public m_dicCLLB2 As Dictionary(Of Integer, CLLB)
    ''' <summary>
    ''' 需要替换的材料
    ''' </summary>
    Public m_needReplacement As CLB
    ''' <summary>
    ''' 需要换算成的标准材料单位
    ''' </summary>
    Public m_needReplaceTransformUnit As Double
    ''' <summary>
    ''' 所有计算的材料库(经过匹配后的，有可能一条需要计算材料匹配到多条计算材料库的情况)
    ''' </summary>
    Public m_dicCLBKeyIsBh As Dictionary(Of String, CLB)
    ''' <summary>
    ''' 过滤掉的材料类别
    ''' </summary>
    Public m_abandonedCLLB As String = "3,4"

    '按材料类别分类的所有计算材料库
    '小类关联的材料集合
    Dim m_dicClassifiedCLB As Dictionary(Of String, Dictionary(Of String, Collection))

    Private Sub RationReplacementFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '按材料类别分离计算材料
        m_dicClassifiedCLB = ClassifyCLB(m_dicCLBKeyIsBh)
        ' BindCategory selects the target's small-category node through ExpandByCLLB, so the grid
        ' is only filled when such a node was found.
        BindCategory(tvCategory)
        If tvCategory.SelectedNode IsNot Nothing AndAlso m_needReplacement IsNot Nothing Then
            BindCLBData(tvCategory.SelectedNode, m_needReplacement.CLMC, dgvCLB)
        End If


    End Sub
    ''' <summary>
    ''' 将所有的材料库分类，大类关联小类，小类关联材料
    ''' </summary>
    ''' <param name="dicCLB">All material</param>
    ''' <returns>材料根据它的分类，放置在正确的位置(当一个定额匹配到多条材料时，结果可能不止一条)</returns>
    Private Function ClassifyCLB(dicCLB As Dictionary(Of String, CLB)) As Dictionary(Of String, Dictionary(Of String, Collection))
        ' With no library, the grouping is Nothing and nothing is classified.
        If dicCLB Is Nothing Then Return Nothing
        Dim dicClassifiedCLB As New Dictionary(Of String, Dictionary(Of String, Collection))
        'dic<CLB.key=clb.clbh,clb>
        Dim dic As Dictionary(Of String, Collection) = Nothing
        Dim collCLB As Collection = Nothing
        ' Each key is a material code of at least four characters; for example, "0102xx" is filed
        ' under big "01" and small "0102".
        For Each key As String In dicCLB.Keys
            '材料编码前2位
            Dim clbBig As String = key.Substring(0, 2)
            If dicClassifiedCLB.ContainsKey(clbBig) Then '该材料大类已经产生过
                dic = dicClassifiedCLB(clbBig)
            Else
                dic = New Dictionary(Of String, Collection)
                dicClassifiedCLB.Add(clbBig, dic)
            End If
            '小类的关联材料
            Dim clbSmall As String = key.Substring(0, 4)
            '小类下没有关联材料，新生成
            '小类处理逻辑与大类一致
            If dic.ContainsKey(clbSmall) Then
                collCLB = dic(clbSmall)
            Else
                collCLB = New Collection
                dic.Add(clbSmall, collCLB)
            End If
            ' Dictionary keys are unique, so each material lands in exactly one small-category
            ' collection.
            collCLB.Add((dicCLB(key)))
        Next
        Return dicClassifiedCLB
    End Function
    Private Sub BindCategory(ByRef tv As TreeView)
        tv.Nodes.Clear()
        ' Node tags hold LBBM, which must equal the two- and four-character code prefixes for
        ' ExpandByCLLB and BindCLBData to find matches.
        For Each kv As KeyValuePair(Of Integer, CLLB) In m_dicCLLB1
            Dim node As New TreeNode
            '大类
            node.Text = kv.Value.LBMC
            node.Tag = kv.Value.LBBM '材料类别标识
            tv.Nodes.Add(node)
            '小类
            For Each kvCLB2 As KeyValuePair(Of Integer, CLLB) In m_dicCLLB2
                If kvCLB2.Value.parentId = kv.Key Then
                    Dim nodeChild As New TreeNode
                    nodeChild.Text = kvCLB2.Value.LBMC
                    nodeChild.Tag = kvCLB2.Value.LBBM
                    node.Nodes.Add(nodeChild)
                End If
            Next
        Next
        ' Collapsing first leaves only the branch opened by ExpandByCLLB visible.
        tv.CollapseAll()
        '定位需要补换的材料
        ExpandByCLLB(m_needReplacement, tv)
    End Sub
    ''' <summary>
    ''' 定位材料所在类别
    ''' </summary>
    Private Sub ExpandByCLLB(targetClb As CLB, ByRef tv As TreeView)
        If targetClb IsNot Nothing Then
            ' For example, code "0203..." looks for a top node tagged "02" with a child tagged
            ' "0203"; only the first such pair is selected, highlighted and expanded, and if none
            ' matches nothing is selected here.
            Dim bigTag As String = targetClb.CLBH.Substring(0, 2)
            Dim smallTag As String = targetClb.CLBH.Substring(0, 4)
            For Each bigNode As TreeNode In tv.Nodes
                If Not bigNode.Tag = bigTag Then Continue For
                If bigNode.Nodes.Count <= 0 Then Continue For
                Dim flag As Boolean = False
                For Each smallNode As TreeNode In bigNode.Nodes
                    If smallNode.Tag = smallTag Then
                        flag = True
                        tv.SelectedNode = smallNode
                        tv.SelectedNode.BackColor = Color.LightBlue
                        Exit For
                    End If
                Next
                If flag Then
                    bigNode.Expand()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 绑定treeview的时候，默认指定选中项
    ''' </summary>
    Private Sub BindCLBData(tvNode As TreeNode, filterCLMC As String, ByRef dgvData As DataGridView)
        ' Rows are added as id, code, category, running number, name, spec, unit and a blank cell,
        ' and RetriveCLB reads cells by these positions.
        dgvData.Rows.Clear()
        If tvNode IsNot Nothing Then
            Dim nodeTag As String = tvNode.Tag
            Dim index As Integer
            ' A big-category node lists every small collection under its tag, while a
            ' small-category node is looked up through its parent's tag.
            If tvNode.Level = 0 Then '大类

                If m_dicClassifiedCLB.ContainsKey(nodeTag) Then
                    Dim dic As Dictionary(Of String, Collection) = m_dicClassifiedCLB(nodeTag)
                    index = 1
                    For Each coll As Collection In dic.Values
                        For Each item As CLB In coll
                            ' An empty filter shows all materials; otherwise the name must match
                            ' exactly.
                            If filterCLMC = "" OrElse item.CLMC = filterCLMC Then
                                If String.IsNullOrWhiteSpace(item.CLLB) Then Continue For
                                ' This is a substring test on the comma list: CLLB "4" is found in
                                ' "3,4" and skipped, while "5" is shown; a blank list excludes
                                ' nothing.
                                If String.IsNullOrWhiteSpace(m_abandonedCLLB) OrElse Not m_abandonedCLLB.Contains(item.CLLB) Then
                                    dgvData.Rows.Add(item.id, item.CLBH, item.CLLB, index, item.CLMC, item.CLGG, item.CLDW, "")
                                    index += 1
                                End If
                            End If
                        Next
                    Next
                End If
            ElseIf tvNode.Level = 1 Then '小类

                ' Small categories sit under their big-category key, so the parent's tag is needed
                ' to reach the right dictionary.
                Dim parentTag As String = tvNode.Parent.Tag
                If m_dicClassifiedCLB.ContainsKey(parentTag) Then
                    Dim dic As Dictionary(Of String, Collection) = m_dicClassifiedCLB(parentTag)
                    index = 1
                    If dic.ContainsKey(nodeTag) Then
                        Dim coll As Collection = dic(nodeTag)
                        For Each item As CLB In coll
                            If filterCLMC = "" OrElse item.CLMC = filterCLMC Then
                                If String.IsNullOrWhiteSpace(item.CLLB) Then Continue For
                                If String.IsNullOrWhiteSpace(m_abandonedCLLB) OrElse Not m_abandonedCLLB.Contains(item.CLLB) Then
                                    dgvData.Rows.Add(item.id, item.CLBH, item.CLLB, index, item.CLMC, item.CLGG, item.CLDW, "")
                                    index += 1
                                End If
                            End If

                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub tvCategory_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvCategory.NodeMouseClick
        Dim tn As TreeNode = e.Node
        If tn Is Nothing Then Return


        ' Every node is reset to white, including the highlight left by ExpandByCLLB, before the
        ' clicked node is marked.
        For i As Integer = 0 To tvCategory.Nodes.Count - 1 Step 1
            Dim node As TreeNode = tvCategory.Nodes.Item(i)
            node.BackColor = Color.White
            If node.Nodes.Count = 0 Then Continue For
            SetColor(node)
        Next
        Dim et As TreeNode = e.Node
        et.BackColor = Color.SkyBlue
        ' After a manual click, all materials of the category are listed, with no name filter.
        BindCLBData(tn, "", dgvCLB)


    End Sub

    ''' <summary>
    ''' Recursively whitens all descendants so highlights at any depth are cleared.
    ''' </summary>
    Private Sub SetColor(node As TreeNode)
        If node.Nodes.Count = 0 Then
            Return
        End If
        For i As Integer = 0 To node.Nodes.Count - 1 Step 1
            Dim childNode As TreeNode = node.Nodes(i)
            childNode.BackColor = Color.White
            If childNode.Nodes.Count = 0 Then Continue For
            SetColor(childNode)
        Next
    End Sub



    Private Sub dgvCLB_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles dgvCLB.MouseDoubleClick
        RetriveCLB()
    End Sub

    ''' <summary>
    ''' Closing here leaves m_replacement untouched and the DialogResult is not set to OK.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        RetriveCLB()
    End Sub
    Private Sub RetriveCLB()
        ' With no selected row the dialog stays open.
        If dgvCLB Is Nothing OrElse dgvCLB.SelectedRows.Count = 0 Then Return
        '赋值
        Dim newClb As New CLB
        ' Cell indexes follow the column order used by BindCLBData; the running number in cell 3
        ' and the blank cell are not copied.
        newClb.id = dgvCLB.SelectedRows(0).Cells(0).Value
        newClb.CLBH = dgvCLB.SelectedRows(0).Cells(1).Value
        newClb.CLMC = dgvCLB.SelectedRows(0).Cells(4).Value
        newClb.CLDW = dgvCLB.SelectedRows(0).Cells(6).Value
        newClb.CLGG = dgvCLB.SelectedRows(0).Cells(5).Value
        newClb.CLLB = dgvCLB.SelectedRows(0).Cells(2).Value
        Me.m_replacement = newClb
        ' Setting OK lets the caller tell a confirmed choice apart from Cancel or closing the
        ' window.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
