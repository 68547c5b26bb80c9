' A Revit inspection dialog: Init must run first to store the document and fill the floor list and
' the five-row inspection grid. After that, the OK and Join buttons copy the chosen levels,
' element type names and ticked inspection items into public lists and flags, which the caller
' reads once the dialog returns. A separate tree view keeps each node's check state as an image
' index (0 checked, 1 unchecked, 2 mixed, in the order InitImageList loads them), and ChangeStatu
' and its recursive helpers keep those states consistent. Button5 walks the checked leaf nodes of
' that tree and finds same-type elements whose solids overlap. It writes the pairs to the shared
' m_OverElems list and hands them to CheckOverForm.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports ComponentFunctionLib

Public Class InspectDocumentForm
    ''' <summary>
    ''' Set only by Init; the handlers that query Revit read it, so Init must be called before the
    ''' form is used.
    ''' </summary>
    Dim doc As Document

    Public m_SelectNodes As New List(Of String)
    Public m_InspectItems As New List(Of String)
    ''' <summary>
    ''' All floor levels from RevitFloorClass.GetFloorLevels, loaded in Init; the floor list shows
    ''' their names in the same order, and selections are matched back to levels by name.
    ''' </summary>
    Dim m_levels As List(Of Level)
    Public m_SelectLevels As New List(Of Level)
    ''' <summary>
    ''' After either OK-style button exactly one of m_IsJoin and m_IsUnJoin is True: Btn_OK leaves
    ''' m_IsUnJoin True, btnJoin leaves m_IsJoin True.
    ''' </summary>
    Public m_IsJoin As Boolean
    Public m_IsUnJoin As Boolean
    ''' <summary>
    ''' Shared, so results outlive this form after Me.Close. Each entry is {id1, id2, name1(id1),
    ''' name2(id2), sub-category text, parent category text}. It is cleared at the start of each
    ''' overlap search. It is the list that the overlap window (CheckOverForm) reads, checkRepeatedForm.m_OverElems.
    ''' </summary>
    Public Shared m_OverElems As List(Of String()) = checkRepeatedForm.m_OverElems

    Public Function Init(ByVal doc As Document) As Boolean
        Me.doc = doc
        ' A view tied to a level starts in current-level mode, so the floor list is disabled; a
        ' view without a level cannot use that mode, so its radio button is disabled and
        ' floor-list mode is forced.
        If doc.ActiveView.GenLevel IsNot Nothing Then
            Me.FloorList.Enabled = False
            ' The result is used only to warn when no building floor matches the view's level; it
            ' is not kept and Init carries on.
            Dim levelup = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If levelup Is Nothing Then
                MsgBox("未找到对应的建筑楼层，请确认工程设置中的楼层设置是否正确。", , "提示：")
            End If

        Else
            Me.RadioButton1.Enabled = False
            Me.RadioButton2.Checked = True
        End If
        m_levels = RevitFloorClass.GetFloorLevels(doc)
        ' Every floor starts checked, as does every type in TypeList below, so pressing OK without
        ' changes inspects everything.
        For Each l In m_levels
            FloorList.Items.Add(l.Name, True)
        Next
        For i = 0 To Me.TypeList.Items.Count - 1
            TypeList.SetItemChecked(i, True)
        Next
        ' Row order fixes the cell layout read later: column 0 is the tick box, column 1 the item
        ' name that is copied into m_InspectItems and compared as text, column 2 a description.
        ' The rows are duplicate elements, full containment, partial intersection, doors or
        ' windows above wall height, and element on its level.
        InspectGrid.Rows.Add()
        InspectGrid.Rows(0).Cells(0).Value = True
        InspectGrid.Rows(0).Cells(1).Value = "重复构件查找"
        InspectGrid.Rows(0).Cells(2).Value = "查找同一位置布置了2个完全相同的构件"
        InspectGrid.Rows.Add()
        InspectGrid.Rows(1).Cells(0).Value = True
        InspectGrid.Rows(1).Cells(1).Value = "图元完全包含"
        InspectGrid.Rows(1).Cells(2).Value = "某一图元完全包含另一个同类图元"
        InspectGrid.Rows.Add()
        InspectGrid.Rows(2).Cells(0).Value = True
        InspectGrid.Rows(2).Cells(1).Value = "图元部分相交"
        InspectGrid.Rows(2).Cells(2).Value = "有相交部分的同类点式构件或有相交部分的同类平行线构件"
        InspectGrid.Rows.Add()
        InspectGrid.Rows(3).Cells(0).Value = True
        InspectGrid.Rows(3).Cells(1).Value = "门窗超出墙高范围"
        InspectGrid.Rows(3).Cells(2).Value = "门窗的顶高度超过墙的净高"
        InspectGrid.Rows.Add()
        InspectGrid.Rows(4).Cells(0).Value = True
        InspectGrid.Rows(4).Cells(1).Value = "对应所属楼层"
        InspectGrid.Rows(4).Cells(2).Value = "查找构件是否位于所属楼层中"
        GroupBox3.Visible = False
        ' Always returns True; the only problem detected above just shows a message.
        Return True
    End Function
    ''' <summary>
    ''' Adds images in the order checked, unchecked, indeterminate, so ImageIndex 0, 1 and 2 mean
    ''' checked, unchecked and mixed in the tree code below.
    ''' </summary>
    Private Sub InitImageList()
        Dim objImageList As New ImageList
        objImageList.Images.Add(My.Resources.Resources.CheckChecked)
        objImageList.Images.Add(My.Resources.Resources.CheckUnchecked)
        objImageList.Images.Add(My.Resources.Resources.CheckIndeterminate)
        TreeView1.ImageList = objImageList
    End Sub
    ''' <summary>
    ''' Button1 and Button2 tick or untick every floor; this matters only in floor-list mode, since
    ''' the OK handlers ignore the list in current-level mode.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
    End Sub

    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' All three lists are cleared first, so pressing the button again never adds to earlier
        ' choices.
        m_SelectLevels.Clear()
        m_SelectNodes.Clear()
        m_InspectItems.Clear()
        If RadioButton1.Checked = True Then
            m_SelectLevels.Add(doc.ActiveView.GenLevel)
        Else
            ' Matching is by name: if two levels share a name, ticking that name selects both.
            For Each l In m_levels
                If FloorList.CheckedItems.Contains(l.Name) Then
                    m_SelectLevels.Add(l)
                End If
            Next
        End If
        For Each Obj In Me.TypeList.CheckedItems
            Dim s As String = CType(Obj, String)
            m_SelectNodes.Add(s)
        Next
        For i = 0 To InspectGrid.Rows.Count - 1
            ' The tick cell's object value is converted to Boolean; a row counts only when its box
            ' is True.
            If InspectGrid.Rows(i).Cells(0).Value Then
                m_InspectItems.Add(InspectGrid.Rows(i).Cells(1).Value)
                ' Full containment is always checked on walls (墙) and beams (梁), so both type
                ' names are added even when unticked in TypeList; the Contains tests keep them
                ' from being listed twice.
                If CStr(InspectGrid.Rows(i).Cells(1).Value) = "图元完全包含" Then
                    If m_SelectNodes.Contains("墙") = False Then
                        m_SelectNodes.Add("墙")
                    End If
                    If m_SelectNodes.Contains("梁") = False Then
                        m_SelectNodes.Add("梁")
                    End If
                End If
            End If

        Next
        ' These warnings only inform: DialogResult is still set to OK below, so the caller may
        ' receive an empty level or type list.
        If m_SelectLevels.Count = 0 Then
            MsgBox("未选择楼层", , "提示：")
        End If
        If m_SelectNodes.Count = 0 Then
            MsgBox("未选择检查的项目", , "提示：")
        End If

        m_IsJoin = False
        m_IsUnJoin = True
        ' Setting DialogResult closes a modally shown form once this handler returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Cancel leaves the public lists as the last OK or Join left them.
    ''' </summary>
    Private Sub Btn_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Clear.Click

        ''如果要也可以在这里加，如果不要就给这个button上面放置一个Dialogresult的属性
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' RadioButton1 is current-level mode and RadioButton2 is floor-list mode; each handler reacts
    ''' only when its own button becomes checked.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            FloorList.Enabled = False
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            FloorList.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same collection as Btn_OK, differing only in the flags; because the modal form closes after
    ''' the handler returns, flags set after DialogResult still reach the caller.
    ''' </summary>
    Private Sub btnJoin_Click(sender As Object, e As EventArgs) Handles btnJoin.Click
        m_SelectLevels.Clear()
        m_SelectNodes.Clear()
        m_InspectItems.Clear()
        If RadioButton1.Checked = True Then
            m_SelectLevels.Add(doc.ActiveView.GenLevel)
        Else
            For Each l In m_levels
                If FloorList.CheckedItems.Contains(l.Name) Then
                    m_SelectLevels.Add(l)
                End If
            Next
        End If
        For Each Obj In Me.TypeList.CheckedItems
            Dim s As String = CType(Obj, String)
            m_SelectNodes.Add(s)
        Next
        For i = 0 To InspectGrid.Rows.Count - 1
            If InspectGrid.Rows(i).Cells(0).Value Then
                m_InspectItems.Add(InspectGrid.Rows(i).Cells(1).Value)
                If CStr(InspectGrid.Rows(i).Cells(1).Value) = "图元完全包含" Then
                    If m_SelectNodes.Contains("墙") = False Then
                        m_SelectNodes.Add("墙")
                    End If
                    If m_SelectNodes.Contains("梁") = False Then
                        m_SelectNodes.Add("梁")
                    End If
                End If
            End If

        Next
        If m_SelectLevels.Count = 0 Then
            MsgBox("未选择楼层", , "提示：")
        End If
        If m_SelectNodes.Count = 0 Then
            MsgBox("未选择检查的项目", , "提示：")
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        m_IsUnJoin = False
        m_IsJoin = True
    End Sub
    ''' <summary>
    ''' m_bInit1 makes the first expand or collapse event after load do nothing; m_bExpandNode1
    ''' marks that a node was just expanded or collapsed, so the mouse click that caused it does not
    ''' also toggle the node's check state.
    ''' </summary>
    Dim m_bInit1 As Boolean = True
    Dim m_bExpandNode1 As Boolean = False
    ''' <summary>
    ''' Marks the root, its children and its grandchildren as checked (index 0); deeper levels are
    ''' not touched.
    ''' </summary>
    Private Sub SetStatu()
        Me.TreeView1.Nodes(0).ImageIndex = 0
        Me.TreeView1.Nodes(0).SelectedImageIndex = 0
        For Each TN As TreeNode In Me.TreeView1.Nodes(0).Nodes
            TN.ImageIndex = 0
            TN.SelectedImageIndex = 0
            For Each SubTN As TreeNode In TN.Nodes
                SubTN.ImageIndex = 0
                SubTN.SelectedImageIndex = 0
            Next
        Next

    End Sub
    Private Sub TreeView1_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If m_bInit1 = True Then
            m_bInit1 = False
            Exit Sub
        End If

        m_bExpandNode1 = True
    End Sub

    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If m_bInit1 = True Then
            m_bInit1 = False
            Exit Sub
        End If

        m_bExpandNode1 = True
    End Sub

    '节点点击事件
    Public Sub ChangeStatu(ByVal Node As TreeNode)

        ' Index 1 (unchecked) becomes 0; both 0 and 2 become 1, so clicking a mixed node unchecks
        ' it.
        If Node.ImageIndex = 1 Then
            Node.ImageIndex = 0
            Node.SelectedImageIndex = 0

        Else
            Node.ImageIndex = 1
            Node.SelectedImageIndex = 1

        End If
        ' Descendants copy the new state, then ancestors are recomputed from the node and its
        ' siblings.
        Me.ChangeSubNodeStatus(Node)
        Me.ChangeParentNodeStatus(Node)
    End Sub

    '确定父节点的显示状态
    Public Sub ChangeParentNodeStatus(ByVal Node As TreeNode)
        ' Root nodes have no parent, which ends the upward recursion.
        If Node.Parent Is Nothing Then
            Exit Sub
        End If


        ' The node became checked: an unchecked parent turns mixed at once, and the sibling scan
        ' below promotes it to checked only if every sibling is 0. With siblings 0, 0, 1, for
        ' example, the scan exits at the third and the parent stays mixed.
        If Node.ImageIndex = 0 Then
            If Node.Parent.ImageIndex = 1 Then
                Node.Parent.ImageIndex = 2
                Node.Parent.SelectedImageIndex = 2
                ChangeParentNodeStatus(Node.Parent)
            End If

            For i = 0 To Node.Parent.Nodes.Count - 1
                If Node.Parent.Nodes.Item(i).ImageIndex = 0 Then

                    If i = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 0 Then
                            Node.Parent.ImageIndex = 0
                            Node.Parent.SelectedImageIndex = 0
                            ChangeParentNodeStatus(Node.Parent)
                            Exit Sub

                        Else
                            Exit Sub
                        End If

                    End If


                Else
                    Exit Sub

                End If
            Next
        Else
            ' The node is unchecked or mixed: a mixed node makes all ancestors mixed. The scan
            ' sets the parent to unchecked only when every sibling is 1; otherwise the first
            ' sibling that is not 1 marks the ancestors mixed.
            If Node.ImageIndex = 2 Then
                ChageParentsnode(Node.Parent)
            End If
            For i = 0 To Node.Parent.Nodes.Count - 1
                If Node.Parent.Nodes.Item(i).ImageIndex = 1 Then
                    If i = Node.Parent.Nodes.Count - 1 Then
                        If Node.Parent.ImageIndex <> 1 Then
                            Node.Parent.ImageIndex = 1
                            Node.Parent.SelectedImageIndex = 1
                            ChangeParentNodeStatus(Node.Parent)
                        End If
                    End If
                Else
                    ChageParentsnode(Node.Parent)
                    Exit For

                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Marks Node and its ancestors mixed; the walk stops at the first node already at 2 and does
    ''' not climb above it.
    ''' </summary>
    Public Sub ChageParentsnode(ByVal Node As TreeNode)

        If Node Is Nothing Then
            Exit Sub

        End If
        If Node.ImageIndex <> 2 Then
            Node.ImageIndex = 2
            Node.SelectedImageIndex = 2


            If Not Node.Parent Is Nothing Then
                ChageParentsnode(Node.Parent)
            End If
        End If
    End Sub

    '确定子节点的选择状态
    Public Sub ChangeSubNodeStatus(ByVal Node As TreeNode)
        ' Recursively copies the node's state to every descendant: index 0 makes them 0, while 1
        ' or 2 makes them 1.
        If Node.Nodes.Count <= 0 Then
            Exit Sub
        End If
        For Each subn As TreeNode In Node.Nodes
            If Node.ImageIndex = 0 Then
                If subn.ImageIndex <> 0 Then
                    subn.ImageIndex = 0
                    subn.SelectedImageIndex = 0

                End If
            Else

                If subn.ImageIndex <> 1 Then
                    subn.ImageIndex = 1
                    subn.SelectedImageIndex = 1
                End If
            End If
            ChangeSubNodeStatus(subn)
        Next

    End Sub

    ''' <summary>
    ''' A click arriving right after an expand or collapse only resets the flag; any other click
    ''' toggles the node and propagates the change.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        If m_bExpandNode1 = False Then
            ChangeStatu(e.Node)
        Else
            m_bExpandNode1 = False

        End If

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        m_OverElems.Clear()
        ' Only the second tree level is searched: the root's children are parent categories, and
        ' their checked (index 0) children supply the type names.
        For Each Node As TreeNode In TreeView1.Nodes(0).Nodes
            For Each subNode As TreeNode In Node.Nodes
                If subNode.ImageIndex = 0 Then
                    ' An unknown type name yields an empty list, which is skipped.
                    Dim Elems = GetElementByClassName(doc, subNode.Text)
                    If Elems Is Nothing Then
                        Continue For
                    End If
                    If Elems.Count = 0 Then
                        Continue For
                    End If
                    For Each Elem In Elems
                        Dim CollidedElem As IList(Of Element) = Nothing
                        ' CollidedElem is filled through the ByRef argument and may still be
                        ' Nothing afterwards, which the check below handles.
                        RevitClass.GetElementByInteserct(doc, Elem, CollidedElem)
                        ' A failure on one collided element skips only that element. The search
                        ' goes on with the rest.
                        Try

                            If CollidedElem IsNot Nothing Then
                                If CollidedElem.Count > 0 Then
                                    For Each c1 As Element In CollidedElem
                                        Dim bRepeat As Boolean = False
                                        ' Each pair is recorded once: when B is later the source
                                        ' element and A collides with it, the entry {A, B, ...}
                                        ' already contains both ids, so it is skipped.
                                        For Each elems1 In m_OverElems
                                            If elems1.Contains(c1.Id.ToString) AndAlso elems1.Contains(Elem.Id.ToString) Then
                                                bRepeat = True
                                                Exit For
                                            End If
                                        Next
                                        If bRepeat = True Then
                                            Continue For
                                        End If
                                        Dim Elem1 = c1
                                        ' The collided element must carry the same 构件类型 property
                                        ' value as the tree node's text; elements without that
                                        ' property are skipped, so only same-type pairs are
                                        ' compared.
                                        Dim ClassName = RevitDBOClass.GetProperValue(Elem1, doc, "构件类型")
                                        If ClassName = Nothing OrElse ClassName = "" Then
                                            Continue For
                                        End If
                                        If ClassName = subNode.Text Then
                                            Try
                                            ' Only the first solid of each element is used; an
                                            ' element with no solid throws here, and the pair is
                                            ' written to debug output and skipped.
                                            Dim s1 = GeometryClass.GetSolidFromInstance(doc, Elem)(0)
                                            Dim s2 = GeometryClass.GetSolidFromInstance(doc, Elem1)(0)
                                            Dim s3 As Solid = Nothing
                                            s3 = BooleanOperationsUtils.ExecuteBooleanOperation(s2, s1, BooleanOperationsType.Intersect)
                                            ' A pair counts as overlapping when the intersection
                                            ' exceeds 80% of the smaller solid: volumes 10 and 4
                                            ' give a threshold of 3.2, so an intersection of 3.5
                                            ' is recorded and one of 3.0 is not.
                                            If s3 IsNot Nothing AndAlso s3.Volume > Math.Min(s1.Volume, s2.Volume) * 0.8 Then
                                                ' subNode.Text fills the sub-category slot and
                                                ' Node.Text the parent category slot of the entry.
                                                m_OverElems.Add({Elem.Id.ToString, Elem1.Id.ToString, Elem.Name & "(" & Elem.Id.ToString & ")", Elem1.Name & "(" & Elem1.Id.ToString & ")", subNode.Text, Node.Text})
                                            End If
                                            Catch ex1 As Exception
                                                System.Diagnostics.Debug.WriteLine(Elem.Id.ToString & " / " & Elem1.Id.ToString & ": " & ex1.Message)
                                            End Try
                                        End If
                                    Next
                                End If


                            End If

                        Catch ex As Exception
                        End Try


                    Next
                End If
            Next
        Next
        ' When there are results, CheckOverForm is shown modeless with the host process's main
        ' window as owner, and this form closes; the results survive because the list is shared.
        If m_OverElems IsNot Nothing AndAlso m_OverElems.Count <> 0 Then

            Dim f As New CheckOverForm
            f.InitData(doc)
            Dim pwin = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle() '关联父窗体对话框
            f.Show(System.Windows.Forms.Control.FromHandle(pwin)) '用一个非模态的方式显示
            Me.Close()
        Else
            MsgBox("未找到重叠构件。", , "提示")
        End If

    End Sub
    ''' <summary>
    ''' Looks up the GUID stored for the type name, builds a storage filter from it and first
    ''' collects the matching ElementType ids. If none match, an empty list is returned; otherwise
    ''' every element that passes the same filter, excluding those types, is returned.
    ''' </summary>
    Public Function GetElementByClassName(ByVal doc As Document, ByVal ClassName As String) As IList(Of Element)
        ' Names missing from m_GJGuidColl give an empty list, never Nothing.
        If RevitDBOClass.m_GJGuidColl.Contains(ClassName) = True Then
            Dim GJGuid As New Guid
            GJGuid = RevitDBOClass.m_GJGuidColl.Item(ClassName)
            Dim sfilter1 As ElementQuickFilter = RevitVersionClass.NewExtensibleStorageFilter(GJGuid)

            Dim element1 As ICollection(Of ElementId) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).WherePasses(sfilter1).ToElementIds()

            If element1.Count = 0 Then
                Return New List(Of Element)
            End If

            Dim element2 As IList(Of Element) = New FilteredElementCollector(doc).WherePasses(sfilter1).Excluding(element1).ToElements()
            Return element2
        Else
            Return New List(Of Element)
        End If
    End Function
End Class
