Imports Autodesk.Revit.DB

Namespace NewUserControlProjectLorleRel
''' <summary>
''' Written for this build from its caller (MainForm's 未分类构件 button): the list of this project's unclassified
''' component types. The user picks rows, a group and a class of the classification tree, and 应用 moves them out of the
''' unclassified id list into the group's collection of the classified data (keyed by id and file name, as MainForm
''' keys them), which MainForm shows and writes to the model on its next refresh.
''' </summary>
Public Class NoDataListForm
    Private m_doc As Document
    Private m_DataList As Collection
    Private m_NoDataListId As List(Of ElementId)
    Private m_TypeRules As Collection
    Private m_Tree As TreeView
    Private funName As String = ""
    Private docName As String = ""

    Public Sub init(doc As Document, DataList As Collection, NoDataListId As List(Of ElementId), TypeRules As Collection, tree As TreeView, fun As String)
        m_doc = doc
        m_DataList = DataList
        m_NoDataListId = NoDataListId
        m_TypeRules = TypeRules
        m_Tree = tree
        funName = fun
        Dim docArr() As String = doc.PathName.Split("\")
        docName = docArr(docArr.Count - 1)
        ComboBox1.Items.Clear()
        For Each root As TreeNode In tree.Nodes
            For Each group As TreeNode In root.Nodes
                ComboBox1.Items.Add(group.Text)
            Next
        Next
        LoadList()
    End Sub

    ''' <summary>The unclassified types still in the list.</summary>
    Private Sub LoadList()
        DataGridView1.Rows.Clear()
        Dim list As IList(Of Element) = GetRevitData.getAllData(m_doc, m_NoDataListId, funName)
        If list Is Nothing Then Return
        For Each elem As Element In list
            Dim eInfo As ElemInfo = DataGeting.GetElemInfo(m_doc, m_TypeRules, elem.Id, "")
            DataGridView1.Rows.Add(elem.Id.IntegerValue.ToString, eInfo.Name, eInfo.FamilyName, eInfo.Description)
        Next
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox2.Items.Clear()
        For Each root As TreeNode In m_Tree.Nodes
            For Each group As TreeNode In root.Nodes
                If group.Text = ComboBox1.SelectedItem.ToString Then
                    For Each cls As TreeNode In group.Nodes
                        ComboBox2.Items.Add(cls.Text)
                    Next
                End If
            Next
        Next
    End Sub

    '应用
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox1.SelectedItem Is Nothing OrElse ComboBox2.SelectedItem Is Nothing Then
            MsgBox("请选择构件类型和算量类型。", vbOKOnly, "提示")
            Return
        End If
        Dim group As String = ComboBox1.SelectedItem.ToString
        Dim className As String = ComboBox2.SelectedItem.ToString
        If m_DataList.Contains(group) = False Then Return
        For Each row As DataGridViewRow In DataGridView1.SelectedRows
            Dim ElemId As New ElementId(CInt(row.Cells(0).Value))
            If m_NoDataListId.Contains(ElemId) = False Then Continue For
            m_NoDataListId.Remove(ElemId)
            Dim eInfo As ElemInfo = DataGeting.GetElemInfo(m_doc, m_TypeRules, ElemId, className)
            If CType(m_DataList(group), Collection).Contains(ElemId.ToString & docName) = False Then
                CType(m_DataList(group), Collection).Add(eInfo, ElemId.ToString & docName)
            End If
        Next
        LoadList()
    End Sub

    '关闭
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
