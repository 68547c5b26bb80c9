' Keeps six grids (down, up, left, right, length, angle) in a shared layout: column 0 holds a
' 1-based row number, column 1 is edited through a floating combo box, column 2 defaults to 1 on a
' new row, and columns 3 and 4 can be filled by FillLGrd. Double-clicking a column-1 cell moves
' one shared ComboBox into that grid, sizes it to the cell and preloads the cell text. The angle
' grid uses ComboDefValue1 and the other five use ComboDefValue. Any change of current cell hides
' the matching combo again, so each combo shows over at most one cell at a time.
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach these grids' events to the
    ''' handlers.
    ''' </summary>
    Public WithEvents grdLeft As System.Windows.Forms.DataGridView
    Public WithEvents grdRight As System.Windows.Forms.DataGridView
    Public WithEvents RadioZX As System.Windows.Forms.RadioButton
    Public WithEvents grdUp As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Writes a 1-based number into column 0, Value1 into column 3 and Value2 into column 4,
    ''' leaving columns 1 and 2 untouched. For example, RowIndex 0 gives column 0 the value 1.
    ''' RowIndex must already exist in grd.Rows, or the indexer throws.
    ''' </summary>
    Public Sub FillLGrd(ByVal grd As DataGridView, ByVal RowIndex As Integer, ByVal Value1 As String, ByVal Value2 As String)
        '前者为序号
        grd.Rows(RowIndex).Cells(0).Value = RowIndex + 1
        grd.Rows(RowIndex).Cells(3).Value = Value1
        grd.Rows(RowIndex).Cells(4).Value = Value2
    End Sub
    '生成行
    Private Sub grdDown_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdDown.RowsAdded
        ' Skips the whole update while the grid has no current row. Rows added in that state keep
        ' columns 0 and 2 unset until a later RowsAdded renumbers them.
        If grdDown.CurrentRow Is Nothing Then Exit Sub
        ' Count - 2 is the row just before the last one. When the new-row placeholder is shown,
        ' that is the newest data row. With 3 data rows plus the placeholder, Count is 4 and row 2
        ' gets 1 in column 2. Only this row is defaulted, whatever e.RowIndex says.
        grdDown.Rows(grdDown.Rows.Count - 2).Cells(2).Value = 1
        ' Renumbers every row except the last one from scratch. With Count 4, rows 0 to 2 get 1 to
        ' 3, which keeps the numbers contiguous after any insertion.
        For i = 0 To grdDown.Rows.Count - 2
            grdDown.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    Private Sub grdDown_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdDown.CellMouseDoubleClick
        '轴号规则
        If grdDown.CurrentCell Is Nothing Then Exit Sub
        ' Only column 1 gets the combo overlay. A double-click on any other column hides it
        ' instead.
        If grdDown.CurrentCell.ColumnIndex = 1 Then
            ' Adding the single combo to this grid's Controls takes it from whichever grid held it
            ' before. It also makes the Left and Top values below relative to this grid.
            grdDown.Controls.Add(ComboDefValue)
            ' With cutOverflow False, GetCellDisplayRectangle returns the whole cell rectangle
            ' even when the cell is partly scrolled out. The four calls recompute the same
            ' rectangle.
            ComboDefValue.Left = grdDown.GetCellDisplayRectangle(grdDown.CurrentCell.ColumnIndex, grdDown.CurrentRow.Index, False).Left
            ComboDefValue.Top = grdDown.GetCellDisplayRectangle(grdDown.CurrentCell.ColumnIndex, grdDown.CurrentRow.Index, False).Top
            ComboDefValue.Width = grdDown.GetCellDisplayRectangle(grdDown.CurrentCell.ColumnIndex, grdDown.CurrentRow.Index, False).Width
            ComboDefValue.Height = grdDown.GetCellDisplayRectangle(grdDown.CurrentCell.ColumnIndex, grdDown.CurrentRow.Index, False).Height
            ComboDefValue.Visible = True
            ' Preloads the combo with the cell's current value. This relies on implicit conversion
            ' of the Object value to String.
            ComboDefValue.Text = grdDown.CurrentCell.Value
        Else
            ComboDefValue.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same overlay rule as grdDown, but wired to CellDoubleClick rather than CellMouseDoubleClick.
    ''' Like grdDown, the body ignores e and works only from CurrentCell.
    ''' </summary>
    Private Sub grdRight_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdRight.CellDoubleClick
        '轴号规则
        If grdRight.CurrentCell Is Nothing Then Exit Sub
        If grdRight.CurrentCell.ColumnIndex = 1 Then
            grdRight.Controls.Add(ComboDefValue)
            ComboDefValue.Left = grdRight.GetCellDisplayRectangle(grdRight.CurrentCell.ColumnIndex, grdRight.CurrentRow.Index, False).Left
            ComboDefValue.Top = grdRight.GetCellDisplayRectangle(grdRight.CurrentCell.ColumnIndex, grdRight.CurrentRow.Index, False).Top
            ComboDefValue.Width = grdRight.GetCellDisplayRectangle(grdRight.CurrentCell.ColumnIndex, grdRight.CurrentRow.Index, False).Width
            ComboDefValue.Height = grdRight.GetCellDisplayRectangle(grdRight.CurrentCell.ColumnIndex, grdRight.CurrentRow.Index, False).Height
            ComboDefValue.Visible = True
            ComboDefValue.Text = grdRight.CurrentCell.Value
        Else
            ComboDefValue.Visible = False
        End If
    End Sub

    '生成行
    Private Sub grdRight_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdRight.RowsAdded
        '右
        If grdRight.CurrentRow Is Nothing Then Exit Sub
        ' Same defaulting as grdDown: column 2 of the row before the last gets 1, and then column
        ' 0 is renumbered.
        grdRight.Rows(grdRight.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdRight.Rows.Count - 2
            grdRight.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    '左
    Private Sub grdLeft_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLeft.CellDoubleClick
        '轴号规则
        If grdLeft.CurrentCell Is Nothing Then Exit Sub
        ' The column-1 overlay for the left grid reuses the same ComboDefValue instance as the
        ' down, right, up and length grids.
        If grdLeft.CurrentCell.ColumnIndex = 1 Then
            grdLeft.Controls.Add(ComboDefValue)
            ComboDefValue.Left = grdLeft.GetCellDisplayRectangle(grdLeft.CurrentCell.ColumnIndex, grdLeft.CurrentRow.Index, False).Left
            ComboDefValue.Top = grdLeft.GetCellDisplayRectangle(grdLeft.CurrentCell.ColumnIndex, grdLeft.CurrentRow.Index, False).Top
            ComboDefValue.Width = grdLeft.GetCellDisplayRectangle(grdLeft.CurrentCell.ColumnIndex, grdLeft.CurrentRow.Index, False).Width
            ComboDefValue.Height = grdLeft.GetCellDisplayRectangle(grdLeft.CurrentCell.ColumnIndex, grdLeft.CurrentRow.Index, False).Height
            ComboDefValue.Visible = True
            ComboDefValue.Text = grdLeft.CurrentCell.Value
        Else
            ComboDefValue.Visible = False
        End If
    End Sub

    '左
    Private Sub grdLeft_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdLeft.RowsAdded
        If grdLeft.CurrentRow Is Nothing Then Exit Sub
        ' Same Count - 2 rule: with 2 data rows plus the placeholder, row 1 gets 1 in column 2,
        ' and rows 0 and 1 are numbered 1 and 2.
        grdLeft.Rows(grdLeft.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdLeft.Rows.Count - 2
            grdLeft.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    'Upper
    Private Sub grdUp_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUp.CellDoubleClick
        '轴号规则
        If grdUp.CurrentCell Is Nothing Then Exit Sub
        ' The upper grid follows the same double-click rule, moving ComboDefValue over its
        ' column-1 cell.
        If grdUp.CurrentCell.ColumnIndex = 1 Then
            grdUp.Controls.Add(ComboDefValue)
            ComboDefValue.Left = grdUp.GetCellDisplayRectangle(grdUp.CurrentCell.ColumnIndex, grdUp.CurrentRow.Index, False).Left
            ComboDefValue.Top = grdUp.GetCellDisplayRectangle(grdUp.CurrentCell.ColumnIndex, grdUp.CurrentRow.Index, False).Top
            ComboDefValue.Width = grdUp.GetCellDisplayRectangle(grdUp.CurrentCell.ColumnIndex, grdUp.CurrentRow.Index, False).Width
            ComboDefValue.Height = grdUp.GetCellDisplayRectangle(grdUp.CurrentCell.ColumnIndex, grdUp.CurrentRow.Index, False).Height
            ComboDefValue.Visible = True
            ComboDefValue.Text = grdUp.CurrentCell.Value
        Else
            ComboDefValue.Visible = False
        End If
    End Sub

    'Upper
    Private Sub grdUp_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdUp.RowsAdded
        If grdUp.CurrentRow Is Nothing Then Exit Sub
        ' Defaults column 2 of the newest data row to 1, as in the other RowsAdded handlers.
        grdUp.Rows(grdUp.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdUp.Rows.Count - 2
            grdUp.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    Private Sub grdLength_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLength.CellDoubleClick
        '轴号规则
        If grdLength.CurrentCell Is Nothing Then Exit Sub
        ' The length grid shares ComboDefValue too, so opening it here takes the combo away from
        ' any other grid that was showing it.
        If grdLength.CurrentCell.ColumnIndex = 1 Then
            grdLength.Controls.Add(ComboDefValue)
            ComboDefValue.Left = grdLength.GetCellDisplayRectangle(grdLength.CurrentCell.ColumnIndex, grdLength.CurrentRow.Index, False).Left
            ComboDefValue.Top = grdLength.GetCellDisplayRectangle(grdLength.CurrentCell.ColumnIndex, grdLength.CurrentRow.Index, False).Top
            ComboDefValue.Width = grdLength.GetCellDisplayRectangle(grdLength.CurrentCell.ColumnIndex, grdLength.CurrentRow.Index, False).Width
            ComboDefValue.Height = grdLength.GetCellDisplayRectangle(grdLength.CurrentCell.ColumnIndex, grdLength.CurrentRow.Index, False).Height
            ComboDefValue.Visible = True
            ComboDefValue.Text = grdLength.CurrentCell.Value
        Else
            ComboDefValue.Visible = False
        End If
    End Sub

    Private Sub grdLength_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdLength.RowsAdded
        If grdLength.CurrentRow Is Nothing Then Exit Sub
        ' Same renumbering as the other grids, so the length rows also carry contiguous 1-based
        ' numbers in column 0.
        grdLength.Rows(grdLength.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdLength.Rows.Count - 2
            grdLength.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    Private Sub grdAngle_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdAngle.CellDoubleClick
        '轴号规则
        If grdAngle.CurrentCell Is Nothing Then Exit Sub
        ' The angle grid uses its own combo, ComboDefValue1. Its overlay is placed and hidden
        ' independently of ComboDefValue.
        If grdAngle.CurrentCell.ColumnIndex = 1 Then
            grdAngle.Controls.Add(ComboDefValue1)
            ComboDefValue1.Left = grdAngle.GetCellDisplayRectangle(grdAngle.CurrentCell.ColumnIndex, grdAngle.CurrentRow.Index, False).Left
            ComboDefValue1.Top = grdAngle.GetCellDisplayRectangle(grdAngle.CurrentCell.ColumnIndex, grdAngle.CurrentRow.Index, False).Top
            ComboDefValue1.Width = grdAngle.GetCellDisplayRectangle(grdAngle.CurrentCell.ColumnIndex, grdAngle.CurrentRow.Index, False).Width
            ComboDefValue1.Height = grdAngle.GetCellDisplayRectangle(grdAngle.CurrentCell.ColumnIndex, grdAngle.CurrentRow.Index, False).Height
            ComboDefValue1.Visible = True
            ComboDefValue1.Text = grdAngle.CurrentCell.Value
        Else
            ComboDefValue1.Visible = False
        End If
    End Sub

    Private Sub grdAngle_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdAngle.RowsAdded
        If grdAngle.CurrentRow Is Nothing Then Exit Sub
        ' Same column-2 default and column-0 renumbering as the other five grids.
        grdAngle.Rows(grdAngle.Rows.Count - 2).Cells(2).Value = 1
        For i = 0 To grdAngle.Rows.Count - 2
            grdAngle.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Hides the overlay whenever the current cell moves, including to another row of the same
    ''' grid, so the combo never stays over a cell other than the one double-clicked. The combo
    ''' stays parented to the grid and is only made invisible.
    ''' </summary>
    Private Sub grdDown_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDown.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    Private Sub grdUp_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUp.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    ''' <summary>
    ''' The left grid hides the same shared ComboDefValue, whichever grid currently holds it.
    ''' </summary>
    Private Sub grdLeft_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdLeft.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    Private Sub grdRight_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdRight.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    ''' <summary>
    ''' Any move in the length grid hides ComboDefValue, even if the combo is showing in another
    ''' grid.
    ''' </summary>
    Private Sub grdLength_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdLength.CurrentCellChanged
        ComboDefValue.Visible = False
    End Sub
    ''' <summary>
    ''' Hides ComboDefValue1 rather than ComboDefValue, matching the combo that grdAngle's
    ''' double-click handler shows.
    ''' </summary>
    Private Sub grdAngle_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAngle.CurrentCellChanged
        ComboDefValue1.Visible = False
    End Sub
End Class
