' Dialog that lets the user tick entries from a list the caller supplies. The caller fills
' m_colAllItem before showing it, and Load copies those strings into the checked list. The
' select-all and clear-all buttons set every row. OK rebuilds m_colSelectedItem from the ticked
' rows and closes with DialogResult.OK.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class AddFrm
    Public m_colAllItem As New Collection
    Public m_colSelectedItem As New Collection

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        m_colSelectedItem.Clear()
        For i As Integer = 0 To chkListCountItem.Items.Count - 1
            If chkListCountItem.GetItemChecked(i) = True Then
                ' Entries are keyed by their display text, and Collection.Add throws on a repeated
                ' key, so this check keeps one entry per text: ticked rows A, B, A give a
                ' selection of A and B.
                If m_colSelectedItem.Contains(chkListCountItem.GetItemText(chkListCountItem.Items(i))) = False Then
                    m_colSelectedItem.Add(chkListCountItem.GetItemText(chkListCountItem.Items(i)), chkListCountItem.GetItemText(chkListCountItem.Items(i)))
                End If
            End If
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        For i As Integer = 0 To chkListCountItem.Items.Count - 1
            If chkListCountItem.GetItemChecked(i) = False Then
                chkListCountItem.SetItemChecked(i, True)
            End If
        Next

    End Sub

    Private Sub btnCancelAll_Click(sender As Object, e As EventArgs) Handles btnCancelAll.Click
        For i As Integer = 0 To chkListCountItem.Items.Count - 1
            If chkListCountItem.GetItemChecked(i) = True Then
                chkListCountItem.SetItemChecked(i, False)
            End If
        Next
    End Sub

    Private Sub AddFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If m_colAllItem.Count > 0 Then
            For Each structureName As String In m_colAllItem
                chkListCountItem.Items.Add(structureName)
            Next
        End If
    End Sub
End Class
