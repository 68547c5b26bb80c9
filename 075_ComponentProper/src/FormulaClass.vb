''' <summary>
''' Stores db in the shared g_db, then shows FormulaForm modally with the path and CAD object,
''' disposing it once closed.
''' </summary>
Public Class FormulaClass

    Public Sub ShowProperDlg(ByVal path As String, ByVal db As SqlDB.DbClass, ByVal cadobj As CadLib.CadCore)
        g_db = db
        Dim properdlg As New FormulaForm
        properdlg.path = path
        properdlg.Cadobj = cadobj
        properdlg.ShowDialog()
        properdlg.Dispose()
    End Sub
End Class
