''' <summary>
''' InitForm creates the shared form instance when none is stored and otherwise returns it; closing
''' the form clears that shared field.
''' </summary>
Public Class FaceSelectionDescription
    Public Shared s_Despfrm As FaceSelectionDescription
    Public Shared Function InitForm() As FaceSelectionDescription

        If s_Despfrm Is Nothing Then
            s_Despfrm = New FaceSelectionDescription
        End If
        Return s_Despfrm

    End Function
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FaceSelectionDescription_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the field makes the next InitForm call build a new form rather than return this
        ' closed one.
        s_Despfrm = Nothing
    End Sub
End Class
