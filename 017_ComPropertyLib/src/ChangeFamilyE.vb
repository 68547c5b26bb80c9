' Drives a DevExpress form that previews and applies bulk renames to the Revit elements held in
' list, which are cast to families. Button1_Click only fills the grid's ChangeName column with a
' preview built from a prefix, a suffix and find/replace text. Button2_Click renames the matching
' elements in the document, then rebuilds the grid from their new names grouped by family
' category. Both walk only the rows whose XZ box is ticked, and the tree-list helpers keep parent
' and child check states consistent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class ChangeFamilyE
    Public m_activeDoc As Document = Nothing
    ''' <summary>
    ''' The caller must fill this before btn2 is clicked; Button2_Click reads names from it and
    ''' casts each entry to Family, so it should hold Family elements only.
    ''' </summary>
    Public list As List(Of Element) = Nothing
    Public ints() As Integer = Nothing
    Private Sub ChangeE_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Try
            Dim rowcount As Integer = GridView1.RowCount
            ' The loop runs to RowCount inclusive, and the Nothing check below skips any index
            ' with no data row behind it.
            For k = 0 To rowcount
                If GridView1.GetDataRow(k) Is Nothing Then
                    Continue For
                End If
                ' XZ is a Boolean column, whose text form is "False" for unticked rows.
                If GridView1.GetDataRow(k).Item("XZ").ToString = "False" Then
                    Continue For
                End If
                ' Find/replace applies only when the find text is non-empty and present. For
                ' example, prefix "A-", suffix "-B", find "X", replace "Y" and name "WallX1" give
                ' "A-WallY1-B"; with find text absent, the name just gets the prefix and suffix.
                If InStr(GridView1.GetDataRow(k).Item("ElemName").ToString, txt3.Text) > 0 And Len(txt3.Text) > 0 Then
                    Dim ElemName As String = txt1.Text + GridView1.GetDataRow(k).Item("ElemName").ToString.Replace(txt3.Text, txt4.Text) + txt2.Text
                    Me.GridView1.SetRowCellValue(k, "ChangeName", ElemName)
                Else
                    Dim ElemName As String = txt1.Text + GridView1.GetDataRow(k).Item("ElemName").ToString + txt2.Text
                    Me.GridView1.SetRowCellValue(k, "ChangeName", ElemName)
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 递归选择子节点
    ''' </summary>
    ''' <param name="node">父节点</param>
    ''' <param name="check"></param>
    ''' <remarks></remarks>
    Private Sub SetCheckedChildNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        ' This works depth-first, so the whole subtree ends with the same state.
        For i As Integer = 0 To node.Nodes.Count - 1
            node.Nodes(i).CheckState = check
            SetCheckedChildNodes(node.Nodes(i), check)
        Next
    End Sub
    ''' <summary>
    ''' 递归选择父节点
    ''' </summary>
    ''' <param name="node">子节点</param>
    ''' <param name="check"></param>
    ''' <remarks></remarks>
    Private Sub SetCheckedParentNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        If Not node.ParentNode Is Nothing Then
            Dim b As Boolean = False
            Dim cs As CheckState
            ' The scan stops at the first sibling whose state differs from check, and b then marks
            ' the parent as mixed.
            For i As Integer = 0 To node.ParentNode.Nodes.Count - 1
                cs = node.ParentNode.Nodes(i).CheckState
                If Not check.Equals(cs) Then
                    b = Not (b)
                    Exit For
                End If
            Next
            ' For example, with siblings Checked, Unchecked and check = Checked, the parent
            ' becomes Indeterminate; with all siblings Checked it becomes Checked.
            node.ParentNode.CheckState = IIf(b, CheckState.Indeterminate, check)
            ' The recursion passes the original check, not the parent's new state, so an
            ' Indeterminate parent makes every ancestor above it Indeterminate too.
            SetCheckedParentNodes(node.ParentNode, check)
        End If
    End Sub

    Private Sub TreeList1_AfterCheckNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs)
        ' The new state is pushed down the subtree, then each ancestor is recomputed from its
        ' children.
        Call SetCheckedChildNodes(e.Node, e.Node.CheckState)
        Call SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        ' This holds a snapshot of the current names, indexed like list, and entries are updated
        ' as elements are renamed so that later row matching sees the new names.
        Dim ElemName(list.Count) As String
        For kk = 0 To list.Count - 1
            Dim ele As Element = list.Item(kk)
            ElemName(kk) = ele.Name
        Next
        Dim rowcount As Integer = GridView1.RowCount
        For k = 0 To rowcount
            If GridView1.GetDataRow(k) Is Nothing Then
                Continue For
            End If
            If GridView1.GetDataRow(k).Item("XZ").ToString = "False" Then
                Continue For
            End If
            ' Every element whose name equals the row's ElemName is renamed, not just the first.
            For kk = 0 To list.Count - 1
                If GridView1.GetDataRow(k).Item("ElemName").ToString = ElemName(kk) Then
                    Dim ele As Element = list.Item(kk)
                    If Not ele Is Nothing AndAlso ele.IsValidObject Then
                        ' When a prefix or suffix is given, the name is rebuilt the same way as in
                        ' the Button1_Click preview.
                        If Len(txt1.Text) > 0 Or Len(txt2.Text) > 0 Then
                            If InStr(ele.Name, txt3.Text) > 0 And Len(txt3.Text) > 0 Then
                                ElemName(kk) = txt1.Text + ele.Name.Replace(txt3.Text, txt4.Text) + txt2.Text
                                ' Setting Name modifies the Revit document, which the Revit API
                                ' permits only inside an active transaction.
                                ele.Name = ElemName(kk)
                            Else
                                ElemName(kk) = txt1.Text + ele.Name + txt2.Text
                                ele.Name = ElemName(kk)
                            End If
                        Else
                            ' Because And binds tighter than Or and both prefix and suffix are
                            ' empty here, this reduces to "the find text is non-empty and occurs
                            ' in the name". Otherwise the user-edited ChangeName cell is used, and
                            ' an empty cell leaves the element unchanged.
                            If InStr(ele.Name, txt3.Text) > 0 And Len(txt3.Text) > 0 Or Len(txt1.Text) > 0 Or Len(txt2.Text) > 0 Then
                                ElemName(kk) = ele.Name.Replace(txt3.Text, txt4.Text)
                                ele.Name = ElemName(kk)
                            Else
                                If GridView1.GetDataRow(k).Item("ChangeName").ToString = "" Then
                                    Continue For
                                Else
                                    ElemName(kk) = GridView1.GetDataRow(k).Item("ChangeName").ToString
                                    ele.Name = ElemName(kk)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        Next
        ' Names are grouped by family category. st spans all categories, so a name already seen is
        ' not added again under an existing key, though a new key always takes its first name.
        Dim dict As New Dictionary(Of String, List(Of String))
        Dim st As New List(Of String)
        For i As Integer = 0 To list.Count - 1
            Dim el As Element = list(i)
            If dict.ContainsKey(CType(el, Family).FamilyCategory.Name) Then
                If Not st.Contains(el.Name) Then
                    dict(CType(el, Family).FamilyCategory.Name).Add(el.Name)
                    st.Add(el.Name)
                End If
            Else
                st.Add(el.Name)
                Dim ls As New List(Of String)
                ls.Add(el.Name)
                dict.Add(CType(el, Family).FamilyCategory.Name, ls)
            End If
        Next
        Me.GridControl1.DataSource = Nothing
        Dim Data As New DataTable()
        Data.Columns.Add("XZ").DataType = GetType(Boolean)
        Data.Columns.Add("ElemName")
        Data.Columns.Add("ChangeName")
        Data.Columns.Add("FamilyName")
        For Each kvp As KeyValuePair(Of String, List(Of String)) In dict
            For i As Integer = 0 To kvp.Value.Count - 1
                Dim row As DataRow = Data.NewRow()
                ' The string is converted to the Boolean column type, so every rebuilt row starts
                ' ticked with an empty ChangeName.
                row("XZ") = "True"
                row("ElemName") = kvp.Value(i)
                row("ChangeName") = ""
                row("FamilyName") = kvp.Key
                Data.Rows.Add(row)
            Next
        Next
        Me.GridControl1.DataSource = Data
    End Sub
    ''' <summary>
    ''' Returns an existing type of the same class, category and family name whose name is newName;
    ''' otherwise it duplicates type under newName, which adds a type to the document.
    ''' </summary>
    Public Function ElementTypeDuplicate(m_activeDoc As Document, ByVal type As Autodesk.Revit.DB.ElementType, ByVal newName As String) As Autodesk.Revit.DB.ElementType

        Dim elements As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(type.[GetType]()).OfCategoryId(type.Category.Id).ToElements()
        For Each e As Element In elements
            If newName = e.Name Then
                Dim similarType As Autodesk.Revit.DB.ElementType = DirectCast(e, Autodesk.Revit.DB.ElementType)
                If type.FamilyName = similarType.FamilyName Then
                    Return e
                End If
            End If
        Next
        Dim newType As Autodesk.Revit.DB.ElementType = type.Duplicate(newName)
        Return newType
    End Function
    Private Sub trl_BeforeCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CheckNodeEventArgs)
        ' The state toggles only between Checked and Unchecked, so clicking an Indeterminate node
        ' checks it.
        e.State = IIf(e.PrevState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click

    End Sub

    Private Sub RepositoryItemCheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.CheckedChanged

    End Sub
End Class
