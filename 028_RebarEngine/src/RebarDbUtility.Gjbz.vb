Imports RebarEngine.Data
' RebarDbUtility, the rebar standard (钢筋比重): the settings file's defaults joined with the project's values.

Partial Public Class RebarDbUtility
    ''' <summary>
    ''' The rebar standard: each value of GjConfig\钢筋比重.xml (XmlRebarData), in the file's
    ''' order, with the project's value and row id where ins_cpt_item_rebar_proportion holds one for its group and
    ''' diameter; then the project's rows that the file doesn't name, with no default.
    ''' </summary>
    Public Shared Function GetGjbzDataArray() As GjbzDataArray
        Dim array As New GjbzDataArray
        Dim rows As New Dictionary(Of String, DataRow)
        Dim ds As DataSet = SqlRebarData.Load_ins_cpt_item_rebar_proportion()
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                Dim key As String = row("classify").ToString & "_" & row("name").ToString
                If Not rows.ContainsKey(key) Then rows.Add(key, row)
            Next
        End If
        Dim used As New HashSet(Of String)
        For Each data As GjbzData In XmlRebarData.ReadXmlGjProportion()
            Dim key As String = data.ClassiFy & "_" & data.Name
            If rows.ContainsKey(key) Then
                data.Id = CInt(rows(key)("id"))
                data.NewValue = rows(key)("value").ToString
                used.Add(key)
            Else
                data.NewValue = data.DefultValue
            End If
            array.Add(data)
        Next
        For Each kv As KeyValuePair(Of String, DataRow) In rows
            If used.Contains(kv.Key) Then Continue For
            array.Add(New GjbzData With {.ClassiFy = kv.Value("classify").ToString, .Name = kv.Value("name").ToString,
                .NewValue = kv.Value("value").ToString, .Id = CInt(kv.Value("id"))})
        Next
        Return array
    End Function
End Class
