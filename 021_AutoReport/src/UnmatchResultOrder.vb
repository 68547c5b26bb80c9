' Orders DataResluts objects in ascending order of Gj_name for non-generic sorts, and treats two
' objects with the same Gj_name as equal.
Imports ReportCommonLib

Public Class UnmatchResultOrder
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim X1 As DataResluts = x
        Dim Y1 As DataResluts = y

        If X1.Gj_name <> Y1.Gj_name Then
            ' The object with the larger Gj_name sorts after the other one.
            If X1.Gj_name > Y1.Gj_name Then
                Return 1
            Else
                Return -1
            End If
        Else
            Return 0
        End If
    End Function
End Class
