' RebarEngine.CustomPrjParamBase: the project's parameters that the rebar formulas and reports read; absent from the
' tree, written from its callers (068's cut list), with only the members they call.

Public Class CustomPrjParamBase
    ''' <summary>
    ''' The rebar standard's value (the weight of a metre, 钢筋比重) for a diameter and a bar grade: looked up in the
    ''' grade's group (L 冷轧带肋 "2", N 冷轧扭 "3", YJ "4", YS "5", any other grade the ordinary bars' "1") of
    ''' RebarDbUtility.GetGjbzDataArray; "" when the group has no value for the diameter.
    ''' </summary>
    Public Function GetGJBZValueByZJ(ByVal zj As String, ByVal lb As String) As String
        Dim col As Collection = RebarDbUtility.GetGjbzDataArray().ToCollection()
        Dim classify As String
        Select Case lb
            Case "L"
                classify = "2"
            Case "N"
                classify = "3"
            Case "YJ"
                classify = "4"
            Case "YS"
                classify = "5"
            Case Else
                classify = "1"
        End Select
        If Not col.Contains(classify) Then Return ""
        Dim group As Collection = col(classify)
        If Not group.Contains(zj) Then Return ""
        Return group(zj).ToString
    End Function
End Class
