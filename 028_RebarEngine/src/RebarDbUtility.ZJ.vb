Imports RebarEngine.Data
' RebarDbUtility, the project's bar diameters: the diameters that the project's rebar standard (钢筋比重) names.

Partial Public Class RebarDbUtility
    ''' <summary>
    ''' The diameters of each group of the project's rebar standard (GetGjbzDataArray: "1" ordinary bars, "2" L, "3" N,
    ''' "4" YJ, "5" YS), each keyed by its group as a List(Of String), each diameter once, from the smallest up.
    ''' </summary>
    Public Shared Sub LoadPrjRebarZJ(ByVal zjCol As Collection)
        Dim groups As New Dictionary(Of String, List(Of String))
        Dim array As GjbzDataArray = GetGjbzDataArray()
        For i As Integer = 0 To array.Count - 1
            Dim data As GjbzData = array.Item(i)
            If Not IsNumeric(data.Name) Then Continue For
            If Not groups.ContainsKey(data.ClassiFy) Then groups.Add(data.ClassiFy, New List(Of String))
            If Not groups(data.ClassiFy).Contains(data.Name) Then groups(data.ClassiFy).Add(data.Name)
        Next
        For Each kv As KeyValuePair(Of String, List(Of String)) In groups
            kv.Value.Sort(Function(a, b) CDbl(a).CompareTo(CDbl(b)))
            If zjCol.Contains(kv.Key) Then zjCol.Remove(kv.Key)
            zjCol.Add(kv.Value, kv.Key)
        Next
    End Sub
End Class
