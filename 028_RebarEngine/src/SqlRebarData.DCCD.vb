Imports SqlDbOperating.SqlPublicModule
' SqlRebarData, the cut lengths (定尺长度): the project's rows of ins_cpt_item_rebar_dcjtcd (id, name = group_bar type,
' caption = the diameter range, value = the cut length), as 026's CutLengthsForm writes them.

Partial Public Class SqlRebarData
    ''' <summary>
    ''' The stored values as "range,length", in the order they were written (by id); none when the table holds none or
    ''' can't be read.
    ''' </summary>
    Public Shared Function GetNewDCJTCol() As Collection
        Dim col As New Collection
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select caption,value from ins_cpt_item_rebar_dcjtcd order by id", ds, "") OrElse ds Is Nothing OrElse ds.Tables.Count = 0 Then Return col
        For Each row As DataRow In ds.Tables(0).Rows
            col.Add(row("caption").ToString & "," & row("value").ToString)
        Next
        Return col
    End Function
End Class
