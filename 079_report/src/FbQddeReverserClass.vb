' Orders DataResluts records for an IComparer-based sort by a chain of keys, each ascending:
' fb_orderid, qd_orderid, value_orderid, qdde_orderid, de_orderid, floorfrom, Gj_name, then
' ps_orderid. The first key that differs decides the result.
Option Explicit On
Option Strict On

Public Class FbQddeReverserClass : Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' CType throws InvalidCastException if either argument is not a DataResluts, so the sorted
        ' collection must hold only that type.
        Dim le As DataResluts = CType(x, DataResluts)
        Dim he As DataResluts = CType(y, DataResluts)

        If le.fb_orderid <> he.fb_orderid Then
            If le.fb_orderid < he.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        If le.qd_orderid <> he.qd_orderid Then
            If le.qd_orderid < he.qd_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        If Trim(le.remark) <> Trim(he.remark) Then
        End If


        ' Both values are trimmed before comparing, so " A1" and "A1 " count as equal and fall
        ' through to qdde_orderid.
        If Trim(le.value_orderid) <> Trim(he.value_orderid) Then
            If Trim(le.value_orderid) < Trim(he.value_orderid) Then
                Return -1
            Else
                Return 1
            End If
        End If

        If le.qdde_orderid <> he.qdde_orderid Then
            If le.qdde_orderid < he.qdde_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If


        If le.de_orderid <> he.de_orderid Then
            If le.de_orderid < he.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If


        ' CInt converts before comparing, so the order is numeric (9 sorts before 10), and a value
        ' CInt cannot convert throws.
        If CInt(le.floorfrom) <> CInt(he.floorfrom) Then
            If CInt(le.floorfrom) < CInt(he.floorfrom) Then
                Return -1
            Else
                Return 1
            End If
        End If



        If le.Gj_name <> he.Gj_name Then
            If le.Gj_name < he.Gj_name Then
                Return -1
            Else
                Return 1
            End If
        End If

        If le.ps_orderid <> he.ps_orderid Then
            If le.ps_orderid < he.ps_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' Records equal on every key return 0, leaving their relative order to the sort algorithm.
        Return 0
    End Function
End Class
