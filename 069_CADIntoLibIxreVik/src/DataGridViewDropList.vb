' The drop-down column headers of the table forms (TableChangeForm, DLJCTableChangeFrm): a text column whose header
' drops a list of the table's field names when clicked, and shows the one picked. The tree lacks the library that the
' forms import (DataGridViewDropList); written from those forms, with the members they call.
Imports System.Windows.Forms

Namespace Global.DataGridViewDropList
    ''' <summary>The list that a column header drops; the forms handle its SelectedIndexChanged.</summary>
    Public Class FilterListBox
        Inherits ListBox
    End Class

    ''' <summary>A header cell that drops dropDownListBox under itself when clicked; the item picked becomes the
    ''' column's header text and the list closes.</summary>
    Public Class DataGridViewDropListColumnHeader
        Inherits DataGridViewColumnHeaderCell

        Public dropDownListBox As New FilterListBox

        Public Sub New()
            dropDownListBox.Visible = False
            dropDownListBox.IntegralHeight = False
            AddHandler dropDownListBox.SelectedIndexChanged, AddressOf ListSelected
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnMouseClick(e)
            If DataGridView Is Nothing OrElse ColumnIndex < 0 OrElse e.Button <> MouseButtons.Left Then Exit Sub
            If Not DataGridView.Controls.Contains(dropDownListBox) Then DataGridView.Controls.Add(dropDownListBox)
            Dim rect As Drawing.Rectangle = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)
            dropDownListBox.SetBounds(rect.Left, rect.Bottom, Math.Max(rect.Width, 100),
                                      Math.Min(dropDownListBox.ItemHeight * (dropDownListBox.Items.Count + 1), 200))
            dropDownListBox.Visible = True
            dropDownListBox.BringToFront()
            dropDownListBox.Focus()
        End Sub

        Private Sub ListSelected(ByVal sender As Object, ByVal e As EventArgs)
            If dropDownListBox.SelectedItem IsNot Nothing AndAlso OwningColumn IsNot Nothing Then
                OwningColumn.HeaderText = dropDownListBox.SelectedItem.ToString
            End If
            dropDownListBox.Visible = False
        End Sub
    End Class

    ''' <summary>A text column with a drop-down header.</summary>
    Public Class DataGridViewDropListTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Public Sub New()
            MyBase.New()
            HeaderCell = New DataGridViewDropListColumnHeader
            SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub
    End Class
End Namespace
