''' <summary>
''' The other half of NewRebar that the tree lacks, written from its caller (Loaddgvgjtx2).
''' </summary>
Partial Public Class NewRebar
    ''' <summary>
    ''' Loads the rebar shapes that the query finds (its parameters already set on g_db) as the grid's table, from
    ''' the first; the caller sets the grid's row count from it.
    ''' </summary>
    Private Sub Loaddgvgjtx(ByVal first As Integer, ByVal sql As String)
        Dim ds As New DataSet
        g_db.QueryInterfacePara(sql, ds, Nothing)
        table = ds.Tables(0)
        dgvgjtx.Invalidate()
    End Sub
End Class
