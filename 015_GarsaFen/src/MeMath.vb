Imports Autodesk.Revit.DB
Public Class MeMath

    ''' <summary>
    ''' 比较double类型值
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        ' Absolute tolerance, exclusive: 1.00005 equals 1.0, but 1.0002 does not.
        If Math.Abs(a - b) < 0.0001 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
