' A non-generic comparer that casts both arguments to String and orders them with
' String.CompareTo.
Imports Autodesk.Revit.DB
Imports System.Collections

Public Class CompareString
    Implements IComparer
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return CType(x, String).CompareTo(CType(y, String))
    End Function

End Class
