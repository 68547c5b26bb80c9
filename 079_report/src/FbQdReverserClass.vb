' Orders DataResluts records for sorts that take an IComparer, such as Array.Sort, by comparing
' seven fields in turn. Each field is consulted only when all earlier ones are equal. Every field
' sorts ascending: the smaller value returns -1 and the larger returns 1. Zero is returned only
' when all seven fields match.
Imports SqlDB
Imports SqlDB.DbSqlTable
Public Class FbQdReverserClass
    Implements System.Collections.IComparer
    ''' <summary>
    ''' Both arguments must be DataResluts, because DirectCast throws InvalidCastException for any
    ''' other type rather than converting it.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Order1 As DataResluts = Nothing
        Dim Order2 As DataResluts = Nothing

        Order1 = DirectCast(x, DataResluts)
        Order2 = DirectCast(y, DataResluts)

        ' fb_orderid is the first key, so a difference here decides the result whatever the later
        ' fields hold.
        If Order1.fb_orderid <> Order2.fb_orderid Then  '比较主键，必要时可以添加更多的列
            If Order1.fb_orderid < Order2.fb_orderid Then
                Return 0 - 1 '-1为逆序，1为正序
            Else
                Return 0 + 1
            End If
        Else
            If Order1.qd_orderid <> Order2.qd_orderid Then  '比较主键，必要时可以添加更多的列
                If Order1.qd_orderid < Order2.qd_orderid Then
                    Return 0 - 1 '-1为逆序，1为正序
                Else
                    Return 0 + 1
                End If
            Else
                ' Remark is trimmed on both sides before comparing, so "A " and "A" count as equal
                ' and the decision passes to value.
                If Trim(Order1.remark) <> Trim(Order2.remark) Then  '比较主键，必要时可以添加更多的列
                    If Trim(Order1.remark) < Trim(Order2.remark) Then
                        Return 0 - 1 '-1为逆序，1为正序
                    Else
                        Return 0 + 1
                    End If
                Else
                    If Order1.value <> Order2.value Then  '比较主键，必要时可以添加更多的列
                        If Order1.value < Order2.value Then
                            Return 0 - 1 '-1为逆序，1为正序
                        Else
                            Return 0 + 1
                        End If
                    Else
                        ' CInt rounds to the nearest integer with halves going to even, so
                        ' floorfrom values 2.5 and 2 both become 2 and tie here.
                        If CInt(Order1.floorfrom) <> CInt(Order2.floorfrom) Then  '比较主键，必要时可以添加更多的列
                            If CInt(Order1.floorfrom) < CInt(Order2.floorfrom) Then
                                Return 0 - 1 '-1为逆序，1为正序
                            Else
                                Return 0 + 1
                            End If
                        Else
                            If Order1.Gj_name <> Order2.Gj_name Then  '比较主键，必要时可以添加更多的列
                                If Order1.Gj_name < Order2.Gj_name Then
                                    Return 0 - 1 '-1为逆序，1为正序
                                Else
                                    Return 0 + 1
                                End If
                            Else
                                If Order1.ps_orderid <> Order2.ps_orderid Then  '比较主键，必要时可以添加更多的列
                                    If Order1.ps_orderid < Order2.ps_orderid Then
                                        Return 0 - 1 '-1为逆序，1为正序
                                    Else
                                        Return 0 + 1
                                    End If
                                Else
                                    ' All seven keys are equal here, and an unstable sort such as
                                    ' Array.Sort may place such records in either order.
                                    Return 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
End Class
