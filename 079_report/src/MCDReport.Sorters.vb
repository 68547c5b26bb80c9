''' <summary>
''' Sorts DataResluts rows by fb_orderid, is_cs, qd_orderid, qdde_orderid, de_orderid, floor number,
''' Gj_name, then ps_orderid. It returns 0 only when all eight keys are equal.
''' </summary>
Public Class GJQddeReverserClass
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' CType throws if an element is not a DataResluts, so the sorted list must hold nothing
        ' else.
        Dim item1 As DataResluts = CType(x, DataResluts)
        Dim item2 As DataResluts = CType(y, DataResluts)

        If item1.fb_orderid <> item2.fb_orderid Then
            If item1.fb_orderid < item2.fb_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.is_cs <> item2.is_cs Then
            If item1.is_cs < item2.is_cs Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.qd_orderid <> item2.qd_orderid Then
            If item1.qd_orderid < item2.qd_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        If item1.qdde_orderid <> item2.qdde_orderid Then
            If item1.qdde_orderid < item2.qdde_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        If item1.de_orderid <> item2.de_orderid Then
            If item1.de_orderid < item2.de_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        ' CInt makes floors compare as numbers, so floor 2 sorts before floor 10.
        If CInt(item1.floorfrom) <> CInt(item2.floorfrom) Then
            If CInt(item1.floorfrom) < CInt(item2.floorfrom) Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.Gj_name <> item2.Gj_name Then
            If item1.Gj_name < item2.Gj_name Then
                Return -1
            Else
                Return 1
            End If

        End If

        If item1.ps_orderid <> item2.ps_orderid Then
            If item1.ps_orderid < item2.ps_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        Return 0

    End Function
End Class
''' <summary>
''' Uses the same key order as GJQddeReverserClass, but inserts trimmed TQD and remark after
''' qd_orderid. Trimming keeps leading or trailing spaces from separating otherwise equal entries.
''' </summary>
Public Class LocalCompareQD
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item1 As DataResluts = CType(x, DataResluts)
        Dim item2 As DataResluts = CType(y, DataResluts)

        If item1.fb_orderid <> item2.fb_orderid Then
            If item1.fb_orderid < item2.fb_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.is_cs <> item2.is_cs Then
            If item1.is_cs < item2.is_cs Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.qd_orderid <> item2.qd_orderid Then
            If item1.qd_orderid < item2.qd_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If
        ' Both sides are trimmed in the test and in the ordering, so the two agree on what counts
        ' as equal.
        If Trim(item1.TQD) <> Trim(item2.TQD) Then
            If Trim(item1.TQD) < Trim(item2.TQD) Then
                Return -1
            Else
                Return 1
            End If

        End If
        If Trim(item1.remark) <> Trim(item2.remark) Then
            If Trim(item1.remark) < Trim(item2.remark) Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.qdde_orderid <> item2.qdde_orderid Then
            If item1.qdde_orderid < item2.qdde_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        If item1.de_orderid <> item2.de_orderid Then
            If item1.de_orderid < item2.de_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        If CInt(item1.floorfrom) <> CInt(item2.floorfrom) Then
            If CInt(item1.floorfrom) < CInt(item2.floorfrom) Then
                Return -1
            Else
                Return 1
            End If

        End If
        If item1.Gj_name <> item2.Gj_name Then
            If item1.Gj_name < item2.Gj_name Then
                Return -1
            Else
                Return 1
            End If

        End If

        If item1.ps_orderid <> item2.ps_orderid Then
            If item1.ps_orderid < item2.ps_orderid Then
                Return -1
            Else
                Return 1
            End If

        End If

        Return 0

    End Function
End Class
