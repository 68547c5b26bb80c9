' Lets the user pick element categories and floor levels, then finds pairs of elements of the same
' type whose solids overlap by more than a chosen percentage of the smaller solid. The category
' tree (TreeView1) imitates three-state checkboxes with image indices: 0 selected, 1 unselected, 2
' partial. ChangeStatu, ChangeSubNodeStatus and ChangeParentNodeStatus keep those indices
' consistent down and up the tree. The level tree (TreeView2) uses real checkboxes. Button5 reads
' both selections, limits each level's search to the band between the neighbouring floors, tests
' intersections, fills the shared m_OverElems list and opens CheckOverForm when any pair is found.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Public Class checkRepeatedForm
    Dim doc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Levels passed to init; LoadLevel makes one TreeView2 node from each.
    ''' </summary>
    Dim m_levels As New List(Of Level)
    ''' <summary>
    ''' True until the first expand or collapse event of TreeView1, so that event (the programmatic
    ''' Expand in init) is not taken for a user click.
    ''' </summary>
    Dim m_bInit1 As Boolean = True
    ''' <summary>
    ''' Set when the user expands or collapses a node, so the NodeMouseClick that follows a click on
    ''' the +/- glyph does not toggle selection.
    ''' </summary>
    Dim m_bExpandNode1 As Boolean = False
    ''' <summary>
    ''' Starts True so the AfterCheck handler ignores the Checked changes made while LoadLevel fills
    ''' the tree; init clears it, and the handler sets it while it changes nodes itself.
    ''' </summary>
    Dim m_check As Boolean = True
    ''' <summary>
    ''' Last valid overlap percentage, restored by ComboBox1_Leave when the typed text is rejected.
    ''' </summary>
    Dim m_oldValue As String = "50"
    ''' <summary>
    ''' Shared, so the result rows stay readable after this form closes. Each row holds six strings:
    ''' id 1, id 2, "name(id)" for both, the type name and the category key.
    ''' </summary>
    Public Shared m_OverElems As New List(Of String())
    ''' <summary>
    ''' Category name mapped to a dictionary of entries; the Load handler turns the string values
    ''' into the leaves of TreeView1.
    ''' </summary>
    Public AllElementDic As New Dictionary(Of String, Dictionary(Of Integer, String))

    ''' <summary>
    ''' Ends by clearing m_check, which switches on the check propagation in TreeView2_AfterCheck
    ''' only after every level node has been added.
    ''' </summary>
    Public Sub init(doc As Document, levels As List(Of Level))
        Me.doc = doc
        m_levels = levels
        LoadLevel()
        TreeView1.Nodes(0).Expand()
        InitImageList()
        SetStatu()
        m_check = False
    End Sub
    ''' <summary>
    ''' Each level node's Name holds the level's element id as text, which Button5 parses back with
    ''' CInt. Its Tag holds a LevelInfo with the level's name, elevation and the "楼层编号" parameter
    ''' value.
    ''' </summary>
    Private Sub LoadLevel()
        TreeView2.Nodes(0).Checked = True
        For Each lvl As Level In m_levels
            Dim info As New LevelInfo
            info.Name = lvl.Name
            info.Hight = lvl.Elevation
            info.Number = RevitDBOClass.GetPropertyValue(lvl, "楼层编号", doc)
            info.Level = lvl
            ' Elevation is in feet; multiplying by 304.8 and dividing by 1000 gives metres. For
            ' example, 9.84252 ft gives 3000 mm, so the label reads "(3.000) L2".
            Dim nodeText As String = "(" + Format(info.Hight * 304.8 / 1000, "#0.000") + ") " + info.Name
            Dim node1 As TreeNode = TreeView2.Nodes(0).Nodes.Add(nodeText)
            node1.Checked = True
            node1.Name = lvl.Id.ToString()
            node1.Tag = info
        Next
        TreeView2.Nodes(0).Expand()
    End Sub
    ''' <summary>
    ''' Images are added in this order, so index 0 is the checked picture, 1 unchecked and 2
    ''' indeterminate; every ImageIndex test in the form relies on this order.
    ''' </summary>
    Private Sub InitImageList()
        Dim il As New ImageList
        il.Images.Add(My.Resources.Resources.CheckChecked)
        il.Images.Add(My.Resources.Resources.CheckUnchecked)
        il.Images.Add(My.Resources.Resources.CheckIndeterminate)
        TreeView1.ImageList = il
    End Sub
    ''' <summary>
    ''' Marks the root, categories and leaves as selected (index 0), so by default every category
    ''' counts as chosen.
    ''' </summary>
    Private Sub SetStatu()
        TreeView1.Nodes(0).ImageIndex = 0
        TreeView1.Nodes(0).SelectedImageIndex = 0
        For Each node As TreeNode In TreeView1.Nodes(0).Nodes
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
            For Each n As TreeNode In node.Nodes
                n.ImageIndex = 0
                n.SelectedImageIndex = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' The first expand or collapse only clears m_bInit1; later ones arm m_bExpandNode1 to swallow
    ''' the click that caused them.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub

    Private Sub TreeView1_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If m_bInit1 Then
            m_bInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub
    ''' <summary>
    ''' Pushes a node's state onto all of its descendants, depth first. A selected parent makes each
    ''' child 0; any other parent state (1 or 2) makes each child 1.
    ''' </summary>
    Public Sub ChangeSubNodeStatus(Node As TreeNode)
        If Node.Nodes.Count > 0 Then
            If Node.Nodes.Count = 0 Then Exit Sub
            For Each n As TreeNode In Node.Nodes
                If Node.ImageIndex = 0 Then
                    If n.ImageIndex <> 0 Then
                        n.ImageIndex = 0
                        n.SelectedImageIndex = 0
                    End If
                Else
                    If n.ImageIndex <> 1 Then
                        n.ImageIndex = 1
                        n.SelectedImageIndex = 1
                    End If
                End If
                ChangeSubNodeStatus(n)
            Next
        End If
    End Sub
    ''' <summary>
    ''' After an expand or collapse, this click is consumed by clearing the flag, so opening a node
    ''' does not also select or unselect it.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        If m_bExpandNode1 = False Then
            ChangeStatu(e.Node)
        Else
            m_bExpandNode1 = False
        End If
    End Sub
    ''' <summary>
    ''' Toggles a node: 1 becomes 0, and both 0 and 2 become 1, so clicking a partial node unselects
    ''' it and its whole subtree. It then updates the subtree first and the ancestors after.
    ''' </summary>
    Public Sub ChangeStatu(Node As TreeNode)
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
    ''' <summary>
    ''' Recomputes ancestors after a node changes. A selected node whose parent was unselected turns
    ''' the parent partial; a parent becomes 0 only when every sibling is 0, and 1 only when every
    ''' sibling is 1. Example: a category has three selected leaves and one is clicked off; the
    ''' first sibling is still 0, not 1, so the category and the root become 2.
    ''' </summary>
    Public Sub ChangeParentNodeStatus(Node As TreeNode)
        If Node.Parent IsNot Nothing Then
            If Node.ImageIndex = 0 Then ''点击节点选中时
                If Node.Parent.ImageIndex = 1 Then
                    Node.Parent.ImageIndex = 2
                    Node.Parent.SelectedImageIndex = 2
                    ChangeParentNodeStatus(Node.Parent)
                End If
                ' Any sibling that is not selected leaves the parent as it is, either unchanged or
                ' just made partial above.
                For i = 0 To Node.Parent.Nodes.Count - 1
                    If Node.Parent.Nodes(i).ImageIndex <> 0 Then
                        Exit Sub
                    End If
                    If i = Node.Parent.Nodes.Count - 1 Then '如果点击的节点,是最后一个子节点，那么无论这个节点在哪个位置被选择或者取消选择，只要循环执行到这个节点都会走到这个判断里面，从而避免全部判断完才执行状态改变，减少不必要的遍历次数
                        If Node.Parent.ImageIndex <> 0 Then
                            Node.Parent.ImageIndex = 0
                            Node.Parent.SelectedImageIndex = 0
                            ChangeParentNodeStatus(Node.Parent)
                        End If
                        Exit Sub
                    End If
                Next
            Else   '如果点击未选中时
                ' A partial node always makes all of its ancestors partial before the sibling
                ' scan.
                If Node.ImageIndex = 2 Then
                    ChageParentsnode(Node.Parent)
                End If
                ''如果父节点有两个或两个以上的子节点取消，则顶级父节点修改为取消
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
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks a node and its ancestors partial. The walk stops at the first node that is already 2,
    ''' because its ancestors were updated when it became partial.
    ''' </summary>
    Public Sub ChageParentsnode(Node As TreeNode)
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
    ''' Maps each category name to the texts of its selected leaves (index 0). Categories with no
    ''' selected leaf are left out, and the root's own state is not consulted.
    ''' </summary>
    Private Function getSelectClassName() As Dictionary(Of String, List(Of String))
        Dim dic As New Dictionary(Of String, List(Of String))
        For Each n1 As TreeNode In TreeView1.Nodes(0).Nodes
            Dim childList As New List(Of String)
            For Each n2 As TreeNode In n1.Nodes
                If n2.ImageIndex = 0 Then
                    childList.Add(n2.Text)
                End If
            Next
            If childList.Count > 0 Then
                dic.Add(n1.Text, childList)
            End If
        Next
        Return dic
    End Function
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim dic As Dictionary(Of String, List(Of String)) = getSelectClassName()
        Dim selectLevels As New List(Of String), levelNames As New List(Of String)
        For Each no As TreeNode In TreeView2.Nodes(0).Nodes
            If no.Checked = True Then
                selectLevels.Add(no.Name)
                levelNames.Add(no.Text)
            End If
        Next
        ' Checked levels are needed because each one sets the vertical band of the search.
        If selectLevels Is Nothing OrElse selectLevels.Count = 0 Then
            MsgBox("请先选择要检查的楼层！", , "提示：")
            Exit Sub
        End If
        ' Cleared before each run so rows from an earlier search are never mixed in.
        m_OverElems.Clear()
        Dim progress As New FormProgress
        progress.Size = New System.Drawing.Size(351, 217)
        progress.prgTipCPt.Location = New System.Drawing.Point(5, 109)
        progress.prgTip.Visible = True
        progress.labelTipCPT.Location = New System.Drawing.Point(10, 75)
        progress.Label2.Location = New System.Drawing.Point(102, 148)
        progress.LabelTime.Location = New System.Drawing.Point(178, 149)
        progress.labelTip.Visible = True
        progress.StartProgress("开始查询，请稍等...")
        Try
        Dim index As Integer = 0
        Dim targetView3D As View3D = GetView3D()
        For Each id In selectLevels
            ' The node Name set in LoadLevel is the level id, rebuilt here into an ElementId.
            Dim level1 As Level = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(id)))
            progress.SetProgress("查找楼层" & levelNames(index), (index + 1) / selectLevels.Count * 100)
            index = 1 + index
            For Each s As KeyValuePair(Of String, List(Of String)) In dic
                Dim lastFloorLevel As Element = Nothing
                Dim nextFloorLevel As Element = Nothing
                lastFloorLevel = RevitFloorClass.GetLastFloorLevel(doc, level1)
                nextFloorLevel = RevitFloorClass.GetNextFloorLevel(doc, level1)
                ' The elevation parameter is read in feet, turned into millimetres and rounded to
                ' an Integer.
                Dim minHeight As Integer = RevitVersionClass.GetElemParameter(lastFloorLevel, "立面").AsDouble * 304.8
                Dim maxHeight As Integer = RevitVersionClass.GetElemParameter(nextFloorLevel, "立面").AsDouble * 304.8
                ' The box spans almost the whole integer range in X and Y, so only Z limits the
                ' search: from 2000 mm below the lower floor to 2000 mm above the upper one.
                ' Example: floors at 3000 mm and 9000 mm give Z from 1000 mm (about 3.281 ft) to
                ' 11000 mm (about 36.09 ft).
                Dim minPiont As New XYZ(-2147483648, -2147483648, (minHeight - 2000) / 304.8)
                Dim maxPoint As New XYZ(2147483647, 2147483647, (maxHeight + 2000) / 304.8)
                Dim box As New BoundingBoxXYZ
                box.Min = minPiont
                box.Max = maxPoint
                ' Only the category name (the dictionary key) is passed to the lookup.
                Dim elems As List(Of ElementId) = ComponentFunctionLib.GetElementClass.getEleListByBox(s.Key, box)
                ' A category with nothing in the band is skipped before any geometry work.
                If elems Is Nothing OrElse elems.Count = 0 Then
                    Continue For
                End If
                Dim listCbox As List(Of CustomBox) = RevitClass.CreateCustomBoxList(doc, elems, targetView3D)
                Dim interCollection As Microsoft.VisualBasic.Collection = Nothing
                ' interCollection comes back keyed by element id text; each entry is a Collection
                ' of elements that intersect that element.
                ComponentFunctionLib.GeometryClass.GetAllInterElems(listCbox, targetView3D, doc, elems, interCollection, False, False, False, False)
                Dim iii As Integer = 0
                For i1 = 0 To elems.Count - 1
                    Dim elem As Element = doc.GetElement(elems(i1))
                    progress.SetProgressCPT("正在查找构件名称:" & elem.Name & " 构件ID:" & elem.Id.ToString, (iii + 1) / elems.Count * 100)
                    iii = 1 + iii
                    If elem Is Nothing Then Continue For
                    If interCollection.Contains(elem.Id.IntegerValue.ToString) Then
                        Dim col As Microsoft.VisualBasic.Collection = interCollection(elem.Id.IntegerValue.ToString)
                        Dim eleTypeId As Integer = elem.GetTypeId.IntegerValue
                        For Each ele As Element In col
                            ' Pairs are formed only between two different elements that share the
                            ' same type id.
                            If ele.Id.IntegerValue = elem.Id.IntegerValue Then Continue For
                            If eleTypeId <> ele.GetTypeId.IntegerValue Then Continue For

                            ' Only the first solid of each element is compared; an element without
                            ' solids is skipped.
                            Dim solids1 As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, elem)
                            Dim solid1 As Solid
                            If solids1.Count <> 0 Then
                                solid1 = solids1(0)
                            Else
                                Continue For
                            End If
                            Dim solids2 As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(doc, ele)
                            Dim solid2 As Solid
                            If solids2.Count <> 0 Then
                                solid2 = solids2(0)
                            Else
                                Continue For
                            End If
                            Dim solidDebool As Solid = Nothing
                            ' A failed boolean operation leaves solidDebool as Nothing, so that
                            ' pair is quietly not reported.
                            Try
                                solidDebool = BooleanOperationsUtils.ExecuteBooleanOperation(solid2, solid1, BooleanOperationsType.Intersect)
                            Catch ex As Exception

                            End Try
                            ' The overlap counts when it exceeds the ComboBox percentage of the
                            ' smaller solid. Example: at 50, volumes of 10 and 4 give a limit of
                            ' 2, so an intersection of 2.5 is reported.
                            If solidDebool IsNot Nothing AndAlso solidDebool.Volume > Math.Min(solid1.Volume, solid2.Volume) * CDbl(ComboBox1.Text) / 100 Then
                                Dim isHave As Boolean = False
                                ' Each pair is found from both sides (A in B's list and B in A's),
                                ' so a row that already holds both ids, in either order, stops a
                                ' second entry.
                                For Each strs As String() In m_OverElems
                                    If strs.Contains(ele.Id.ToString) AndAlso strs.Contains(elem.Id.ToString) Then
                                        isHave = True
                                        Exit For
                                    End If
                                Next
                                If isHave Then
                                    Continue For
                                End If
                                m_OverElems.Add({elem.Id.ToString, ele.Id.ToString, elem.Name & "(" & elem.Id.ToString & ")", ele.Name & "(" & ele.Id.ToString & ")", doc.GetElement(elem.GetTypeId).Name, s.Key})
                            End If
                        Next
                    End If
                Next
            Next
        Next
        Finally
            ' Runs even if the search throws, so the progress window is always closed.
            If progress IsNot Nothing Then progress.EndProgress()
        End Try
        ' On success this form closes and the result form takes over; otherwise the user is told
        ' that no overlapping elements were found.
        If m_OverElems IsNot Nothing AndAlso m_OverElems.Count <> 0 Then
            Dim checkoveform As New CheckOverForm
            checkoveform.InitData(doc)
            checkoveform.Show()
            Me.Close()
        Else
            MsgBox("未找到重叠构件。", , "提示")
        End If
    End Sub
    ''' <summary>
    ''' Returns the first 3D view whose type id is not -1 (the invalid id), or Nothing when the
    ''' document has no suitable 3D view.
    ''' </summary>
    Private Function GetView3D() As View3D
        Dim result As View3D = Nothing
        Dim listView3d As IList(Of Element) = New FilteredElementCollector(doc).
            OfClass(GetType(View3D)).ToElements()
        If listView3d.Count = 0 Then Return Nothing
        For Each v3d As View3D In listView3d
            If v3d.GetTypeId.IntegerValue = -1 Then
                Continue For
            End If
            result = v3d
            Exit For
        Next
        Return result
    End Function
    ''' <summary>
    ''' Setting Checked inside this handler fires AfterCheck again; m_check stops that re-entry. The
    ''' root sets all level nodes to its state, and a level node makes the root checked only when
    ''' every sibling is checked.
    ''' </summary>
    Private Sub TreeView2_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterCheck
        If m_check Then Exit Sub
        m_check = True
        If e.Node.Level = 0 Then
            If e.Node.Checked Then
                For Each n As TreeNode In e.Node.Nodes
                    n.Checked = True
                Next
            Else
                For Each n As TreeNode In e.Node.Nodes
                    n.Checked = False
                Next
            End If
        Else
            Dim i As Integer = 0
            For Each n As TreeNode In e.Node.Parent.Nodes
                If n.Checked Then
                    i += 1
                End If
            Next
            If i = e.Node.Parent.Nodes.Count Then
                e.Node.Parent.Checked = True
            Else
                e.Node.Parent.Checked = False
            End If
        End If
        m_check = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only digits and backspace (character 8) are accepted while typing; pasted text is left to
    ''' the Leave check.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        If Char.IsDigit(e.KeyChar) Or (e.KeyChar = Convert.ToChar(8)) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub ComboBox1_Enter(sender As Object, e As EventArgs) Handles ComboBox1.Enter
        m_oldValue = ComboBox1.Text
    End Sub

    ''' <summary>
    ''' Accepts only whole numbers from 1 to 100. For example "75" is kept, while "0", "150" or
    ''' "7.5" bring back the previous value.
    ''' </summary>
    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs) Handles ComboBox1.Leave
        If IsNumeric(ComboBox1.Text) AndAlso CDbl(ComboBox1.Text) - CInt(ComboBox1.Text) = 0 AndAlso CInt(ComboBox1.Text) > 0 AndAlso CInt(ComboBox1.Text) <= 100 Then
            m_oldValue = ComboBox1.Text
        Else
            MsgBox("请输入1-100的正整数！", , "提示")
            ComboBox1.Text = m_oldValue
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds TreeView1 as root "全部", then one category node per dictionary key (Name set to the
    ''' key), then one leaf per string value, all starting selected (index 0).
    ''' </summary>
    Private Sub checkRepeatedForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AllElementDic = ComponentFunctionLib.GetElementClass.GetListNameDic()
        TreeView1.Nodes.Clear()
        Dim firstNode As TreeNode = TreeView1.Nodes.Add("全部")
        For Each dic As KeyValuePair(Of String, Dictionary(Of Integer, String)) In AllElementDic
            Dim projectNode As TreeNode = firstNode.Nodes.Add(dic.Key)
            projectNode.Name = dic.Key
            projectNode.ImageIndex = 0
            For Each dic2 As KeyValuePair(Of Integer, String) In dic.Value
                Dim childNode As TreeNode = projectNode.Nodes.Add(dic2.Value)
                childNode.ImageIndex = 0
            Next
        Next
    End Sub
End Class
