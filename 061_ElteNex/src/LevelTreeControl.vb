' Lists the Revit levels of a document as checkable children under one root node of a DevExpress
' tree, and shows the checked ones as floors in the dgvFloor grid. Every child's text starts with
' its elevation in metres to three decimals, and most methods read that number back with a regex
' on the text up to the first "层". So the tree text is the shared state that the grid, the insert,
' delete and rename buttons, and the public getters all work from. SetLevelNode must run after any
' change to the tree or to mFirstBottomElevation, because it rebuilds the grid from the checked
' children. The constructor must call InitLevel after InitializeComponent, since InitLevel fills
' controls that the designer creates.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB

Public Class LevelTreeControl

    Dim mDoc As Document
    Dim mAllLevelSortDic As New Dictionary(Of Double, IList(Of Level))
    ''' <summary>
    ''' Holds the document's levels sorted by elevation from highest to lowest, with ties broken by
    ''' descending element id; InitLevel refills it each time it runs.
    ''' </summary>
    Dim mAllLevelList As New List(Of Level)
    ''' <summary>
    ''' Revit returns elevations in feet, so multiplying by this factor and dividing by 1000 gives
    ''' metres, e.g. an elevation of 10 becomes 3048 / 1000 = 3.048.
    ''' </summary>
    Dim mHaomi As Double = 304.8
    ''' <summary>
    ''' Bottom elevation in metres that divides floor numbers 1, 2, … (at or above it) from -1, -2,
    ''' … (below it) when SetLevelNode builds the grid.
    ''' </summary>
    Dim mFirstBottomElevation As Double = 0.0

    ''' <summary>
    ''' Within this class these flags are only ever set to True: IsChangeLevelInfo by the insert,
    ''' delete and rename buttons, and IsBuildingName by the rename button.
    ''' </summary>
    Friend Property IsBuildingName As Boolean = False
    Friend Property IsChangeLevelInfo As Boolean = False
    Sub New(doc As Document, Optional mFirstElevation As Double = 0.0, Optional levelIdList As List(Of Integer) = Nothing)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.mDoc = doc
        ' The optional elevation goes through the same conversion as level elevations and is
        ' rounded to three decimals, so it compares directly with the numbers parsed from node
        ' text.
        mFirstBottomElevation = Math.Round(mFirstElevation * mHaomi / 1000, 3)
        InitLevel(levelIdList)
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the document. The root "标高0" gets one child per level, and the parent
    ''' id 0 passed to AppendNode places each child under that root. Duplicate checks then run, the
    ''' first child is focused, and the grid is rebuilt.
    ''' </summary>
    Private Sub InitLevel(Optional levelIdList As List(Of Integer) = Nothing)
        mAllLevelList.Clear()
        Dim fileLevel = New FilteredElementCollector(mDoc)
        fileLevel.OfClass(GetType(Level))
        Dim levelAllList = fileLevel.ToElements().Select(Function(u) TryCast(u, Level)).OrderBy(Function(u) u.Elevation).ToList()

        treeListLevel.Nodes.Clear()
        treeListLevel.OptionsView.ShowCheckBoxes = True
        treeListLevel.AppendNode(New Object() {"标高0"}, 0, CheckState.Checked)
        Dim treeLevelIndex As Integer = 0

        ' Highest level first, so the tree reads top-down; when elevations are equal, the larger
        ' id comes first.
        Dim levelValAllList = fileLevel.ToElements().OrderByDescending(Function(u) CType(u, Level).Elevation).ThenByDescending(Function(u) CType(u, Level).Id.IntegerValue).ToList()
        For Each item As Level In levelValAllList
            mAllLevelList.Add(item)
        Next

        ' With an id list, a level starts checked only if its id is in the list. IsEleation runs
        ' while children are still being appended, so it only sees the levels added before this
        ' one.
        If levelIdList IsNot Nothing Then
            For Each item As Level In mAllLevelList
                Dim levelCheck As CheckState = CheckState.Unchecked
                If levelIdList.Any(Function(x) x = item.Id.IntegerValue) Then
                    If Not IsEleation(String.Format("{0}m", Math.Round(item.Elevation * mHaomi / 1000, 3)), "") Then
                        levelCheck = CheckState.Checked
                    End If
                End If
                ' Node text is the rounded elevation followed directly by the level name, e.g.
                ' elevation 3.048 and name "层2" give "3.048层2". Every later parse depends on this
                ' layout.
                Dim noded As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.AppendNode(New String() {String.Format("{0:0.000}{1}", Math.Round(item.Elevation * mHaomi / 1000, 3), item.Name)}, 0, levelCheck)
                ' A non-empty Tag holding the element id marks a child as a real Revit level,
                ' which btnDeleteLevel_Click refuses to remove.
                noded.Tag = item.Id.IntegerValue
            Next
        Else
            ' Without an id list, every level starts checked unless IsEleation reports a match
            ' among the children already added.
            For Each item As Level In mAllLevelList
                Dim levelCheck As CheckState = CheckState.Checked
                If IsEleation(String.Format("{0}m", Math.Round(item.Elevation * mHaomi / 1000, 3)), "") Then
                    levelCheck = CheckState.Unchecked
                End If

                Dim noded As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.AppendNode(New String() {String.Format("{0:0.000}{1}", Math.Round(item.Elevation * mHaomi / 1000, 3), item.Name)}, 0, levelCheck)
                noded.Tag = item.Id.IntegerValue
            Next
        End If


        treeListLevel.ExpandAll()

        ' Among children with the same text prefix, this pass keeps only one checked.
        For Each nodeitem As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            Me.RepetitionTreeNode1(nodeitem)
        Next

        ' Focuses the first, highest child so the insert buttons have a target, then fills the
        ' grid using the stored first-floor elevation.
        treeListLevel.FocusedNode = treeListLevel.Nodes(0).FirstNode
        SetLevelNode(mFirstBottomElevation)
    End Sub
    ''' <summary>
    ''' Finds the other children whose text starts with the same prefix (up to and including the
    ''' first "层"), skipping any with identical text. If this node is checked, it unchecks those
    ''' others and keeps itself checked. Called top-down from InitLevel, the first checked child of
    ''' a group survives, because later members are already unchecked when their turn comes.
    ''' </summary>
    Private Sub RepetitionTreeNode1(node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim nodeList As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim nodeText As String = node(0)
        Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If Not item.Level = 1 Then Continue For
            If Not item(0).ToString().StartsWith(newNode) Then Continue For
            If nodeText = item(0).ToString() Then Continue For
            nodeList.Add(item)
        Next

        If nodeList.Count > 0 Then
            If node.Checked Then
                For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeList
                    item.Checked = False
                Next
                node.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when at least two children contain eleaVal anywhere in their text; a
    ''' single match or none gives False.
    ''' </summary>
    Private Function IsEleation(eleaVal As String, Optional noTreeName As String = "") As Boolean
        Dim result As Boolean = False
        Dim height As String = ""

        Dim levelList = treeListLevel.Nodes(0).Nodes.Where(Function(x) x.Level = 1 AndAlso x(0).ToString().Contains(eleaVal)).ToList()
        result = levelList.Count <> 0 AndAlso levelList.Count <> 1

        Return result
    End Function

    '算同一标高同一建构筑物重复
    Private Sub RepetitionTreeNode(node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Same grouping as RepetitionTreeNode1, except that the node itself is counted, so a group
        ' needs more than one member. A checked node becomes the only checked member of its prefix
        ' group. AddTreeNode calls it as each node is appended, so among equal prefixes the node
        ' appended last stays checked.
        Dim nodeList As New List(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim nodeText As String = node(0)
        Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If item.Level = 1 AndAlso item(0).ToString().StartsWith(newNode) Then
                nodeList.Add(item)
            End If
        Next

        If nodeList.Count > 1 Then
            If node.Checked Then
                For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In nodeList
                    item.Checked = False
                Next
                node.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking a child clears its same-prefix siblings, and checking the root checks all children
    ''' except duplicates. Any check change, including an uncheck, then rebuilds the grid.
    ''' </summary>
    Private Sub treeListLevel_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeListLevel.AfterCheckNode
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
        If node IsNot Nothing Then
            If node.CheckState = CheckState.Checked AndAlso node.Level = 1 Then
                Me.RepetitionTreeNode(node)
            ElseIf node.CheckState = CheckState.Checked AndAlso node.Level = 0 Then
                SelectAllNode()
            End If
        End If
        SetLevelNode(mFirstBottomElevation)
    End Sub

    ''' <summary>
    ''' Holds the grid's current story-height editor so that its KeyPress handler can be detached
    ''' before another editor is hooked up.
    ''' </summary>
    Dim txtControl As TextBox
    Private Sub dgvFloor_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvFloor.EditingControlShowing
        ' Detaching first keeps a reused editor from getting Txt_KeyPress attached more than once.
        If txtControl IsNot Nothing Then RemoveHandler txtControl.KeyPress, AddressOf Me.Txt_KeyPress
        If dgvFloor.CurrentCell.ColumnIndex = 2 Then
            txtControl = New TextBox
            txtControl = e.Control
            AddHandler txtControl.KeyPress, AddressOf Me.Txt_KeyPress
        End If
    End Sub

    ''' <summary>
    ''' Lets digits, Enter and Backspace through and swallows every other key. For example, "5" and
    ''' Backspace pass, while "." and "-" are blocked, so heights are whole numbers.
    ''' </summary>
    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtIdentical.KeyPress, txtHeight.KeyPress
        If Not ((e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> ControlChars.Cr) OrElse e.KeyChar = ControlChars.Back Then
            e.Handled = False
            Dim txt As TextBox = DirectCast(sender, TextBox)
            txt.Focus()
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub dgvFloor_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFloor.CellContentClick
        If e.RowIndex > -1 Then
            ' Column 5 holds the IsFirst check box. Clicking it makes that row's bottom elevation
            ' (column 3) the new first-floor elevation.
            If e.ColumnIndex = 5 Then
                Dim value = dgvFloor.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue
                ' A cleared check box converts to 0, so unticking leaves the grid unchanged.
                If CDbl(value) = 0 Then Return
                Dim rowbottomElev = dgvFloor.Rows(e.RowIndex).Cells(3).Value

                SetLevelNode(CDbl(rowbottomElev))
            End If
        End If
    End Sub

    ''' <summary>
    ''' An edited story height (column 2, in millimetres) moves every checked level above the row's
    ''' bottom elevation, then the grid is rebuilt.
    ''' </summary>
    Private Sub dgvFloor_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFloor.CellValueChanged
        If e.RowIndex < 0 Then Return
        If e.ColumnIndex <> 2 Then Return
        Dim value = dgvFloor.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue
        ' Empty or zero heights are ignored, so a floor can never collapse to zero height.
        If String.IsNullOrWhiteSpace(Convert.ToString(value)) OrElse CDbl(value) = 0 Then Return
        Dim levelHeight As Double = CDbl(dgvFloor.Rows(e.RowIndex).Cells(2).Value)
        Dim bottomElevation As Double = dgvFloor.Rows(e.RowIndex).Cells(3).Value

        Me.TreeNodeUpdate(levelHeight, bottomElevation)

        SetLevelNode(mFirstBottomElevation)
    End Sub

    ''' <summary>
    ''' Maps each child's parsed elevation to its Tag text. Revit levels give their id, and inserted
    ''' levels give an empty tag. Two children with the same parsed elevation make Dictionary.Add
    ''' throw.
    ''' </summary>
    Public Function GetTreeElevationDic() As Dictionary(Of Double, String)
        Dim result As New Dictionary(Of Double, String)
        Dim nodeText As String = ""
        Dim item As DevExpress.XtraTreeList.Nodes.TreeListNode
        For ind As Int32 = 0 To treeListLevel.Nodes(0).Nodes.Count - 1
            item = treeListLevel.Nodes(0).Nodes(ind)
            If item.Level = 1 Then
                nodeText = item(0).ToString()
                Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)
                result.Add(CType(match.ToString, Double), item.Tag.ToString())
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Copies every child into a WinForms TreeNode with the same text, Tag as a string and check
    ''' state, so callers don't need the DevExpress types.
    ''' </summary>
    Public Function GetTreeNodeElevationList() As List(Of TreeNode)
        Dim result As New List(Of TreeNode)
        Dim nodeText As String = ""
        Dim item As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim levNode As TreeNode
        For ind As Int32 = 0 To treeListLevel.Nodes(0).Nodes.Count - 1
            item = treeListLevel.Nodes(0).Nodes(ind)
            If item.Level = 1 Then
                levNode = New TreeNode(item(0).ToString())
                levNode.Tag = item.Tag.ToString()
                levNode.Checked = item.Checked
                result.Add(levNode)
            End If
        Next
        Return result
    End Function

    Public Function GetFirstBottomElevation() As Double
        Return mFirstBottomElevation
    End Function

    ''' <summary>
    ''' levelHeight is in millimetres and bottomElevation in metres. Only checked children take
    ''' part: all of those above bottomElevation move by the same delta, so the nearest one ends up
    ''' levelHeight above it.
    ''' </summary>
    Private Sub TreeNodeUpdate(levelHeight As Integer, bottomElevation As Double)
        Dim nodeItem As TreeNodeInfo
        Dim treeNodeList = GetTreeNodeInfoList(False)
        Dim delta As Double = 0.0
        ' The nearest checked level above the edited row. Because a grid row always pairs two
        ' checked levels, one exists.
        Dim firstNode As TreeNodeInfo = treeNodeList.Where(Function(x) x.BottomElevation > bottomElevation).OrderBy(Function(x) x.BottomElevation).First()
        ' Example: bottom 0.000, next level 3.000, new height 3300 gives delta = 3.3 - 3.0 = 0.3,
        ' so levels at 3.000 and 6.000 become 3.300 and 6.300.
        delta = CType((levelHeight / 1000.0), Double) - (firstNode.BottomElevation - bottomElevation)
        For Each item As TreeNodeInfo In treeNodeList.Where(Function(x) x.BottomElevation > bottomElevation).OrderBy(Function(x) x.BottomElevation)
            item.BottomElevation += delta
        Next
        Dim nodeText As String = ""
        ' Nodes are matched to shifted entries by their old text. Only the elevation part is
        ' rewritten, and everything from the first "层" onward is kept.
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            nodeText = node(0).ToString()
            nodeItem = treeNodeList.FirstOrDefault(Function(x) x.TreeNodeText = nodeText)
            If node.Level = 1 And nodeItem IsNot Nothing Then
                Dim newNode As String = nodeText.Substring(nodeText.IndexOf("层"))
                node(0) = String.Format("{0:0.000}{1}", nodeItem.BottomElevation, newNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks every child, then unchecks repeats so that only the first child per elevation stays
    ''' checked. For "3.000层1" followed by "3.000层5", both share the key "3.000层"; the first is
    ''' recorded and the second is unchecked.
    ''' </summary>
    Private Sub SelectAllNode()
        Dim nodeText As String = ""
        Dim listName As New List(Of String)
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If item.Level = 1 Then
                nodeText = item(0).ToString()
                Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)
                item.Checked = True
                '去除 同一标高有多个
                Dim nodeChec As String = String.Format("{0}层", match.ToString)
                ' The key reuses the matched text, such as "3.000", rather than reformatting the
                ' number, so it matches the node text exactly.
                If IsEleation(nodeChec, nodeText) Then
                    If listName.Any(Function(x) x.Equals(nodeChec)) Then
                        item.Checked = False
                    End If
                    listName.Add(nodeChec)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the checked children. Levels at or above the threshold are numbered
    ''' upward from 1, and levels below it are numbered -1, -2, and so on downward. Each adjacent
    ''' pair of levels then becomes one row, so n checked levels give n - 1 rows and there is never
    ''' a floor 0.
    ''' </summary>
    Private Sub SetLevelNode(Optional IsFirstBottomElevation As Double = 0.0)
        dgvFloor.Rows.Clear()
        ' The field keeps the value passed in. Only the local copy below is moved up to the first
        ' real level.
        mFirstBottomElevation = IsFirstBottomElevation
        Dim listInfo = GetLeveInfoList(False)

        '获取底标高是首层之上的标高 并设置为首层
        Dim LevelSortNum As Integer = 0
        ' The lowest level at or above the threshold becomes floor 1 and replaces the local
        ' threshold. For example, checked levels 6, 3, 0 and -3 with a threshold of 0.5 give 3→1
        ' and 6→2, and the threshold becomes 3.
        For Each item In listInfo.Where(Function(x) x.BottomElevation >= IsFirstBottomElevation).OrderBy(Function(x) x.BottomElevation)
            LevelSortNum = LevelSortNum + 1
            If LevelSortNum = 1 Then
                IsFirstBottomElevation = item.BottomElevation
            End If
            item.IsFirst = LevelSortNum = 1
            item.Number = LevelSortNum
        Next
        '获取底标高是首层之下的标高
        LevelSortNum = 0
        ' Continuing that example, levels under the adjusted threshold count down from it: 0→-1
        ' and -3→-2.
        For Each item In listInfo.Where(Function(x) x.BottomElevation < IsFirstBottomElevation).OrderByDescending(Function(x) x.BottomElevation)
            LevelSortNum = LevelSortNum - 1
            item.Number = LevelSortNum
        Next

        listInfo = listInfo.OrderByDescending(Function(x) x.BottomElevation).ToList()
        Dim infoFor As LevelModelInfo = Nothing
        Dim infoDown As LevelModelInfo = Nothing
        Dim listShow As New List(Of LevelModelShow)
        For x As Integer = 0 To listInfo.Count - 1
            ' The loop stops at the second-lowest level, since the lowest level only serves as the
            ' bottom of the row above it.
            If listInfo.Count < x + 2 Then Return

            infoFor = listInfo(x)
            infoDown = listInfo(x + 1)
            Dim StoryHeightVal As Double = infoFor.BottomElevation - infoDown.BottomElevation
            ' Row columns are: the lower level's number, its floor label, the story height in
            ' millimetres (e.g. (6 - 3) × 1000 = 3000), bottom, top, the IsFirst flag, the lower
            ' level's name, and 0.
            dgvFloor.Rows.Add(New Object() {infoDown.Number, String.Format("第{0}层", infoDown.Number), Math.Round(StoryHeightVal * 1000), infoDown.BottomElevation, infoFor.BottomElevation, infoDown.IsFirst, infoDown.LevelName, 0})
        Next
    End Sub

    ''' <summary>
    ''' Only inserted children (empty Tag) can be deleted. Revit levels can only be unchecked, and
    ''' the root is refused.
    ''' </summary>
    Private Sub btnDeleteLevel_Click(sender As Object, e As EventArgs) Handles btnDeleteLevel.Click
        Dim noded As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.FocusedNode
        If noded.Level = 1 And Not String.IsNullOrEmpty(noded.Tag) Then
            MessageBox.Show("该标高是实际标高,不能删除,只能取消勾选", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If noded.Level = 0 Then
            MessageBox.Show("操作失败,默认标高不能删除!", "提示")
            Return
        End If

        Dim nodeText As String = noded(0).ToString()
        Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
        Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

        ' Deleting the level that served as the first floor resets the threshold to 0 before the
        ' grid is rebuilt.
        If CType(match.ToString, Double) = mFirstBottomElevation Then mFirstBottomElevation = 0

        treeListLevel.Nodes(0).Nodes.Remove(noded)

        treeListLevel.FocusedNode = treeListLevel.Nodes(0).FirstNode
        SetLevelNode(mFirstBottomElevation)
        IsChangeLevelInfo = True
    End Sub

    ''' <summary>
    ''' Inserts "identical count" new checked levels below the focused child, spaced by the entered
    ''' height in millimetres.
    ''' </summary>
    Private Sub btnAddBottomLevel_Click(sender As Object, e As EventArgs) Handles btnAddBottomLevel.Click
        Dim noded As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.FocusedNode
        If noded Is Nothing Then
            MessageBox.Show("请选择一条数据往下插入", "提示")
            Return
        End If
        If String.IsNullOrEmpty(txtHeight.Text.Trim) OrElse String.IsNullOrEmpty(txtIdentical.Text) Then
            MessageBox.Show("层高或相同几层输入有误！", "提示")
            Return
        End If
        If noded.Level = 0 Then
            MessageBox.Show("请选择一条数据往下插入", "提示")
            Return
        End If
        ' The key filter limits the text to digits, so CInt gives whole millimetres, e.g. 3300
        ' becomes 3.3 m.
        Dim levelHeight As Double = CInt(txtHeight.Text) / 1000
        Dim topFloorVal As String = noded(0).ToString()
        Dim newTopVal As String = topFloorVal.Substring(0, topFloorVal.IndexOf("层") + 1)
        Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newTopVal)
        AddTreeNode(CType(match.ToString(), Double), levelHeight, CType(txtIdentical.Text, Integer), False, True)
        ' The tree is rebuilt highest-first, so the last child is the lowest and newest level
        ' inserted.
        treeListLevel.FocusedNode = treeListLevel.Nodes(0).LastNode
        IsChangeLevelInfo = True
        ' Called without an argument, this resets the first-floor elevation to 0.0.
        SetLevelNode()
    End Sub

    ''' <summary>
    ''' Works like btnAddBottomLevel_Click, but the new levels go above the focused child, and focus
    ''' moves to the first (highest) child.
    ''' </summary>
    Private Sub btnAddTopLevel_Click(sender As Object, e As EventArgs) Handles btnAddTopLevel.Click
        Dim noded As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.FocusedNode
        If noded Is Nothing Then
            MessageBox.Show("请选择一条数据往上插入", "提示")
            Return
        End If
        If String.IsNullOrEmpty(txtHeight.Text.Trim) OrElse String.IsNullOrEmpty(txtIdentical.Text) Then
            MessageBox.Show("层高或相同几层输入有误！", "提示")
            Return
        End If
        If noded.Level = 0 Then
            MessageBox.Show("请选择一条数据往上插入", "提示")
            Return
        End If

        Dim levelHeight As Double = CInt(txtHeight.Text) / 1000
        Dim topFloorVal As String = noded(0).ToString()
        Dim newTopVal As String = topFloorVal.Substring(0, topFloorVal.IndexOf("层") + 1)
        Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newTopVal)
        AddTreeNode(CType(match.ToString, Double), levelHeight, CType(txtIdentical.Text, Integer), True, True)
        treeListLevel.FocusedNode = treeListLevel.Nodes(0).FirstNode
        IsChangeLevelInfo = True
        SetLevelNode()
    End Sub

    ''' <summary>
    ''' 增加楼层数据
    ''' </summary>
    ''' <param name="valH">增加标高值</param>
    ''' <param name="cgH">层高</param>
    ''' <param name="ident">相同几层</param>
    ''' <param name="isTopAdd">选中值之上增加否</param>
    ''' <remarks></remarks>
    Private Sub AddTreeNode(valH As Double, cgH As Double, ident As Integer, Optional isTopAdd As Boolean = True, Optional isCheck As Boolean = False)
        ' Copies every child into TreeNodeInfo, appends the new levels, then clears and re-appends
        ' all children by descending elevation. Tags and check states carry over through the
        ' copies.
        Dim listInfo As New List(Of TreeNodeInfo)
        Dim nodeInfo As TreeNodeInfo
        Dim treeNameVal As String = ""
        Dim treeNumVal As New List(Of Integer)
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If item.Level = 1 Then
                treeNameVal = item(0).ToString()
                Dim newNode As String = treeNameVal.Substring(0, treeNameVal.IndexOf("层") + 1)
                Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

                nodeInfo = New TreeNodeInfo()
                nodeInfo.BottomElevation = CType(match.ToString, Double)
                nodeInfo.TreeNodeText = treeNameVal
                nodeInfo.TreeNodeTag = CType(item.Tag, String)
                nodeInfo.TreeCheck = item.Checked
                listInfo.Add(nodeInfo)

                treeNumVal.Add(GetNameNumber(treeNameVal))
            End If
        Next
        ' The focused child is always a child of the root, so the list is never empty when Max
        ' runs.
        Dim treeIdMax As Integer = treeNumVal.Max()

        For i As Integer = 1 To ident
            nodeInfo = New TreeNodeInfo()
            If isTopAdd Then
                nodeInfo.BottomElevation = CType(valH.ToString(), Double) + cgH * i
            Else
                nodeInfo.BottomElevation = CType(valH.ToString(), Double) - cgH * i
            End If
            ' "&" binds more loosely than "+", so the suffix is "层" followed by treeIdMax + i.
            ' Example: valH 3.0, height 3.3, count 2, upward, max 5 gives "6.300层6" and "9.600层7".
            nodeInfo.TreeNodeText = String.Format("{0:0.000}{1}", nodeInfo.BottomElevation, "层" & treeIdMax + i)
            nodeInfo.TreeNodeTag = ""
            nodeInfo.TreeCheck = isCheck
            listInfo.Add(nodeInfo)
        Next


        treeListLevel.Nodes(0).Nodes.Clear()

        For Each item In listInfo.OrderByDescending(Function(x) x.BottomElevation)
            Dim checkVall As CheckState = CheckState.Unchecked
            If item.TreeCheck Then checkVall = CheckState.Checked

            Dim newTreeNode As DevExpress.XtraTreeList.Nodes.TreeListNode = treeListLevel.AppendNode(New String() {item.TreeNodeText}, 0, checkVall)
            newTreeNode.Tag = item.TreeNodeTag
            ' Each appended node is checked against the nodes already appended. With equal
            ' elevations, the newly inserted node comes after the existing one in the stable sort,
            ' so it stays checked and the existing one is unchecked.
            Me.RepetitionTreeNode(newTreeNode)
        Next
    End Sub

    ''' <summary>
    ''' Reads the integer after the first "层", ignoring any later "层", e.g. "3.000层12" gives 12.
    ''' Text that doesn't parse gives 0.
    ''' </summary>
    Private Function GetNameNumber(Val As String) As Integer
        Dim result As Integer = 0
        If Val.Contains("层") Then
            Dim newTopVal As String = Val.Substring(Val.IndexOf("层") + 1)
            Dim value As String = newTopVal.Replace("层", "")
            Dim isAccurate As Boolean = Int32.TryParse(value, result)
            If isAccurate Then
                Return result
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' With isAllLevel, returns every child; otherwise, only children whose check state equals
    ''' isCheck. Each entry gets its parsed elevation and the text after the first "层" as its name,
    ''' e.g. "3.000层2" gives 3.0 and "2".
    ''' </summary>
    Private Function GetLeveInfoList(Optional isAllLevel As Boolean = True, Optional isCheck As Boolean = True) As List(Of LevelModelInfo)
        Dim result As New List(Of LevelModelInfo)
        Dim value As LevelModelInfo
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If isAllLevel Then
                If item.Level = 1 Then
                    Dim nodeText As String = item(0).ToString()
                    Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                    Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

                    value = New LevelModelInfo()
                    value.LevelName = nodeText.Substring(nodeText.IndexOf("层") + 1)
                    value.BottomElevation = CType(match.ToString, Double)
                    result.Add(value)
                End If
            Else
                '获取勾选的标高
                If item.Checked = isCheck AndAlso item.Level = 1 Then
                    Dim nodeText As String = item(0).ToString()
                    Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                    Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

                    value = New LevelModelInfo()
                    value.LevelName = nodeText.Substring(nodeText.IndexOf("层") + 1)
                    value.BottomElevation = CType(match.ToString, Double)
                    result.Add(value)
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same filtering as GetLeveInfoList, but each entry keeps the full text, tag and check state
    ''' so the node can be rebuilt or matched later.
    ''' </summary>
    Private Function GetTreeNodeInfoList(Optional isAllLevel As Boolean = True, Optional isCheck As Boolean = True) As List(Of TreeNodeInfo)
        Dim result As New List(Of TreeNodeInfo)
        Dim value As TreeNodeInfo
        Dim nodeText As String = ""
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            If isAllLevel Then
                If item.Level = 1 Then
                    nodeText = item(0).ToString()
                    Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                    Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

                    value = New TreeNodeInfo()
                    value.BottomElevation = CType(match.ToString, Double)
                    value.TreeNodeText = nodeText
                    value.TreeNodeTag = CType(item.Tag, String)
                    value.TreeCheck = item.Checked
                    result.Add(value)
                End If
            Else
                '获取勾选的标高
                If item.Level = 1 And item.Checked = isCheck Then
                    nodeText = item(0).ToString()
                    Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
                    Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)

                    value = New TreeNodeInfo()
                    value.BottomElevation = CType(match.ToString, Double)
                    value.TreeNodeText = nodeText
                    value.TreeNodeTag = CType(item.Tag, String)
                    value.TreeCheck = item.Checked
                    result.Add(value)
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Splits a node's text into its name after the first "层" and its elevation, e.g. "6.300层7"
    ''' gives ("7", 6.3).
    ''' </summary>
    Private Function GetNodeNameAndElev(item As DevExpress.XtraTreeList.Nodes.TreeListNode) As Tuple(Of String, Double)
        Dim nodeText As String = item(0).ToString()
        Dim newNode As String = nodeText.Substring(0, nodeText.IndexOf("层") + 1)
        Dim match As Match = New Regex("(\+|\-)?\d*\.?\d+").Match(newNode)
        '楼层名称文本
        Dim levelName As String = nodeText.Substring(nodeText.IndexOf("层") + 1)
        Return Tuple.Create(Of String, Double)(levelName, CType(match.ToString, Double))
    End Function

    ''' <summary>
    ''' Renames every child to its elevation plus "层" and a sequence number, which replaces the
    ''' Revit names but keeps the tags. Checked levels are numbered as in the grid. Unchecked levels
    ''' are numbered 1, 2, … by ascending elevation on their own, so their numbers can repeat those
    ''' of checked levels.
    ''' </summary>
    Private Sub btnBuildingName_Click(sender As Object, e As EventArgs) Handles btnBuildingName.Click
        If dgvFloor.RowCount <= 0 Then Return
        Dim listCheck = New List(Of TreeNodeInfo)()
        Dim listNoCheck = New List(Of TreeNodeInfo)()
        For Each item As DevExpress.XtraTreeList.Nodes.TreeListNode In treeListLevel.Nodes(0).Nodes
            Dim tree As Tuple(Of String, Double) = GetNodeNameAndElev(item)
            If item.Checked Then
                listCheck.Add(New TreeNodeInfo() With {.BottomElevation = tree.Item2, .Node = item, .TreeCheck = item.Checked})
            Else
                listNoCheck.Add(New TreeNodeInfo() With {.BottomElevation = tree.Item2, .Node = item, .TreeCheck = item.Checked})
            End If
        Next
        Dim SortNum As Integer = 1
        ' Checked levels at or above the threshold get 1, 2, … upward from the lowest.
        For Each item In listCheck.Where(Function(x) x.BottomElevation >= mFirstBottomElevation).OrderBy(Function(x) x.BottomElevation)
            item.Node(0) = String.Format("{0:0.000}{1}", item.BottomElevation, "层" & SortNum)
            SortNum = SortNum + 1
        Next

        SortNum = -1
        ' Checked levels below the threshold get -1, -2, … downward from the highest.
        For Each item In listCheck.Where(Function(x) x.BottomElevation < mFirstBottomElevation).OrderByDescending(Function(x) x.BottomElevation)
            item.Node(0) = String.Format("{0:0.000}{1}", item.BottomElevation, "层" & SortNum)
            SortNum = SortNum - 1
        Next

        SortNum = 1
        For Each item In listNoCheck.OrderBy(Function(x) x.BottomElevation)
            item.Node(0) = String.Format("{0:0.000}{1}", item.BottomElevation, "层" & SortNum)
            SortNum = SortNum + 1
        Next

        IsChangeLevelInfo = True
        IsBuildingName = True
    End Sub

    ''' <summary>
    ''' After everything is unchecked, the rebuilt grid has no rows.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        If treeListLevel.Nodes.Count <= 0 Then Return
        treeListLevel.UncheckAll()

        SetLevelNode(mFirstBottomElevation)
    End Sub


    ''' <summary>
    ''' A snapshot of one child: its parsed elevation, text, tag and check state, plus a live node
    ''' reference used only when renaming in place.
    ''' </summary>
    Public Class TreeNodeInfo
        Property BottomElevation As Double = 0
        Property TreeNodeText As String = ""
        Property TreeNodeTag As String = ""
        Property TreeCheck As Boolean = False
        Property Node As DevExpress.XtraTreeList.Nodes.TreeListNode

    End Class
    ''' <summary>
    ''' One checked level with the floor number, first-floor flag and name that SetLevelNode
    ''' assigns.
    ''' </summary>
    Public Class LevelModelInfo
        Property Number As Integer = 0
        Property BottomElevation As Double = 0
        Property LevelName As String = ""
        Property IsFirst As Boolean = False
    End Class
    ''' <summary>
    ''' Describes one floor between two elevations in metres, with its label and story height
    ''' derived from them.
    ''' </summary>
    Public Class LevelModelShow
        Property Number As Integer = 0
        Property LevelPlaneName As String = ""

        Public ReadOnly Property FloorName As String
            Get
                Return String.Format("第{0}层", Number)
            End Get
        End Property
        ''' <summary>
        ''' Converts the difference in metres to rounded millimetres, e.g. top 6.3 and bottom 3.0
        ''' give 3300.
        ''' </summary>
        Public ReadOnly Property StoryHeight As Integer
            Get
                Dim dfVal As Double = TopElevation - BottomElevation
                Return Math.Round(dfVal * 1000)
            End Get
        End Property

        Property BottomElevation As Double = 0
        Property TopElevation As Double = 0
        Property IsFirst As Boolean = False
        Property RevitId As Integer = 0

        Public Sub New(number As Integer, plaName As String, topElev As Double, bottElev As Double, Optional isFirst As Boolean = False, Optional revitId As Integer = 0)
            Me.Number = number
            Me.LevelPlaneName = plaName
            Me.TopElevation = topElev
            Me.BottomElevation = bottElev
            Me.IsFirst = isFirst
            Me.RevitId = revitId
        End Sub
    End Class

End Class
