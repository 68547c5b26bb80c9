' Shows a checkable tree of plan view names, grouped by drawing type, so the user can pick several
' drawings for one floor table run. The load handler builds the tree from the document's floor
' levels. The confirm button sends the checked view items back to the owning FloorTableCreateForm
' and fires that form's single-pick button. The check handlers keep parent and child check boxes
' in step.
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System.Linq
Imports ComponentFunctionLib
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Public Class FloorTableMultiCreateForm
    ''' <summary>
    ''' 文档
    ''' </summary>
    Dim _doc As Document
    ''' <summary>
    ''' The form that opened this one; it receives the selection and runs its own pick action.
    ''' </summary>
    Dim _owner As FloorTableCreateForm
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Sub New(owner As FloorTableCreateForm)
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Only this constructor sets _doc, so the parameterless one leaves it Nothing.
        _doc = owner._doc
        _owner = owner
        ' 在 InitializeComponent() 调用之后添加任何初始化。    
    End Sub
    Private Sub FloorTableMultiCreateForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        treeDrawingView.DataSource = GetDrawingNameList()
        treeDrawingView.ExpandAll()
        ' Everything starts checked, so confirming right away selects every listed view.
        treeDrawingView.CheckAll()

    End Sub
    ''' <summary>
    ''' 获取图纸视图名称列表
    ''' </summary>
    ''' <returns></returns>
    Private Function GetDrawingNameList() As List(Of TreeNodeItem)
        Dim list As New List(Of TreeNodeItem)
        ' The root gets parent -1, and the three category items are numbered 1 to 3 so each view
        ' item can name one of them as its parent.
        list.Add(New TreeNodeItem(0, -1, "全部", 0))
        list.Add(New TreeNodeItem(1, 0, "柱墙图", 0))
        list.Add(New TreeNodeItem(2, 0, "梁图", 0))
        list.Add(New TreeNodeItem(3, 0, "板图", 0))
        '楼层标高
        Dim levels As List(Of Level) = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(_doc)
        ' Levels are sorted by ascending elevation, so lower floors' views get lower numbers.
        levels = levels.OrderBy(Function(f) f.Elevation).ToList
        Dim counter As Integer
        If _doc IsNot Nothing Then
            ' Only ViewPlan elements are collected, and from the document in PubModule rather than
            ' _doc.
            Dim viewlist = New Autodesk.Revit.DB.FilteredElementCollector(FuncIxreVik.PubModule.doc).OfClass(GetType(ViewPlan))
            ' View numbering continues after the fixed items. For example, a first level with all
            ' three views gives 4, 5 and 6; if a second level repeats the column-wall view name,
            ' that name is skipped and its next new view gets 7.
            counter = 3
            For Each level As Level In levels
                Dim sType1 As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(level, "柱墙图", _doc)
                Dim sType2 As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(level, "梁图", _doc)
                Dim sType3 As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(level, "板图", _doc)
                Dim ssType1 As String = sType1
                Dim ssType2 As String = sType2
                Dim ssType3 As String = sType3
                Dim v = viewlist.FirstOrDefault(Function(f) f.Name.Equals(ssType1))
                ' A name is added only if it is not empty, no item in the list has that text
                ' (category labels included), and a plan view with exactly that name exists.
                If Not String.IsNullOrEmpty(sType1) AndAlso Not list.Exists(Function(l) l.Text.Equals(ssType1)) AndAlso v IsNot Nothing Then
                    counter = counter + 1
                    list.Add(New TreeNodeItem(counter, 1, sType1, 0))
                End If
                Dim v2 = viewlist.FirstOrDefault(Function(f) f.Name.Equals(ssType2))
                If Not String.IsNullOrEmpty(sType2) AndAlso Not list.Exists(Function(l) l.Text.Equals(ssType2)) AndAlso v2 IsNot Nothing Then
                    counter = counter + 1
                    list.Add(New TreeNodeItem(counter, 2, sType2, 0))
                End If
                Dim v3 = viewlist.FirstOrDefault(Function(f) f.Name.Equals(ssType3))
                If Not String.IsNullOrEmpty(sType3) AndAlso Not list.Exists(Function(l) l.Text.Equals(ssType3)) AndAlso v3 IsNot Nothing Then
                    counter = counter + 1
                    list.Add(New TreeNodeItem(counter, 3, sType3, 0))
                End If
            Next
        End If

        Return list
    End Function
    Private Sub btnPickPoint_Click(sender As Object, e As EventArgs) Handles btnPickPoint.Click
        Dim list As New List(Of TreeNodeItem)
        Dim Nodes = treeDrawingView.GetAllCheckedNodes()
        For Each node As TreeListNode In Nodes
            ' Level 0 is the root and level 1 the categories, so only view items are collected.
            If node.Level > 1 Then
                Dim item As TreeNodeItem = treeDrawingView.GetDataRecordByNode(node)
                list.Add(item)
            End If

        Next
        If list.Count = 0 Then
            MessageBox.Show("请选择需要生成层高表的图纸", "提示")
            Exit Sub
        End If
        ' These are set before PerformClick so the owner's click handler can read the
        ' multi-selection.
        _owner.IsMulty = True
        _owner.ListDrawingItem = list
        _owner.btnPickSingle.PerformClick()
        Me.Close()
    End Sub
    Private Sub btnCancle_Click(sender As Object, e As EventArgs) Handles btnCancle.Click
        Me.Close()
    End Sub

    Private Sub treeDrawingView_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles treeDrawingView.AfterCheckNode
        '同时选中或取消父节点和子节点
        SetParentNodeChecked(e.Node)
        ' The parent is updated first; the node's own state then sets all of its children.
        SetChildNodeChecked(e.Node)
    End Sub

    Private Sub SetChildNodeChecked(node As TreeListNode)
        If node.Checked Then
            node.CheckAll()
        Else
            node.UncheckAll()
        End If
    End Sub
    ''' <summary>
    ''' 根据子节点的选中状态自动设置父节点的选中状态
    ''' </summary>
    ''' <param name="node">当前选中的节点</param>
    ''' <remarks></remarks>
    Private Sub SetParentNodeChecked(node As TreeListNode)
        Dim state As CheckState
        ' Walks upward recursively, so a change reaches the root.
        state = node.CheckState
        '设置父节点的状态
        If node.ParentNode IsNot Nothing Then
            If state = CheckState.Checked Then
                '只要有一个子节点没有选中，则将父节点的状态设置为不确定
                If node.ParentNode.Nodes.Any(Function(n) n.Checked = False) Then
                    node.ParentNode.CheckState = CheckState.Indeterminate
                Else
                    node.ParentNode.CheckState = CheckState.Checked
                End If
            ElseIf state = CheckState.Unchecked Then
                '只要有一个子节点选中，则将父节点的状态设置为不确定
                If node.ParentNode.Nodes.Any(Function(n) n.Checked) Then
                    node.ParentNode.CheckState = CheckState.Indeterminate
                Else
                    node.ParentNode.CheckState = CheckState.Unchecked
                End If
            Else
                ' An indeterminate node makes its parent indeterminate without checking the
                ' siblings.
                node.ParentNode.CheckState = CheckState.Indeterminate
            End If
            SetParentNodeChecked(node.ParentNode)
        End If
    End Sub
End Class
