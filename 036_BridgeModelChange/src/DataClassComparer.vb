'比较器
Public Class DataClassComparer
    Implements IComparer(Of ParameterizationDataClass)
    ''' <summary>
    ''' Orders ParameterizationDataClass items by ParameterName alone, using String.Compare's
    ''' culture-sensitive, case-sensitive rules, where a Nothing name sorts before any string.
    ''' </summary>
    Function Compare(ByVal x As ParameterizationDataClass, ByVal y As ParameterizationDataClass) As Integer Implements System.Collections.Generic.IComparer(Of ParameterizationDataClass).Compare
        Dim xCompareBase = String.Compare(x.ParameterName, y.ParameterName)
        If xCompareBase = 0 Then
            xCompareBase = String.Compare(x.ParameterName, y.ParameterName)
        End If
        Return xCompareBase
    End Function
End Class
