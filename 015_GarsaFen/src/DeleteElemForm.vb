' Deletes the Revit element whose integer id is typed into the text box, inside one transaction on
' doc, which the caller must set before the click.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class DeleteElemForm
    Public doc As Document
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim id As Integer = -1
        Try
            ' Non-numeric or out-of-range text makes CInt throw, so the click ends before any
            ' transaction opens.
            id = CInt(TextBox1.Text)
        Catch ex As Exception
            Return
        End Try

        Dim t As New Autodesk.Revit.DB.Transaction(doc, "Delete Elem")
        t.Start()
        Try
            doc.Delete(New Autodesk.Revit.DB.ElementId(id))
        Catch ex As Exception
            t.RollBack()
            TaskDialog.Show("Delete Elem", ex.Message)
        Finally
            ' A rollback leaves the status no longer Started, so the commit runs only when the
            ' delete succeeded.
            If t.GetStatus() = TransactionStatus.Started Then
                t.Commit()
            End If
        End Try

    End Sub
End Class
