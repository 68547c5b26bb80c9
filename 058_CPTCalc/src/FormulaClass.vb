''' <summary>
''' Shows a modal FormulaForm with the given path and CAD object, after setting the shared g_db that
''' the form reads.
''' </summary>
Public Class FormulaClass
    Public Sub ShowProperDlg(ByVal path As String, ByVal db As SqlDB.DbClass, ByVal cadobj As CadLib.CadCore)
        SqlDbOperating.SqlPublicModule.g_db = db 'db
        Dim m_FormulaForm As New FormulaForm
        m_FormulaForm.path = path
        m_FormulaForm.Cadobj = cadobj
        m_FormulaForm.ShowDialog()
        m_FormulaForm.Dispose()

    End Sub

End Class
