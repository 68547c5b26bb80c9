' Orders DataResluts records ascending for IComparer-based sorts such as ArrayList.Sort, by
' comparing eight fields in fixed priority: fb_orderid, qd_orderid, trimmed value_orderid,
' qdde_orderid, de_orderid, floorfrom as an integer, Gj_name, then ps_orderid. The first field
' that differs decides the result with -1 or 1, and later fields are never read. Records equal on
' all eight keys compare as 0.
Imports ReportCommonLib

Public Class OutQdReverserClass
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Both arguments must be DataResluts, and any other type raises an InvalidCastException
        ' during the sort.
        Dim Data1 As DataResluts = CType(x, DataResluts)
        Dim Data2 As DataResluts = CType(y, DataResluts)
        If Not Data1.fb_orderid = Data2.fb_orderid Then
            If Data1.fb_orderid < Data2.fb_orderid Then
                Return -1
            Else
                Return 1
            End If
        Else
            If Not Data1.qd_orderid = Data2.qd_orderid Then
                If Data1.qd_orderid < Data2.qd_orderid Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                ' Trimming makes leading and trailing spaces irrelevant, so " A" and "A" tie here
                ' and fall through to qdde_orderid; the text order follows the project's Option
                ' Compare setting.
                If Not Trim(Data1.value_orderid) = Trim(Data2.value_orderid) Then
                    If Trim(Data1.value_orderid) < Trim(Data2.value_orderid) Then
                        Return -1
                    Else
                        Return 1
                    End If
                Else
                    If Not Data1.qdde_orderid = Data2.qdde_orderid Then
                        If Data1.qdde_orderid < Data2.qdde_orderid Then
                            Return -1
                        Else
                            Return 1
                        End If
                    Else
                        If Not Data1.de_orderid = Data2.de_orderid Then
                            If Data1.de_orderid < Data2.de_orderid Then
                                Return -1
                            Else
                                Return 1
                            End If
                        Else
                            ' CInt gives numeric order, so if floorfrom holds text, "9" sorts
                            ' before "10", which text comparison would reverse; a value that
                            ' cannot convert raises an exception mid-sort.
                            If Not CInt(Data1.floorfrom) = CInt(Data2.floorfrom) Then
                                If CInt(Data1.floorfrom) < CInt(Data2.floorfrom) Then
                                    Return -1
                                Else
                                    Return 1
                                End If
                            Else
                                If Not Data1.Gj_name = Data2.Gj_name Then
                                    If Data1.Gj_name < Data2.Gj_name Then
                                        Return -1
                                    Else
                                        Return 1
                                    End If
                                Else
                                    If Not Data1.ps_orderid = Data2.ps_orderid Then
                                        If Data1.ps_orderid < Data2.ps_orderid Then
                                            Return -1
                                        Else
                                            Return 1
                                        End If
                                    Else

                                        ' A tie on every key returns 0, and because Array.Sort is
                                        ' not stable, such records may end up in any relative
                                        ' order.
                                        Return 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
End Class
