' Shows check results in a tree grouped by failure reason, and lets the user double-click an
' element node to have Revit center that element in the view. A modeless form cannot call the
' Revit API directly, so the double-click stores the element id on the handler and raises an
' external event. Revit later calls Execute, which runs CenterInView inside a transaction.
' InitTreeView must run before any double-click, because it creates the handler and the event.
' Selecting a node shows its processing mode in the grid, and a batch dialog can write one of
' three fixed labels into the selected grid rows.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Public Class MisplacementForm
    Private m_Handler As MisEventHandler
    Private m_ExEvent As ExternalEvent
    Public lists As List(Of CheckResult)
    Public Sub InitTreeView(uidoc As UIDocument, list As List(Of CheckResult))
        Dim area As Drawing.Size = System.Windows.Forms.SystemInformation.WorkingArea.Size
        ' Puts the form 5 pixels in from the right edge of the working area, centred vertically;
        ' for example, a 1920x1040 area and a 400x600 form give (1515, 220).
        Me.Location = New System.Drawing.Point(area.Width - Me.Size.Width - 5, (area.Height - Me.Size.Height) / 2)

        m_Handler = New MisEventHandler()
        m_ExEvent = ExternalEvent.Create(m_Handler)
        ' The handler keeps the form and document so that Execute can reach them later, outside
        ' this call.
        m_Handler.m_Form = Me
        m_Handler.m_uidoc = uidoc
        lists = list
        Dim doc As Document = uidoc.Document
        For i As Integer = 0 To list.Count - 1
            ' Results with no element id are skipped completely, so they create no group node
            ' either.
            If list(i).ElemID Is Nothing Then Continue For
            Dim nodeExit As Boolean = False
            Dim node_1 As New TreeNode
            ' Reuses the top-level node whose text equals this failure reason, so results that
            ' share a reason fall under one group. Otherwise the new node is added, tagged with
            ' this result's processing mode.
            For Each node As TreeNode In TreeView1.Nodes
                If node.Text = list(i).FailReason Then
                    node_1 = node
                    nodeExit = True
                    Exit For
                End If
            Next
            If nodeExit = False Then
                node_1.Tag = list(i).ProcessingMode
                node_1.Text = list(i).FailReason
                TreeView1.Nodes.Add(node_1)
            End If
            Dim node_2 As New TreeNode
            ' An empty id gets a fixed label instead of an element lookup.
            If list(i).ElemID = "" Then
                node_2.Text = "模型线"
            Else
                Dim ele As Element = uidoc.Document.GetElement(New ElementId(CInt(list(i).ElemID)))
                ' Ids that no longer resolve are skipped after their group may already have been
                ' added, so a group can end up with no children.
                If ele Is Nothing OrElse ele.IsValidObject = False Then
                    Continue For
                End If
                node_2.Text = ele.Name & "(" & list(i).ElemID.ToString & ")"
            End If
            node_2.Tag = list(i).ProcessingMode
            ' The tooltip carries the id string, which the double-click handler reads back as an
            ' Integer.
            node_2.ToolTipText = list(i).ElemID.ToString
            node_1.Nodes.Add(node_2)
        Next
        ' Childless groups are greyed and unchecked. Selection moves to each non-empty group in
        ' turn, so the last one stays selected and AfterSelect shows its mode.
        For Each item As TreeNode In TreeView1.Nodes
            If item.Nodes Is Nothing Or item.Nodes.Count = 0 Then
                item.ForeColor = System.Drawing.Color.Gray
                item.Checked = False
            Else
                TreeView1.SelectedNode = item
            End If
        Next
        TreeView1.ExpandAll() '展开所有节点
    End Sub
    Private Sub TreeView1_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        If e.Node.Index = -1 Then Return
        Dim id As Integer
        ' Acts only on a leaf under a group whose tooltip is non-empty, so nodes with the fixed
        ' label (empty id) do nothing.
        If TreeView1.SelectedNode.Nodes.Count = 0 AndAlso TreeView1.SelectedNode.Parent IsNot Nothing AndAlso TreeView1.SelectedNode.ToolTipText IsNot Nothing AndAlso TreeView1.SelectedNode.ToolTipText <> "" Then '获取鼠标所选节点的值
            id = TreeView1.SelectedNode.ToolTipText
        Else
            Exit Sub
        End If
        m_Handler.m_SelectId = New ElementId(id)
        ' Raise only queues the request; Revit runs MisEventHandler.Execute when API calls are
        ' allowed.
        m_ExEvent.Raise()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim list As New List(Of DataGridViewRow)
        Me.Close()
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    Private Sub MisplacementForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        ' BeforeSelect clears the old node's colour and this sets the new one, so only the current
        ' node is highlighted.
        TreeView1.SelectedNode.BackColor = System.Drawing.Color.Gray
        If DataGridView1.Rows.Count <> 0 Then
            DataGridView1.Rows.Clear()
        End If
        LoadDataTogridControl(TreeView1.SelectedNode)
    End Sub
    ''' <summary>
    ''' Shows one row whose TS cell holds the node's Tag, which is the processing mode.
    ''' </summary>
    Private Sub LoadDataTogridControl(TreeNode As TreeNode)
        DataGridView1.Rows.Insert(0)
        DataGridView1.Rows(0).Cells("TS").Value = TreeNode.Tag
    End Sub

    Private Sub TreeView1_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        TreeView1.SelectedNode.BackColor = Nothing
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim lotCheckDGForm As New LotCheckDG
        Dim str As String() = New String() {"正常(不处理)", "删除", "检查后再布置"}
        For i = 0 To str.Length - 1
            lotCheckDGForm.ComboBox1.Items.Add(str(i))
        Next
        Dim gridRowCount As Integer
        gridRowCount = DataGridView1.RowCount
        ' At least two grid rows must be selected before the batch dialog opens.
        If DataGridView1.SelectedRows.Count <= 1 Then
            MsgBox("请选择多个构件", , "提示：")
            Exit Sub
        End If
        lotCheckDGForm.ShowDialog()

        ' OK, Yes and No map in order to the three labels, written into column 1 of each selected
        ' row; any other result changes nothing.
        If lotCheckDGForm.DialogResult = DialogResult.OK Then
            For i As Integer = 0 To gridRowCount - 1
                If DataGridView1.Rows(i).Selected Then '是否该行选中
                    DataGridView1.Rows(i).Cells(1).Value = "正常(不处理)"
                End If
            Next
        ElseIf lotCheckDGForm.DialogResult = DialogResult.Yes Then
            For i As Integer = 0 To gridRowCount - 1
                If DataGridView1.Rows(i).Selected Then '是否该行选中
                    DataGridView1.Rows(i).Cells(1).Value = "删除"
                End If
            Next
        ElseIf lotCheckDGForm.DialogResult = DialogResult.No Then
            For i As Integer = 0 To gridRowCount - 1
                If DataGridView1.Rows(i).Selected Then '是否该行选中
                    DataGridView1.Rows(i).Cells(1).Value = "检查后再布置"
                End If
            Next
        End If
    End Sub
End Class
Public Class MisEventHandler
    Implements IExternalEventHandler
    Public m_uidoc As UIDocument = Nothing
    Public m_Form As System.Windows.Forms.Form
    Public m_SelectId As ElementId
    Public m_DeleteIds As New List(Of ElementId)
    Public select_Node As String
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        ' Finally commits the transaction on success, on the early Exit Sub and after a swallowed
        ' exception.
        Dim tran As New Transaction(doc, "cs")
        tran.Start()
        Try
            Dim elem As Element = doc.GetElement(m_SelectId)
            If elem Is Nothing Then Exit Sub
            GeometryClass.CenterInView(m_uidoc, elem, 5)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
