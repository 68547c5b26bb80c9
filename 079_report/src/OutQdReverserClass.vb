''' <summary>
''' Orders rows by eight keys in turn, each ascending, and returns 0 only when every key ties. Both
''' arguments must be DataResluts, or CType throws.
''' </summary>
Public Class OutQdReverserClass : Implements IComparer
    ''' <summary>
    ''' Each key is consulted only when every earlier key is equal, so fb_orderid decides first and
    ''' ps_orderid breaks the last ties; the result is always -1, 0 or 1.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim dr1 As DataResluts = CType(x, DataResluts), dr2 As DataResluts = CType(y, DataResluts)
        If dr1.fb_orderid <> dr2.fb_orderid Then
            If dr1.fb_orderid < dr2.fb_orderid Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf dr1.qd_orderid <> dr2.qd_orderid Then
            If dr1.qd_orderid < dr2.qd_orderid Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf Trim(dr1.value_orderid) <> Trim(dr2.value_orderid) Then
            If Trim(dr1.value_orderid) < Trim(dr2.value_orderid) Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf dr1.qdde_orderid <> dr2.qdde_orderid Then
            If dr1.qdde_orderid < dr2.qdde_orderid Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf dr1.de_orderid <> dr2.de_orderid Then
            If dr1.de_orderid < dr2.de_orderid Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf CInt(dr1.floorfrom) <> CInt(dr2.floorfrom) Then
            If CInt(dr1.floorfrom) < CInt(dr2.floorfrom) Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf dr1.Gj_name <> dr2.Gj_name Then
            If dr1.Gj_name < dr2.Gj_name Then
                Compare = -1
            Else
                Compare = 1
            End If
        ElseIf dr1.ps_orderid <> dr2.ps_orderid Then
            If dr1.ps_orderid < dr2.ps_orderid Then
                Compare = -1
            Else
                Compare = 1
            End If
        Else
            ' Reached only when all eight keys tie, including the trimmed value_orderid.
            Compare = 0
        End If
    End Function
End Class
