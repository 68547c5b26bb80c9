' Windows form that batch-renames Revit element types listed in a DevExpress grid. Both buttons
' build names from the same text boxes: txt1 is a prefix, txt2 a suffix, txt3 the text to find and
' txt4 its replacement, and they act only on rows whose XZ box is ticked. btn1 only previews names
' into the ChangeName column; btn2 writes names onto the elements in list and then rebuilds the
' grid from list, grouped by family name. The tree-list helpers keep parent and child check boxes
' consistent with each other.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.Data.SqlClient
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors


Public Class ChangeE
    Public m_activeDoc As Document = Nothing
    ''' <summary>
    ''' Elements to rename; Button2_Click reads its Count directly, so it must be assigned before
    ''' btn2 is pressed, and its items are cast to ElementType and read through their family-name
    ''' parameter.
    ''' </summary>
    Public list As List(Of Element) = Nothing
    Public ints() As Integer = Nothing
    Private Sub ChangeE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn1.Click
        Try
            Dim countrows As Integer = GridView1.RowCount
            ' The loop runs one index past the last row; the Nothing check below skips any handle
            ' that has no DataRow.
            For i As Integer = 0 To countrows
                If GridView1.GetDataRow(i) Is Nothing Then
                    Continue For
                End If
                If GridView1.GetDataRow(i)("XZ").ToString() = "False" Then
                    Continue For
                End If
                ' Example: ElemName "Wall 200", txt3 "200", txt4 "250", txt1 "A-", txt2 "" gives
                ' "A-Wall 250"; if txt3 is empty or not found, the result is "A-Wall 200". Only
                ' the grid cell changes here, not the model.
                If InStr(GridView1.GetDataRow(i)("ElemName").ToString(), txt3.Text) > 0 And Len(txt3.Text) > 0 Then
                    Dim thename = txt1.Text + GridView1.GetDataRow(i)("ElemName").ToString().Replace(txt3.Text, txt4.Text) + txt2.Text
                    GridView1.SetRowCellValue(i, "ChangeName", thename)
                Else
                    Dim thename = txt1.Text + GridView1.GetDataRow(i)("ElemName").ToString() + txt2.Text
                    GridView1.SetRowCellValue(i, "ChangeName", thename)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#Region "treelist需要的"
    ''' <summary>
    ''' 设置子节点
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="check"></param>
    Private Sub SetCheckedChildNodes(ByVal node As TreeListNode, ByVal check As System.Windows.Forms.CheckState)
        ' Applies the state to every descendant, depth first.
        For i As Integer = 0 To node.Nodes.Count - 1
            node.Nodes(i).CheckState = check
            SetCheckedChildNodes(node.Nodes(i), check)
        Next
    End Sub
    ''' <summary>
    ''' 设置父节点
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="check"></param>
    Private Sub SetCheckedParentNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        Dim b As CheckState
        If node.ParentNode IsNot Nothing Then
            ' Despite its name, the flag ends True when at least one sibling differs from check,
            ' and that makes the parent Indeterminate. Example: siblings Checked, Checked,
            ' Unchecked with check = Checked give Indeterminate; all Checked give Checked.
            Dim bChildBrotherAllHaveSameCheckValue As Boolean = False
            For i As Integer = 0 To node.ParentNode.Nodes.Count - 1
                b = node.ParentNode.Nodes(i).CheckState
                If Not check.Equals(b) Then
                    bChildBrotherAllHaveSameCheckValue = Not bChildBrotherAllHaveSameCheckValue
                    Exit For
                End If
            Next
            node.ParentNode.CheckState = IIf(bChildBrotherAllHaveSameCheckValue, CheckState.Indeterminate, check)
            ' Climbs with the original check value, so each ancestor's siblings are compared
            ' against the clicked node's state, not against its child's new state.
            SetCheckedParentNodes(node.ParentNode, check)
        End If
    End Sub
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs)
        ' Pushes the new state down to all descendants, then recomputes the ancestors.
        SetCheckedChildNodes(e.Node, e.Node.CheckState)
        SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btn2.Click
        ' The bound is the upper index, so mnames has list.Count + 1 slots and the last stays
        ' Nothing. It mirrors list by index and is updated after each rename, so later rows are
        ' matched against current names.
        Dim mnames(list.Count) As String
        For j As Integer = 0 To list.Count - 1
            Dim element As Element = list(j)
            mnames(j) = element.Name
        Next
        Dim countrows As Integer = GridView1.RowCount
        For i As Integer = 0 To countrows
            If GridView1.GetDataRow(i) Is Nothing Then
                Continue For
            End If
            If GridView1.GetDataRow(i)("XZ").ToString() = "False" Then
                Continue For
            End If
            ' Every element whose current name equals the row's name is renamed, so one row
            ' renames all same-named types.
            For ii As Integer = 0 To list.Count - 1
                If GridView1.GetDataRow(i)("ElemName").ToString() = mnames(ii) Then
                    Dim thesymbol As Element = list(ii)
                    If thesymbol Is Nothing OrElse Not thesymbol.IsValidObject Then Continue For
                    Dim symbol As ElementType = thesymbol
                    ' With an affix given, the prefix and suffix are added, and the replacement is
                    ' also done when txt3 is non-empty and found.
                    If Len(txt1.Text) > 0 Or Len(txt2.Text) > 0 Then
                        If InStr(thesymbol.Name, txt3.Text) > 0 And Len(txt3.Text) > 0 Then
                            mnames(ii) = txt1.Text + thesymbol.Name.Replace(txt3.Text, txt4.Text) + txt2.Text
                            thesymbol.Name = mnames(ii)
                        Else
                            mnames(ii) = txt1.Text + thesymbol.Name + txt2.Text
                            thesymbol.Name = mnames(ii)
                        End If
                    Else
                        ' Here txt1 and txt2 are both empty, and And binds tighter than Or, so
                        ' this reduces to txt3 being non-empty and found. Example: "Beam 300" with
                        ' txt3 "300", txt4 "400" becomes "Beam 400".
                        If InStr(thesymbol.Name, txt3.Text) > 0 And Len(txt3.Text) > 0 Or Len(txt1.Text) > 0 Or Len(txt2.Text) > 0 Then
                            mnames(ii) = thesymbol.Name.Replace(txt3.Text, txt4.Text)
                            thesymbol.Name = mnames(ii)
                        Else
                            ' With no affix or matching replacement text, a name typed by hand
                            ' into ChangeName is applied; an empty cell leaves the element
                            ' unchanged.
                            If GridView1.GetDataRow(i)("ChangeName").ToString() <> "" Then
                                mnames(ii) = GridView1.GetDataRow(i)("ChangeName").ToString()
                                thesymbol.Name = mnames(ii)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Regroups the current names by family name, mapping each family to its type names.
        Dim mDic As New Dictionary(Of String, List(Of String))
        '一个List用于保存当前类型的构件名称
        Dim mList As New List(Of String)
        For i As Integer = 0 To list.Count - 1
            Dim element As Element = list(i)
            If element Is Nothing OrElse Not element.IsValidObject Then Continue For
            ' mList holds names already placed, so a repeated name is skipped within existing
            ' families. The first name recorded for a new family is always added, even if another
            ' family already holds it.
            If mDic.ContainsKey(element.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()) Then
                If Not mList.Contains(element.Name) Then
                    mDic(element.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString()).Add(element.Name)
                    mList.Add(element.Name)
                End If
            Else
                mList.Add(element.Name)
                Dim templist As New List(Of String)
                templist.Add(element.Name)
                mDic.Add(element.Parameter(BuiltInParameter.SYMBOL_FAMILY_NAME_PARAM).AsString(), templist)
            End If
        Next
        ' Binding a fresh table replaces the grid, so every row comes back ticked with an empty
        ' ChangeName and earlier previews are dropped.
        GridControl1.DataSource = Nothing
        '创建一个datatable
        Dim dt As New DataTable
        '给datatable添加列。并指定数据类型
        dt.Columns.Add("XZ").DataType = GetType(Boolean)
        '添加剩下列
        dt.Columns.Add("ElemName")
        dt.Columns.Add("ChangeName")
        dt.Columns.Add("FamilyName")
        For Each kvp As KeyValuePair(Of String, List(Of String)) In mDic
            For jj As Integer = 0 To kvp.Value.Count - 1
                Dim rId As DataRow = dt.NewRow
                rId.Item("XZ") = "True"
                rId.Item("ElemName") = kvp.Value(jj)
                rId.Item("ChangeName") = ""
                rId.Item("FamilyName") = kvp.Key()
                dt.Rows.Add(rId)
            Next
        Next
        GridControl1.DataSource = dt
    End Sub
    ''' <summary>
    '''     创建 重命名
    ''' </summary>
    ''' <param name="m_activeDoc"></param>
    ''' <param name="type"></param>
    ''' <param name="newName"></param>
    ''' <returns>返回已存在的相同名称的 类型</returns>
    Public Function ElementTypeDuplicate(m_activeDoc As Document, type As ElementType, newName As String) As ElementType
        '获取校同类型
        Dim sameClass As IList(Of Element) = New FilteredElementCollector(m_activeDoc) _
                                                      .OfClass(type.[GetType]()) _
                                                      .OfCategoryId(type.Category.Id) _
                                                      .ToElements()
        ' Returns an existing type of the same class and category that has newName and the same
        ' family name. Only when none matches is type duplicated. Example: asking for "W2" when
        ' that family already has "W2" returns that type instead of creating another.
        For Each ele As Element In sameClass
            If newName = ele.Name Then
                Dim reType As ElementType = ele
                If type.FamilyName = reType.FamilyName Then
                    Return ele
                End If
            End If
        Next
        '不存在，复制
        Dim newType As ElementType = type.Duplicate(newName)
        Return newType
    End Function
    Private Sub trl_BeforeCheckNode(sender As Object, e As CheckNodeEventArgs)
        ' A click toggles only between Checked and Unchecked, and an Indeterminate node becomes
        ' Checked, so Indeterminate comes from SetCheckedParentNodes, not from a click.
        e.State = IIf(e.PrevState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
    End Sub

#End Region

    Private Sub RepositoryItemCheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.CheckedChanged

    End Sub
End Class
