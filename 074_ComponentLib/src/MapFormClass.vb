''' <summary>
''' Opens MapForm modally for one component, first setting its ids and current shape type, and
''' returns the user's dialog result.
''' </summary>
Public Class MapFormClass
    Public Function ShowMapFormDlg(ByVal pubId As Integer, ByVal insId As Integer, ByVal db As SqlDB.DbClass) As Windows.Forms.DialogResult
        Using thisMapForm As New MapForm
            thisMapForm.PubId = pubId
            thisMapForm.InsId = insId
            thisMapForm.GraphyType = Func.DBOperationClass.GetGraphytype(pubId)
            Return thisMapForm.ShowDialog
        End Using
    End Function
End Class
