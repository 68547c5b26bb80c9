Imports SqlDbOperating.SqlPublicModule
' SqlRebarData, the stored bar-spec inputs (构件信息录入): the rows of pub_gj_input, as 031's GirderDJFrm writes them
' (columns in order: id, the entered value, the key of the check it passed, an empty text, NULL).

Partial Public Class SqlRebarData
    ''' <summary>
    ''' The values entered under a check's key (for example "楼梯边缘构件箍筋"), each once, in the order they were entered;
    ''' none when the table holds none or can't be read. The columns are read by their place, as they are written.
    ''' </summary>
    Public Shared Function Load_pub_gj_input(ByVal key As String) As String()
        Dim values As New List(Of String)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select * from pub_gj_input", ds, "") OrElse ds Is Nothing OrElse ds.Tables.Count = 0 Then Return values.ToArray
        Dim rows As DataRow() = ds.Tables(0).Select("", ds.Tables(0).Columns(0).ColumnName)
        For Each row As DataRow In rows
            If row(2).ToString <> key Then Continue For
            Dim value As String = row(1).ToString
            If value <> "" AndAlso Not values.Contains(value) Then values.Add(value)
        Next
        Return values.ToArray
    End Function
End Class
