''' <summary>
''' Dialog form that Init fills with an offset and a comment; leaving the offset box reverts invalid
''' text to the stored offset, and the OK and Cancel buttons set DialogResult, which closes a
''' modally shown form.
''' </summary>
Public Class BatchFrm
    Dim offset As String
    Dim comment As String
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub tbOffset_Leave(sender As Object, e As EventArgs) Handles tbOffset.Leave
        If Not RoadCommonClass.FloatNumberMatch(tbOffset.Text, 999, True, True) Then
            ' Restores the value given to Init, not the last valid entry, because offset is
            ' assigned only there.
            tbOffset.Text = offset
        End If
    End Sub

    Private Sub tbComment_Leave(sender As Object, e As EventArgs) Handles tbComment.Leave
    End Sub
    Friend Sub Init(offset As String, comment As String)
        tbOffset.Text = offset
        tbComment.Text = comment

        Me.offset = offset
        Me.comment = comment
    End Sub
End Class
