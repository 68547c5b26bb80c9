' Compare orders DataResluts rows much like GJdeReverserClass but with a different key set. After
' fb_orderid and is_cs it uses qd_orderid, trimmed remark, qdde_orderid and de_orderid, then the
' same floorfrom, Gj_name and ps_orderid tail, with no pro, volume or TQD keys. The first key that
' differs decides the result.
Imports System.Collections
Public Class LocalCompareDe
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim x1 = CType(x, DataResluts)
        Dim y1 = CType(y, DataResluts)

        If x1.fb_orderid <> y1.fb_orderid Then
            If x1.fb_orderid < y1.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        If x1.is_cs <> y1.is_cs Then
            If x1.is_cs < y1.is_cs Then
                Return -1
            Else
                Return 1
            End If
        End If

        If x1.qd_orderid <> y1.qd_orderid Then
            If x1.qd_orderid < y1.qd_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' Rows whose remark differs only in leading or trailing spaces tie here. Here remark ranks
        ' above qdde_orderid and de_orderid, whereas in GJdeReverserClass it comes after
        ' de_orderid.
        If Trim(x1.remark) <> Trim(y1.remark) Then
            If Trim(x1.remark) < Trim(y1.remark) Then
                Return -1
            Else
                Return 1
            End If
        End If

        If x1.qdde_orderid <> y1.qdde_orderid Then
            If x1.qdde_orderid < y1.qdde_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        If x1.de_orderid <> y1.de_orderid Then
            If x1.de_orderid < y1.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' CInt behaves as in GJdeReverserClass: floors that convert to the same integer tie, and
        ' an unconvertible value throws.
        If CInt(x1.floorfrom) <> CInt(y1.floorfrom) Then
            If CInt(x1.floorfrom) < CInt(y1.floorfrom) Then
                Return -1
            Else
                Return 1
            End If
        End If


        If x1.Gj_name <> y1.Gj_name Then
            If x1.Gj_name < y1.Gj_name Then
                Return -1
            Else
                Return 1
            End If
        End If

        If x1.ps_orderid <> y1.ps_orderid Then
            If x1.ps_orderid < y1.ps_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' 0 means all nine keys matched, so the caller's sort decides the order of such rows.
        Return 0

    End Function
End Class
