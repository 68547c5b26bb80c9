' What TypeFactory (NewConduitType, brought into the build with the door/window conversion that calls its NewFamilySymbol)
' calls on FilteredClass and the class lacks; written from that caller.
Imports Autodesk.Revit.DB

Partial Public Class FilteredClass(Of T)
    ''' <summary>The types of class T in the document, keyed by their names (the first of a name only).</summary>
    Public Function getSystemTypeCol(ByVal doc As Document) As Collection
        Dim col As New Collection
        For Each e As Element In New FilteredElementCollector(doc).OfClass(GetType(T)).ToElements()
            If Not col.Contains(e.Name) Then col.Add(e, e.Name)
        Next
        Return col
    End Function
End Class
