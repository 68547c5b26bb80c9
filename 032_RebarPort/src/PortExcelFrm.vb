' Shows a checkable tree of report items read from config\ProductConfig.xml under the calculation
' document's system path, with each "diameter" element as a top-level node and its "parameter"
' elements as children. The caller calls Init before the form loads so the area-select and
' Revit-report filters are set when Load builds the tree. Check changes are passed to TreeTool for
' child and parent nodes. OK gathers the checked child nodes into listNode and closes with
' DialogResult.OK only when at least one is checked.
Imports BaseControlLib.ControlHelper
Imports BaseControlLib.MessageHelper
Imports DevExpress.XtraTreeList.Nodes
Imports ProjectXmlAndImge
Imports RebarEngine
Imports System.Xml

Public Class PortExcelFrm
    ''' <summary>
    ''' Rebuilt on every OK click, so the caller should read it only after the dialog returns
    ''' DialogResult.OK.
    ''' </summary>
    Public listNode As List(Of TreeListNode) = New List(Of TreeListNode)
    ''' <summary>
    ''' 是否区域选
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsAreaSelect As Boolean = False
    Private isRevitReport As Boolean = False
    ''' <summary>
    ''' LoadReportItem reads both flags during Load, so setting them after the form is shown has no
    ''' effect on the tree.
    ''' </summary>
    Public Sub Init(ByVal isAreaSelect As Boolean, ByVal isRevitReport As Boolean)
        Me.m_IsAreaSelect = isAreaSelect
        Me.isRevitReport = isRevitReport
    End Sub
    Private Sub PortExcelFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadReportItem()
    End Sub

    Private Sub LoadReportItem()
        TreeList_ReportItem.ClearNodes()
        '读取指定配置文件，并加载XML到内存
        Dim docConfig As New docConfigLib
        'Revit配置文件路径
        Dim barConfigPath As String = PubModule.CalDoc.SysPath & "config\ProductConfig.xml"
        Dim xmlFile As XmlDocument = docConfig.loadXml(barConfigPath)
        ' A failed load leaves the tree empty, with no message to the user.
        If xmlFile Is Nothing Then
            Return
        End If

        '遍历加载母节点   
        Dim xnList As XmlNodeList = xmlFile.GetElementsByTagName("diameter")
        For Each xn As XmlElement In xnList
            Dim checked As String = xn.GetAttribute("name")

            '如果开启了区域选择
            If m_IsAreaSelect AndAlso Not GetBoolAttribute(xn, "AreaSelect") Then
                Continue For
            End If
            Dim treeList_ReportItemNode As TreeListNode = TreeList_ReportItem.Nodes.Add(New Object() {checked})
            '遍历加载每个节点的子节点
            Dim xnList_Leaf As XmlNodeList = xn.GetElementsByTagName("parameter")
            For Each leaf As XmlElement In xnList_Leaf
                Dim name As String = leaf.GetAttribute("name")
                '如果是导出Revit导出表格 根据 isRevitReport 进行筛选是否需要加载
                If Me.isRevitReport AndAlso Not GetBoolAttribute(leaf, "isRevitReport") Then
                    Continue For
                End If
                Dim childNode As TreeListNode = treeList_ReportItemNode.Nodes.Add(New Object() {name})
                ' A leaf is pre-checked unless its check attribute is "false", so leaves without
                ' the attribute start checked.
                If GetBoolAttribute(leaf, "check") Then
                    childNode.Checked = True
                End If
            Next

        Next
        '默认展开所有节点
        TreeList_ReportItem.ExpandAll()
    End Sub

    ''' <summary>
    ''' Missing, empty or whitespace text gives True, and only a case-insensitive "false" gives
    ''' False. For example, "False" gives False, but "0" or "no" gives True.
    ''' </summary>
    Private Function GetBoolAttribute(node As XmlElement, columnName As String) As Boolean
        Dim AreaSelect As String = node.GetAttribute(columnName)
        If String.IsNullOrWhiteSpace(AreaSelect) Then
            Return True
        End If

        If AreaSelect.ToLower().Equals("false") Then
            Return False
        End If
        Return True
    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles Button_Ok.Click
        ' Only second-level nodes are read, so a checked diameter node with no checked children
        ' adds nothing.
        listNode = New List(Of TreeListNode)
        For i As Integer = 0 To TreeList_ReportItem.Nodes.Count - 1
            If TreeList_ReportItem.Nodes.Item(i).Nodes.Count > 0 Then
                For j As Integer = 0 To TreeList_ReportItem.Nodes.Item(i).Nodes.Count - 1
                    If TreeList_ReportItem.Nodes.Item(i).Nodes.Item(j).Checked = True Then
                        listNode.Add(TreeList_ReportItem.Nodes.Item(i).Nodes.Item(j))
                    End If
                Next
            End If
        Next
        ' The dialog stays open on an empty selection, so the user can fix it or cancel.
        If listNode.Count = 0 Then
            MessageBoxEx.ShowMessageBox("请选择一个节点", "提醒", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return
        End If

        DialogResult = DialogResult.OK
    End Sub

    Private Sub tvclass_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        CheckNode(e.Node, e.Node.Checked)
    End Sub

    Private Sub CheckNode(ByVal Node As System.Windows.Forms.TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes.Item(i).Checked = state
            Dim ChildNode As System.Windows.Forms.TreeNode = Node.Nodes.Item(i)
            If ChildNode.Nodes.Count > 0 Then CheckNode(ChildNode, ChildNode.Checked)
        Next
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList_ReportItem.AfterCheckNode
        ' The node's new state goes down to its children first and then up to its parents, so a
        ' parent can follow a partial selection.
        TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SelectAll.Click
        '勾选所有
        For i As Integer = 0 To TreeList_ReportItem.Nodes.Count - 1
            ' Each root is checked directly and then passed to TreeTool for its children and
            ' parents, the same way AfterCheckNode handles a user click.
            TreeList_ReportItem.Nodes.Item(i).Checked = True
            TreeTool.SetCheckedChildNodes(TreeList_ReportItem.Nodes.Item(i), TreeList_ReportItem.Nodes.Item(i).CheckState)
            TreeTool.SetCheckedParentNodes(TreeList_ReportItem.Nodes.Item(i), TreeList_ReportItem.Nodes.Item(i).CheckState)
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ClearAll.Click
        '清除所有勾选
        For i As Integer = 0 To TreeList_ReportItem.Nodes.Count - 1
            ' Works like select all but with False, so every leaf ends unchecked and OK would then
            ' show the reminder.
            TreeList_ReportItem.Nodes.Item(i).Checked = False
            TreeTool.SetCheckedChildNodes(TreeList_ReportItem.Nodes.Item(i), TreeList_ReportItem.Nodes.Item(i).CheckState)
            TreeTool.SetCheckedParentNodes(TreeList_ReportItem.Nodes.Item(i), TreeList_ReportItem.Nodes.Item(i).CheckState)
        Next
    End Sub
End Class
