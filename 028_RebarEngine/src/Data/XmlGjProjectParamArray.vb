Namespace Data
    ''' <summary>The rebar parameters of GjConfig\钢筋参数.xml, in the file's order.</summary>
    Public Class XmlGjProjectParamArray
        Inherits List(Of DataStructureLib.RebarProperty)

        ''' <summary>The parameters keyed by their Name (the first of a name stands), for the pages' lists and defaults.</summary>
        Public Sub GetCbbDate(ByRef col As Collection)
            col = New Collection
            For Each item As DataStructureLib.RebarProperty In Me
                If item.Name <> "" AndAlso Not col.Contains(item.Name) Then col.Add(item, item.Name)
            Next
        End Sub
    End Class
End Namespace
