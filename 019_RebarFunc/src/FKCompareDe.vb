' Orders GirderFKModel objects by Girdernum, smaller first, as an IComparer for non-generic
' sorting.
Imports DataStructureLib

Public Class FKCompareDe
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim xGFK As GirderFKModel = x
        Dim yGFK As GirderFKModel = y
        If xGFK.Girdernum = yGFK.Girdernum Then
            Return 1
        Else
            ' A larger Girdernum sorts later: comparing 5 with 3 returns 1, and 3 with 5 returns
            ' -1.
            If xGFK.Girdernum > yGFK.Girdernum Then
                Return 1
            Else
                Return -1
            End If
        End If
    End Function

End Class
