' A Revit dialog that builds new names for checked grid rows and hands model work to an external
' event. On load it creates a ChengeEex handler, gives it a reference back to this form, and wraps
' it in an ExternalEvent. Each action button sets the handler's funName and raises the event, so
' the Revit work runs later, when Revit calls the handler, rather than inside the click.
' Tree-check helpers keep parent and child checkboxes consistent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ChangeE
    Public m_activeDoc As Document = Nothing
    Public list As List(Of Element) = Nothing
    Public ints() As Integer = Nothing
    Dim m_select As ChengeEex
    Dim m_Ex1Event As ExternalEvent
    Private Sub ChangeE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_select = New ChengeEex
        m_select.ce = Me
        ' The event must be created here, before any button raises it.
        m_Ex1Event = ExternalEvent.Create(m_select)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Try
            ' Any index that yields no data row is skipped by the next check.
            For i As Integer = 0 To Me.GridView1.RowCount
                If Me.GridView1.GetDataRow(i) Is Nothing Then Continue For
                ' Only rows whose XZ text is exactly "False" are skipped.
                If Me.GridView1.GetDataRow(i)("XZ").ToString = "False" Then Continue For
                ' The find text must be non-empty to take this branch. For example, ElemName
                ' "Wall-A" with find "A", replace "B", prefix "P_" and suffix "_S" gives
                ' "P_Wall-B_S"; Replace changes every match.
                If InStr(Me.GridView1.GetDataRow(i)("ElemName").ToString, txt3.Text) > 0 And Len(txt3.Text) > 0 Then
                    Dim value = txt1.Text & Me.GridView1.GetDataRow(i)("ElemName").ToString.Replace(txt3.Text, txt4.Text) & txt2.Text
                    Me.GridView1.SetRowCellValue(i, "ChangeName", value)
                Else
                    ' With no match, or empty find text, only the prefix and suffix are added.
                    Dim value = txt1.Text & Me.GridView1.GetDataRow(i)("ElemName").ToString & txt2.Text
                    Me.GridView1.SetRowCellValue(i, "ChangeName", value)
                End If


            Next
        Catch ex As Exception

        End Try

    End Sub


    Private Sub SetCheckedChildNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        For i As Integer = 0 To node.Nodes.Count - 1
            node.Nodes(i).CheckState = check
            SetCheckedChildNodes(node.Nodes(i), check)
        Next
    End Sub

    Private Sub SetCheckedParentNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        If (Not (node.ParentNode) Is Nothing) Then
            Dim b As Boolean = False
            Dim state As CheckState
            For i As Integer = 0 To node.ParentNode.Nodes.Count - 1
                state = node.ParentNode.Nodes(i).CheckState
                If (Not check.Equals(state)) Then
                    b = Not b
                    Exit For
                End If
            Next
            ' The parent becomes Indeterminate as soon as one sibling differs from check;
            ' otherwise it takes check. The call then recurses upward.
            node.ParentNode.CheckState = CType(IIf(b, CheckState.Indeterminate, check), CheckState)
            SetCheckedParentNodes(node.ParentNode, check)
        End If
    End Sub

    Private Sub TreeList1_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs)

        SetCheckedChildNodes(e.Node, e.Node.CheckState)
        SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        ' funName tells the handler which action to run; Raise only queues the request.
        m_select.funName = "ChangeName"
        m_Ex1Event.Raise()
    End Sub
    ''' <summary>          
    ''' 类型副本
    ''' </summary>          
    ''' <param name="m_activeDoc">当前文档(doc)</param>          
    ''' <param name="type">需复制的类型</param>          
    ''' <param name="newName">副本类型名</param>          
    ''' <returns></returns>  
    Public Function ElementTypeDuplicate(ByVal m_activeDoc As Document, ByVal type As ElementType, ByVal newName As String) As ElementType
        ' Gathers elements of the same runtime class and category as type.
        Dim ElementTypes As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(type.[GetType]).OfCategoryId(type.Category.Id).ToElements
        For Each elementType1 As Element In ElementTypes
            If newName = elementType1.Name Then
                Dim ttt As ElementType = elementType1
                ' A same-name type is reused only if it is in the same family; otherwise a new
                ' copy is made.
                If type.FamilyName = ttt.FamilyName Then
                    Return elementType1
                End If
            End If
        Next
        Dim newType As ElementType = type.Duplicate(newName)
        Return newType
    End Function

    Private Sub trl_BeforeCheckNode(sender As Object, e As DevExpress.XtraTreeList.CheckNodeEventArgs)
        ' A click toggles between Checked and Unchecked, so a user can never set Indeterminate
        ' directly.
        e.State = CType(IIf(e.PrevState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked), CheckState)
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        m_select.funName = "ReSel"
        m_Ex1Event.Raise()
    End Sub

    Private Sub RepositoryItemCheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.CheckedChanged

    End Sub
End Class
