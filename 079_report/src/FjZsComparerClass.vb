''' <summary>
''' 房间装饰工程量表比较
''' </summary>
Public Class FjZsComparerClass
    Implements System.Collections.IComparer

    ''' <summary>
    ''' 主sheet表比较函数
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Both arguments are converted to ZsHzDs on assignment, so this comparer only works on
        ' lists that hold ZsHzDs items.
        Dim xI As ZsHzDs = x
        Dim yI As ZsHzDs = y

        ' Keys are checked in priority order and the first key that differs decides the result,
        ' which is always -1 or 1 however far apart the values are; 0 is returned only when every
        ' key matches.
        If (xI.cpt_orderid <> yI.cpt_orderid) Then
            If (xI.cpt_orderid < yI.cpt_orderid) Then Return -1
            Return 1
        End If

        If xI.gj_id <> yI.gj_id Then
            If (xI.gj_id < yI.gj_id) Then Return -1
            Return 1
        End If

        ' Leading and trailing spaces are trimmed before the comparison, so " A1" and "A1" count
        ' as equal here and fall through to the next key.
        If (Trim(xI.parent_no) <> Trim(yI.parent_no)) Then
            If Trim(xI.parent_no) < Trim(yI.parent_no) Then Return -1
            Return 1
        End If

        If (xI.qdde_orderid <> yI.qdde_orderid) Then
            If (xI.qdde_orderid < yI.qdde_orderid) Then Return -1
            Return 1
        End If

        If (xI.qdde_orderid <> yI.qdde_orderid) Then
            If (xI.qdde_orderid < yI.qdde_orderid) Then Return -1
            Return 1
        End If

        If (xI.count_id <> yI.count_id) Then
            If (xI.count_id < yI.count_id) Then Return -1
            Return 1
        End If

        ' Both floorfrom values go through CInt, so the ordering is between the converted
        ' integers.
        If CInt(xI.floorfrom) <> CInt(yI.floorfrom) Then
            If (CInt(xI.floorfrom) < CInt(yI.floorfrom)) Then Return -1
            Return 1
        End If

        If (xI.ps_orderid <> yI.ps_orderid) Then
            If (xI.ps_orderid < yI.ps_orderid) Then Return -1
            Return 1
        End If

        Return 0
    End Function


End Class
