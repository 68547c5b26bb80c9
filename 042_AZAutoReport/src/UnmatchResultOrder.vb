''' <summary>
''' Orders DataResluts items ascending by Gj_name for sorts that take an IComparer, and items with
''' equal names compare as ties.
''' </summary>
Public Class UnmatchResultOrder
    Implements IComparer
    Public Function Compare(x As Object, y As Object) As Int32 Implements IComparer.Compare
        ' An argument that isn't a DataResluts throws an InvalidCastException here.
        Dim unq1 As DataResluts = CType(x, DataResluts)
        Dim unq2 As DataResluts = CType(y, DataResluts)
        If unq1.Gj_name <> unq2.Gj_name Then
            If (unq1.Gj_name > unq2.Gj_name) Then
                Return 1
            Else
                Return -1
            End If
        End If
        Return 0
    End Function
End Class
