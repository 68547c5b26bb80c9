''' <summary>
''' A grid form for matching decoration names to categories: column 0 holds a 1-based row number,
''' and each other column gets its category by clicking its header and choosing from ComboBoxCol. A
''' header click stores its event args in m_Cell and lays the combo box over the header; when the
''' combo box loses focus, ExitComboBox writes the choice into that header and resets any other
''' column with the same header to "下拉选择". Buttons 1 to 3 add, delete and duplicate rows, then
''' renumber column 0. Button4 closes with OK only when no name sits under two wall categories or
''' under both floor and ceiling; Button5 closes with Cancel.
''' </summary>
Public Class ImportByCadForm
    ''' <summary>
    ''' Holds the args of the header click that opened the combo box; it is cleared in the Leave
    ''' handler, so a value other than Nothing means a header choice is still pending.
    ''' </summary>
    Private m_Cell As DataGridViewCellEventArgs = Nothing
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Without columns there is no cell 0 to hold the row number.
        If DataGridView1.ColumnCount = 0 Then
            Return
        End If
        ' Rows.Count as the insert index appends the row at the end; with 3 rows, the new row goes
        ' to index 3 and is labelled "4".
        Dim RowIndex = DataGridView1.Rows.Count
        DataGridView1.Rows.Insert(RowIndex)
        DataGridView1.Rows(RowIndex).Cells(0).Value = (RowIndex + 1).ToString
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If DataGridView1.Rows.Count = 0 Then
            Return
        End If
        ' A row is removed only when exactly one cell is selected; with a wider selection nothing
        ' is removed, but the rows are still renumbered.
        If DataGridView1.SelectedCells.Count = 1 Then
            DataGridView1.Rows.RemoveAt(DataGridView1.SelectedCells(0).RowIndex)
        End If
        ' Renumbering keeps the labels at 1..N after a removal leaves a gap.
        If DataGridView1.RowCount > 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows(i).Cells(0).Value = (i + 1).ToString
            Next
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If DataGridView1.Rows.Count = 0 Then
            Return
        End If
        If DataGridView1.SelectedCells.Count = 1 Then
            ' The copy goes directly below the selected row, so the selected row's index does not
            ' change and the loop below can still read it as the source.
            Dim targetIndex = DataGridView1.SelectedCells(0).RowIndex + 1
            DataGridView1.Rows.Insert(targetIndex)
            DataGridView1.Rows(targetIndex).Cells(0).Value = (targetIndex + 1).ToString
            ' Column 0 is skipped because it holds the row number; cells that are Nothing in the
            ' source stay empty in the copy.
            For j As Integer = 1 To DataGridView1.ColumnCount - 1
                If DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(j).Value Is Nothing = False Then
                    DataGridView1.Rows(targetIndex).Cells(j).Value = DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex).Cells(j).Value
                End If
            Next
        End If
        ' Rows after the insert point have shifted down by one, so every label is rewritten.
        If DataGridView1.RowCount > 0 Then
            For i = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows(i).Cells(0).Value = (i + 1).ToString
            Next
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' Both checks run before the test and add to the same list, so the message names every
        ' conflicting name, not only those from the first check.
        Dim overList As New List(Of String)
        Dim wallTypeCheck = CheckWallType(overList)
        Dim floorTypeCheck = CheckFloorType(overList)
        If wallTypeCheck = False OrElse floorTypeCheck = False Then
            Dim overStr = ""
            ' Joins the names with commas and no trailing comma: ["A","B"] gives "A,B".
            For index = 0 To overList.Count - 1
                If index = overList.Count - 1 Then
                    overStr += overList(index)
                Else
                    overStr += overList(index) & ","
                End If
            Next
            MsgBox("存在命名相同的装饰(" & overStr & ")", MsgBoxStyle.OkOnly, "提示")
        Else
            ' The caller sees OK only when both category checks pass.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Collects the distinct text of every non-Nothing cell under the "踢脚线", "墙裙" and "内墙面" headers
    ''' into one list per category, then flags any name that appears in two or more of the lists.
    ''' Repeats within one category are not conflicts, and columns sharing a header feed the same
    ''' list. If "A" appears under both "踢脚线" and "墙裙", it is added to overList once and the
    ''' function returns False.
    ''' </summary>
    Private Function CheckWallType(ByRef overList As List(Of String)) As Boolean
        Dim result = True
        Dim qqList As New List(Of String)
        Dim tjxList As New List(Of String)
        Dim nqmList As New List(Of String)
        For j As Integer = 0 To DataGridView1.ColumnCount - 1
            If DataGridView1.Columns(j).HeaderText = "踢脚线" Then
                For i = 0 To DataGridView1.RowCount - 1
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing = False AndAlso
                        tjxList.Contains(DataGridView1.Rows(i).Cells(j).Value.ToString) = False Then
                        tjxList.Add(DataGridView1.Rows(i).Cells(j).Value.ToString)
                    End If
                Next
            ElseIf DataGridView1.Columns(j).HeaderText = "墙裙" Then
                For i = 0 To DataGridView1.RowCount - 1
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing = False AndAlso
                        qqList.Contains(DataGridView1.Rows(i).Cells(j).Value.ToString) = False Then
                        qqList.Add(DataGridView1.Rows(i).Cells(j).Value.ToString)
                    End If
                Next
            ElseIf DataGridView1.Columns(j).HeaderText = "内墙面" Then
                For i = 0 To DataGridView1.RowCount - 1
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing = False AndAlso
                        nqmList.Contains(DataGridView1.Rows(i).Cells(j).Value.ToString) = False Then
                        nqmList.Add(DataGridView1.Rows(i).Cells(j).Value.ToString)
                    End If
                Next
            End If
        Next
        ' Three symmetric passes find each shared name from every side; the Contains check stops a
        ' name found in several passes from being listed more than once.
        For Each item In qqList
            If tjxList.Contains(item) OrElse nqmList.Contains(item) Then
                If overList.Contains(item) = False Then
                    overList.Add(item)
                End If
                result = False
            End If
        Next
        For Each item In tjxList
            If qqList.Contains(item) OrElse nqmList.Contains(item) Then
                If overList.Contains(item) = False Then
                    overList.Add(item)
                End If
                result = False
            End If
        Next
        For Each item In nqmList
            If qqList.Contains(item) OrElse tjxList.Contains(item) Then
                If overList.Contains(item) = False Then
                    overList.Add(item)
                End If
                result = False
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Works like CheckWallType for the "楼地面" and "天棚" columns; with only two lists, one pass over
    ''' ptList finds every shared name.
    ''' </summary>
    Private Function CheckFloorType(ByRef overList As List(Of String)) As Boolean
        Dim result = True
        Dim ldmList As New List(Of String)
        Dim ptList As New List(Of String)
        For j As Integer = 0 To DataGridView1.ColumnCount - 1
            If DataGridView1.Columns(j).HeaderText = "楼地面" Then
                For i = 0 To DataGridView1.RowCount - 1
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing = False AndAlso
                        ldmList.Contains(DataGridView1.Rows(i).Cells(j).Value.ToString) = False Then
                        ldmList.Add(DataGridView1.Rows(i).Cells(j).Value.ToString)
                    End If
                Next
            ElseIf DataGridView1.Columns(j).HeaderText = "天棚" Then
                For i = 0 To DataGridView1.RowCount - 1
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing = False AndAlso
                        ptList.Contains(DataGridView1.Rows(i).Cells(j).Value.ToString) = False Then
                        ptList.Add(DataGridView1.Rows(i).Cells(j).Value.ToString)
                    End If
                Next
            End If
        Next
        For Each item In ptList
            If ldmList.Contains(item) Then
                If overList.Contains(item) = False Then
                    overList.Add(item)
                End If
                result = False
            End If
        Next
        Return result
    End Function

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' With RowIndex -1, the display rectangle is the column header, so the combo box covers it.
    ''' Its text starts as the current header, so leaving without a new choice writes the same
    ''' header back.
    ''' </summary>
    Private Sub ShowComboBox(RowIndex As Integer, ColumnIndex As Integer)
        DataGridView1.Controls.Add(ComboBoxCol)
        ComboBoxCol.Left = DataGridView1.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
        ComboBoxCol.Top = DataGridView1.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
        ComboBoxCol.Width = DataGridView1.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
        ComboBoxCol.Height = DataGridView1.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
        ComboBoxCol.Text = DataGridView1.Columns(ColumnIndex).HeaderText
        ComboBoxCol.Visible = True
        ComboBoxCol.Focus()
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Only column 0 is excluded: a header click opens the category chooser, and a click on a
        ' body cell switches the grid to edit on entry.
        If e.RowIndex = -1 AndAlso e.ColumnIndex > 0 Then
            m_Cell = e
            ShowComboBox(e.RowIndex, e.ColumnIndex)
        ElseIf e.RowIndex <> -1 AndAlso e.ColumnIndex > 0 Then
            DataGridView1.EditMode = DataGridViewEditMode.EditOnEnter
        End If

    End Sub


    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        ' Choosing an item only hides the combo box; the header is rewritten later, in the Leave
        ' handler.
        If m_Cell IsNot Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        If m_Cell IsNot Nothing Then
            ' The stored indices are used because the combo box has no link to the header it
            ' covers; clearing m_Cell keeps a later Leave from applying the choice again.
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False
    End Sub

    Private Sub ExitComboBox(RowIndex As Integer, ColumnIndex As Integer)
        ' The "清除已匹配" choice puts the column back to the unassigned "下拉选择" header.
        If ComboBoxCol.Text = "清除已匹配" Then
            DataGridView1.Columns(ColumnIndex).HeaderText = "下拉选择"
        Else
            DataGridView1.Columns(ColumnIndex).HeaderText = ComboBoxCol.Text
        End If
        ' Resetting other columns with the same header keeps each category on a single column. If
        ' column 2 is "墙裙" and the user picks "墙裙" for column 4, column 2 reverts to "下拉选择". After
        ' a clear, no header equals the clear text, so nothing else changes.
        For j As Integer = 0 To DataGridView1.ColumnCount - 1
            If j = ColumnIndex Then
                Continue For
            End If
            If DataGridView1.Columns(j).HeaderText = ComboBoxCol.Text Then
                DataGridView1.Columns(j).HeaderText = "下拉选择"
            End If
        Next
    End Sub
End Class
