' Compare casts both arguments to DataResluts and walks the keys in a fixed sequence. It returns
' -1 or 1 at the first key that differs, and 0 only when all ten checks tie. Each step tests <>
' before <, so a later key is read only when every earlier key is equal. An argument that is not a
' DataResluts makes the cast throw, which aborts the sort.
Imports System.Collections
''' <summary>
''' Orders report rows by fb_orderid, is_cs, de_orderid, trimmed pro, volume items first, TQD for
''' volume items, remark, floorfrom, Gj_name, then ps_orderid. The first key that differs decides.
''' </summary>
Public Class GJdeReverserClass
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

        If x1.de_orderid <> y1.de_orderid Then
            If x1.de_orderid < y1.de_orderid Then
                Return -1
            Else
                Return 1
            End If
        End If


        ' pro, TQD and remark are trimmed before comparing, so "A " and "A" tie and fall through
        ' to the next key. Gj_name is compared as stored.
        If Trim(x1.pro) <> Trim(y1.pro) Then
            If Trim(x1.pro) < Trim(y1.pro) Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' Volume items sort before the others. TQD only breaks ties when both rows are volume
        ' items. A Nothing countitem throws.
        If x1.countitem.Contains("体积") <> y1.countitem.Contains("体积") Then
            If x1.countitem.Contains("体积") Then
                Return -1
            Else
                Return 1
            End If
        End If
        ' This is reached only when both rows are volume items or neither is. In the neither case
        ' TQD is skipped entirely, so remark decides next.
        If x1.countitem.Contains("体积") AndAlso y1.countitem.Contains("体积") Then
            If Trim(x1.TQD) <> Trim(y1.TQD) Then
                If Trim(x1.TQD) < Trim(y1.TQD) Then
                    Return -1
                Else
                    Return 1
                End If
            End If
        End If

        If Trim(x1.remark) <> Trim(y1.remark) Then
            If Trim(x1.remark) < Trim(y1.remark) Then
                Return -1
            Else
                Return 1
            End If
        End If

        ' floorfrom is compared after CInt conversion, so values that convert to the same integer
        ' tie here, and a value CInt cannot convert throws.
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

        ' Rows equal on every key return 0, and an unstable sort may leave them in any order.
        Return 0

    End Function
End Class
