''' <summary>
''' Orders DataResluts items for an IComparer sort by fb_orderid, then trimmed qd_no, then trimmed
''' remark, then value, each ascending, and returns 0 only when all four tie. Strings are compared
''' with the VB &lt; operator, which follows the project's Option Compare setting. For example,
''' qd_no " A" and "A" tie after trimming, so remark decides.
''' </summary>
Public Class DORLETORReverserClass
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim o1 As DataResluts = CType(x, DataResluts)
        Dim o2 As DataResluts = CType(y, DataResluts)
        If o1.fb_orderid <> o2.fb_orderid Then
            If o1.fb_orderid < o2.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If
        If Trim(o1.qd_no) <> Trim(o2.qd_no) Then
            If Trim(o1.qd_no) < Trim(o2.qd_no) Then
                Return -1
            Else
                Return 1
            End If
        Else
            If Trim(o1.remark) <> Trim(o2.remark) Then
                If Trim(o1.remark) < Trim(o2.remark) Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                If o1.value <> o2.value Then
                    If o1.value < o2.value Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
            End If
        End If
        Return 0

    End Function
End Class
