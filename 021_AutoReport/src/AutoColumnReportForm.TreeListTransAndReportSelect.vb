' Backs the report form's tree lists: it copies DevExpress TreeList rows into a TreeListView,
' measures how deep the expanded tree goes so a print preview knows how many levels to lay out,
' and totals a result column per unit for the status label. It also centres a Revit element in the
' active view. The form shares many result collections; the closing handler and the Clear helpers
' empty them. After either settings dialog returns Yes, InitData runs first to drop the cached
' view objects, then RepaintData reloads the selected category from those settings.
Imports Autodesk.Revit.UI
Imports RevitLib
Imports AutoReport.功能函数汇总.ConfigFileHelper
Imports ReportCommonLib.XtraTreeListHelper
Imports System.Drawing.Printing
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports AutoReport.功能函数汇总.StringHelper
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports SqlDbOperating

Partial Public Class AutoColumnReportForm
    Inherits Form

    ''' <summary>
    ''' Sets isShow and empties every shared result collection, so the next opening of the form
    ''' starts with no data from the previous session.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs)
        isShow = True
        ' 关闭表单时清除数据
        gjNameCol.Clear()
        floorCol.Clear()
        gjQdDeList.Clear()
        gjqddeCol.Clear()
        gjDeList.Clear()
        gjdeCol.Clear()
        fbQdList.Clear()
        fbQdDeList.Clear()
        fbDeList.Clear()
        csQdList.Clear()
        csQdDelist.Clear()
        csDeList.Clear()
        zslist.Clear()
        zscol.Clear()
        mcdList.Clear()
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()
        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()
        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()
        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()
        swlResultCol.Clear()
        zdyQDUnionqdkResultCol.Clear()
        zdyQDUnionDekResultCol.Clear()
        zdyQDUnionCsqdResultcol.Clear()
        zdyQDUnionCsdeResultCol.Clear()
        swlQDResultCol.Clear()

    End Sub
    ''' <summary>
    ''' Recursively resets the back colour of every descendant to white. The node passed in keeps
    ''' its own colour, and a node with no children returns at once.
    ''' </summary>
    Private Sub SetColor(node As TreeNode)
        '设置树颜色 
        If node.Nodes.Count = 0 Then
            Exit Sub
        End If
        Dim iCount As Integer
        For iCount = 0 To node.Nodes.Count - 1 Step +1
            Dim node1 As TreeNode = node.Nodes(iCount)
            node1.BackColor = Color.White
            If node1.Nodes.Count <> 0 Then SetColor(node1)
        Next
    End Sub

    ''' <summary>
    ''' Walks depth-first and appends the text of each leaf node under pnode, in tree order, to
    ''' classname. Example: children A (leaf) and B, where B holds leaf C, give {"A","C"}. If pnode
    ''' has no children, classname is left as it was, and that can still be Nothing.
    ''' </summary>
    Private Sub AddClassName(pnode As TreeNode, ByRef classname As String())
        '获取namespace下面的所有class
        Dim iCount As Integer
        For iCount = 0 To pnode.Nodes.Count - 1 Step +1
            If pnode.Nodes(iCount).Nodes.Count = 0 Then
                If classname Is Nothing Then '1、是否第一次使用
                    ReDim classname(0)
                Else
                    '2、扩大数组的空间（但在扩大空间的数据的时候避免数组清除，加入preserve的参数)
                    ReDim Preserve classname(classname.Length)
                End If
                ' The new slot is always the last one, so names keep the order in which the leaves
                ' were visited.
                classname(classname.Length - 1) = pnode.Nodes(iCount).Text
            Else
                AddClassName(pnode.Nodes(iCount), classname)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A collapsed child is expanded together with all its descendants. An already expanded child
    ''' is recursed into, so collapsed nodes deeper down still open. The item passed in is not
    ''' itself expanded.
    ''' </summary>
    Private Sub TreeIsExpand(item As TreeListNode)
        If item.Nodes.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To item.Nodes.Count - 1
            If Not item.Nodes(i).Expanded Then
                item.Nodes(i).ExpandAll()
            Else
                TreeIsExpand(item.Nodes(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks every node in pre-order without recursion. The shared itemIdx array holds the current
    ''' child index for each depth, so it needs at least one slot per tree level. Collapsed branches
    ''' are still walked, but only an expanded node that has children raises the result to its Level
    ''' + 1. Example: an expanded root (level 0) with a collapsed child (level 1) that has its own
    ''' children returns 1. An empty list returns 0.
    ''' </summary>
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer '获取treelist最大层级
        Dim level As Integer = 0
        If data.Nodes.Count = 0 Then
            Return level
        End If
        Dim node As TreeListNode = data.Nodes(0)
        itemIdx(node.Level) = 0

        Do
            If node.Nodes.Count <> 0 Then
                If node.Expanded Then
                    If level <= node.Level Then
                        level = node.Level + 1
                    End If
                End If
            End If

            ' Descends to the first child and resets the index for that depth before the child's
            ' siblings are visited.
            If node.Nodes.Count > 0 Then
                node = node.Nodes(0)
                itemIdx(node.Level) = 0
            Else
                Dim parentNode As TreeListNode = node.ParentNode
                Do
                    ' At the top level the walk either moves to the next root or, after the last
                    ' root, returns the level found.
                    If node.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return level
                        Else
                            itemIdx(0) += 1
                            node = data.Nodes(itemIdx(0))
                            Exit Do
                        End If
                    End If

                    ' When the node is its parent's last child, the walk climbs one level and
                    ' tries again from there; otherwise it moves to the next sibling and resumes
                    ' descending.
                    If itemIdx(node.Level) = parentNode.Nodes.Count - 1 Then
                        node = parentNode
                        parentNode = node.ParentNode
                    Else
                        itemIdx(node.Level) += 1
                        node = parentNode.Nodes(itemIdx(node.Level))
                        Exit Do
                    End If
                Loop
            End If
        Loop
    End Function

    ''' <summary>
    ''' Always replaces tree with a new view, so a Nothing treelist yields an empty view instead of
    ''' the caller's old one. Each root becomes an item whose text is column 0. Every later column
    ''' becomes a subitem, with Nothing or DBNull written as "". Children are converted by
    ''' NodeTransTreeListViewItem.
    ''' </summary>
    Public Shared Sub TreeListTransTreeListView(treelist As TreeList, ByRef tree As TreeListView)
        '树状列表转换树状表头
        tree = New TreeListView()
        Dim item As TreeListViewItem
        Dim subItem As TreeListViewItem.TreeListViewSubItem
        tree.Items.SortOrder = SortOrder.None
        If treelist Is Nothing Then
            Exit Sub
        Else
            Dim i As Integer
            For i = 0 To treelist.Nodes.Count - 1 Step +1 '水平（单元）
                Dim tempNode As TreeListNode = treelist.Nodes(i)
                Dim tempStr1 As String = ""
                ' Column 0 is checked only for Nothing; a DBNull value is assigned directly.
                If tempNode.Item(0) Is Nothing Then
                    tempStr1 = ""
                Else
                    tempStr1 = tempNode.Item(0)
                End If
                item = New TreeListViewItem(tempStr1)
                If treelist.Columns.Count > 1 Then
                    Dim jCount As Integer
                    For jCount = 1 To treelist.Columns.Count - 1 Step +1 '楼层
                        If tempNode.Item(jCount) Is Nothing OrElse IsDBNull(tempNode.Item(jCount)) Then
                            item.SubItems.Add("")
                        Else
                            item.SubItems.Add(tempNode.Item(jCount))
                        End If
                    Next
                End If
                tree.Items.Add(item)
                Dim iCount As Integer '具体构件树
                For iCount = 0 To tempNode.Nodes.Count - 1 Step +1
                    NodeTransTreeListViewItem(tempNode.Nodes(iCount), item)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Converts one node and, recursively, its whole subtree under reitem. Exactly columns 1 to 8
    ''' are read as subitems whatever the source's column count, so the source list is expected to
    ''' have at least nine columns. Empty or DBNull cells become "".
    ''' </summary>
    Public Shared Sub NodeTransTreeListViewItem(node As TreeListNode, ByRef reitem As TreeListViewItem)
        Dim tempStr1 As String = ""
        If node.Item(0) Is Nothing Then
            tempStr1 = ""
        Else
            tempStr1 = node.Item(0)
        End If
        Dim item As TreeListViewItem = New TreeListViewItem(tempStr1)
        If node.Item(1) Is Nothing OrElse IsDBNull(node.Item(1)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(1))
        If node.Item(2) Is Nothing OrElse IsDBNull(node.Item(2)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(2))
        If node.Item(3) Is Nothing OrElse IsDBNull(node.Item(3)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(3))
        If node.Item(4) Is Nothing OrElse IsDBNull(node.Item(4)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(4))
        If node.Item(5) Is Nothing OrElse IsDBNull(node.Item(5)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(5))
        If node.Item(6) Is Nothing OrElse IsDBNull(node.Item(6)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(6))
        If node.Item(7) Is Nothing OrElse IsDBNull(node.Item(7)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(7))
        If node.Item(8) Is Nothing OrElse IsDBNull(node.Item(8)) Then item.SubItems.Add("") Else item.SubItems.Add(node.Item(8))

        ' The item is attached to its parent before its children are added, so the view's nesting
        ' mirrors the source tree.
        reitem.Items.Add(item)
        If node.Nodes.Count > 0 Then
            Dim iCount As Integer
            For iCount = 0 To node.Nodes.Count - 1 Step +1
                NodeTransTreeListViewItem(node.Nodes(iCount), item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picks the tree list from the selected tab: index 0 uses FloorTreeList and index 1 uses
    ''' tlCSQD_auto. Any other index does nothing. The depth from GetLevel and a fresh PrintDocument
    ''' go to ZdyhzReport, and the preview opens only when Init returns True.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect_auto(bn As Boolean)
        '报表里单位文本框背景色
        ' CreateOrSelectAuto得到的按钮参数为true
        '单位分类汇总表 
        Dim Doc As PrintDocument = New PrintDocument()
        Dim nlevel As Integer = 0

        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Dim zdyform As ReportCommonLib.ZdyhzReport = New ReportCommonLib.ZdyhzReport()
            If bn Then
                nlevel = GetLevel(FloorTreeList)
            Else
                nlevel = GetLevel(FloorTreeList)
            End If
            If zdyform.Init(FloorTreeList, Doc, nlevel, m_FbNamePrintText,
                            FloorTreeList.Columns, False, True, , ReportCommonLib.ReportBaseClass.ReportMode.DORLETORCheck, True) Then
                zdyform.PreviewPrint()
            End If
        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then '措施
            Dim zdyform As ReportCommonLib.ZdyhzReport = New ReportCommonLib.ZdyhzReport()
            If bn Then
                nlevel = GetLevel(tlCSQD_auto)
            Else
                nlevel = GetLevel(tlCSQD_auto)
            End If
            If zdyform.Init(tlCSQD_auto, Doc, nlevel, m_FbNamePrintText,
                            tlCSQD_auto.Columns, False, True, , ReportCommonLib.ReportBaseClass.ReportMode.DORLETORCheck, True) Then
                zdyform.PreviewPrint()
            End If
        End If
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Ids of zero or less are ignored. In a schedule view a dialog is shown, and every listed
    ''' result returns, so centring never happens there. In other views, any exception from
    ''' CenterInView, for example when the id no longer resolves to an element, is reported through
    ''' Prompt's deleted-component message.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(uiDoc As UIDocument, fid As Integer)
        If fid > 0 Then
            Dim id As New ElementId(fid)
            Dim ele As Element = uiDoc.Document.GetElement(id)  '通过Id获取构件        
            Dim view As Autodesk.Revit.DB.View = uiDoc.ActiveView
            If TypeOf (view) Is ViewSchedule Then
                Dim dialogue As New Autodesk.Revit.UI.TaskDialog(StringResources.StringTable.ol99ukmDA(18548))
                dialogue.MainInstruction = StringResources.StringTable.ol99ukmDA(19060)
                dialogue.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Ok
                dialogue.TitleAutoPrefix = False
                Select Case dialogue.Show()
                    Case TaskDialogResult.Yes, TaskDialogResult.No,
                        TaskDialogResult.Ok, TaskDialogResult.Cancel,
                        TaskDialogResult.Close
                        Return
                End Select
            End If
            Try
                RevitClass.CenterInView(uiDoc, ele, 5)
            Catch ex As Exception
                Dim mes As New Prompt
                mes.ShowComponentDeletedMessage()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drops the two cached view objects so the next RepaintData builds them again from the current
    ''' settings.
    ''' </summary>
    Public Sub InitData()
        zdyviewObj = Nothing
        gjviewObj = Nothing
    End Sub

    ''' <summary>
    ''' Reloads the selected category. If nothing is selected, the first root is selected and
    ''' loaded. A missing or empty tree leaves the display as it is.
    ''' </summary>
    Public Sub RepaintData()
        If tvFBName_auto IsNot Nothing AndAlso tvFBName_auto.Nodes.Count > 0 Then
            If tvFBName_auto.SelectedNode IsNot Nothing Then
                LoadGCLQDDE_auto(tvFBName_auto.SelectedNode, tvFBName_auto)
            Else
                tvFBName_auto.SelectedNode = tvFBName_auto.Nodes(0)
                LoadGCLQDDE_auto(tvFBName_auto.Nodes(0), tvFBName_auto)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hide comes before ShowDialog because WinForms refuses to show an already visible form
    ''' modally. Only a Yes result triggers the reset and reload.
    ''' </summary>
    Private Sub BtnSetFloor_Click(sender As Object, e As EventArgs) Handles BtnSetFloor.Click
        Dim setGuiZeForm As SetGuiZeForm
        setGuiZeForm = SetGuiZeForm.InitForm()
        setGuiZeForm.Hide()
        If setGuiZeForm.ShowDialog = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
    End Sub

    ''' <summary>
    ''' Empties only the list, norm and measure result groups; the custom summary groups are left
    ''' alone.
    ''' </summary>
    Private Sub ClearQdde()
        '单位分类清单
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()

        '措施钢筋
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()

        '措施+单位
        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()
        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()
    End Sub

    ''' <summary>
    ''' Empties the material summary group and its union collections.
    ''' </summary>
    Private Sub ClearZdy()
        '材料汇总表
        swlResultCol.Clear()
        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()
        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()
    End Sub

    ''' <summary>
    ''' Empties the list-based custom summary group, which is kept apart from the one in ClearZdy.
    ''' </summary>
    Private Sub ClearZdyQD()
        swlQDResultCol.Clear()
        zdyQDUnionqdkResultCol.Clear()
        zdyQDUnionDekResultCol.Clear()
        zdyQDUnionCsqdResultcol.Clear()
        zdyQDUnionCsdeResultCol.Clear()
    End Sub

    ''' <summary>
    ''' Clears the label and, if there are rows, sums resultColumnIndex for every node at nodeLevel,
    ''' grouped by the text in unitColumnIndex. Example: rows (A, 5.1234), (A, 2) and (B, 1) give A
    ''' = 7.1234 and B = 1. Each total is then shown rounded to 3 decimals, 7.123 here, between
    ''' fixed string-table pieces.
    ''' </summary>
    Private Sub ShowInfoInStatus(tl As TreeList, nodeLevel As Integer, unitColumnIndex As Integer, resultColumnIndex As Integer, ByRef tlStatus As ToolStripLabel)
        tlStatus.Text = ""

        If tl.Nodes.Count = 0 Then
            Return
        End If

        Dim dicUnitResult As New Dictionary(Of String, Double)()
        Dim sum As Double = 0
        For Each node As TreeListNode In tl.Nodes
            GetNodeResult(node, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)
        Next

        Dim strStatus As String = ""
        For Each item As KeyValuePair(Of String, Double) In dicUnitResult
            ' Math.Round to 3 places happens before the implicit conversion to text, so the label
            ' never shows more than three decimals.
            Dim strResult As String = Math.Round(item.Value, 3)
            strStatus = strStatus & StringResources.StringTable.ol99ukmDA(20070) & item.Key & StringResources.StringTable.ol99ukmDA(21850) & strResult & StringResources.StringTable.ol99ukmDA(21858)
        Next

        ' The six replacements run in a fixed order on the finished text, and only when at least
        ' one unit produced a total.
        If strStatus.Length > 0 Then
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(19976), StringResources.StringTable.ol99ukmDA(21864))
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(21874), StringResources.StringTable.ol99ukmDA(21882))
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(21892), StringResources.StringTable.ol99ukmDA(21864))
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(21900), StringResources.StringTable.ol99ukmDA(21882))
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(21906), StringResources.StringTable.ol99ukmDA(21912))
            strStatus = strStatus.Replace(StringResources.StringTable.ol99ukmDA(21920), StringResources.StringTable.ol99ukmDA(21926))
        End If

        tlStatus.Text = strStatus
    End Sub

    ''' <summary>
    ''' Descends from destNode until it reaches nodes at nodeLevel and totals only those. Nodes
    ''' below that level are never visited. If nodeLevel is above the starting node's level, nothing
    ''' is added.
    ''' </summary>
    Private Sub GetNodeResult(destNode As TreeListNode, nodeLevel As Integer, unitColumnIndex As Integer, resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If destNode.Level = nodeLevel Then
            GetNodeResult(destNode, unitColumnIndex, resultColumnIndex, dicUnitResult)
        Else
            If destNode.Nodes.Count > 0 Then
                For Each node As TreeListNode In destNode.Nodes
                    GetNodeResult(node, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' A row with a blank unit is skipped. Otherwise its result is added to that unit's running
    ''' total. The entry is removed and added again because Add rejects a key that already exists.
    ''' </summary>
    Private Sub GetNodeResult(destNode As TreeListNode, unitColumnIndex As Integer, resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If String.IsNullOrWhiteSpace(destNode.Item(unitColumnIndex)) Then
            Return
        End If
        Dim sum As Double = 0
        Dim strUnit As String = CStr(destNode.Item(unitColumnIndex))
        If dicUnitResult.ContainsKey(strUnit) Then
            '分组求和
            sum = dicUnitResult.Item(strUnit)
            sum += destNode.Item(resultColumnIndex)
            dicUnitResult.Remove(strUnit)
        Else
            sum = CDbl(destNode.Item(resultColumnIndex))
        End If
        dicUnitResult.Add(strUnit, sum)
    End Sub

    ''' <summary>
    ''' Same pattern as the floor-rule button: hide, show the settings modally, and reset and reload
    ''' only on Yes.
    ''' </summary>
    Private Sub btnDisplaySetting_Click(sender As Object, e As EventArgs) Handles btnDisplaySetting.Click
        Dim displayControlFrm As DisplayControlFrm
        displayControlFrm = DisplayControlFrm.InitForm()
        displayControlFrm.Hide()
        If displayControlFrm.ShowDialog = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
    End Sub
End Class
