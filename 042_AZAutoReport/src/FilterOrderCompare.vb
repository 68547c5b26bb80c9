''' <summary>
''' 筛选结果排列
''' </summary>
Public Class FilterOrderCompare
    Implements IComparer
    ''' <summary>
    ''' Sorts items ascending as strings, returning 0, 1 or -1 for IComparer-based sorts.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
 Implements IComparer.Compare
        Dim valueX As String = CType(x, String)
        Dim valueY As String = CType(y, String)
        ' VB string operators decide the order, so it follows the file's Option Compare setting.
        If valueX = valueY Then
            Return 0
        ElseIf valueX > valueY Then
            Return 1
        Else
            Return -1
        End If
    End Function
End Class
