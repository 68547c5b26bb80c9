'按备注排序
Public Class OrderDataRemark
    Implements IComparer
    ''' <summary>
    ''' Maps remark keys to a sort direction, where 0 means descending and any other value
    ''' ascending; keys are tried in the order this dictionary enumerates them, so the first key
    ''' whose values differ decides the result.
    ''' </summary>
    Private dicOrderProperty As New Dictionary(Of String, Integer)
    Public Sub New(ByVal dicColumnOrder As Dictionary(Of String, Integer))
        ' Keeps the caller's dictionary itself, so changes the caller makes to it later also
        ' change how items sort.
        dicOrderProperty = dicColumnOrder
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim o1 As DataResluts = CType(x, DataResluts)
        Dim o2 As DataResluts = CType(y, DataResluts)
        Dim dic1 As New Dictionary(Of String, String)
        Dim dic2 As New Dictionary(Of String, String)
        ' Null remarks are replaced on the items themselves, so sorting changes the compared
        ' objects.
        If o1.remark Is Nothing Then o1.remark = ""
        If o2.remark Is Nothing Then o2.remark = ""
        ' A remark holds segments split by ∑, each a key∈value pair; "a∈1∑b∈2" gives a→1 and b→2.
        ' A segment without ∈ maps its text to an empty value, and a repeated key keeps its first
        ' value.
        Dim so1 As String() = o1.remark.Split("∑"c)
        For Each s As String In so1
            If String.IsNullOrEmpty(s) = True Then
                Continue For
            End If
            Dim ss As String() = s.Split("∈"c)
            If dic1.ContainsKey(ss(0)) Then
                Continue For
            End If
            If ss.Length < 2 Then
                dic1.Add(ss(0), "")
            Else
                dic1.Add(ss(0), ss(1))
            End If
        Next
        Dim so2 As String() = o2.remark.Split("∑"c)
        For Each s As String In so2
            If String.IsNullOrEmpty(s) = True Then
                Continue For
            End If
            Dim ss As String() = s.Split("∈"c)
            If dic2.ContainsKey(ss(0)) Then
                Continue For
            End If
            If ss.Length < 2 Then
                dic2.Add(ss(0), "")
            Else
                dic2.Add(ss(0), ss(1))
            End If
        Next
        For Each kv As KeyValuePair(Of String, Integer) In dicOrderProperty
            Dim value As String = kv.Key
            Dim v1 As String = ""
            Dim v2 As String = ""
            ' A key that is absent on one side compares as an empty string against the other
            ' side's value.
            If dic1.ContainsKey(value) Then
                v1 = dic1(value)
            End If
            If dic2.ContainsKey(value) Then
                v2 = dic2(value)
            End If
            If String.IsNullOrEmpty(v1) = True AndAlso String.IsNullOrEmpty(v2) = True Then
                Continue For
            End If
            ' Values compare as trimmed text, so "10" sorts before "9". With direction 0, v1 "5"
            ' against v2 "3" returns -1 and puts o1 first. Values that are equal after trimming
            ' move on to the next key.
            If kv.Value = 0 Then
                If Trim(v1) > Trim(v2) Then
                    Return -1
                ElseIf Trim(v1) < Trim(v2) Then
                    Return 1
                End If
            Else
                If Trim(v1) > Trim(v2) Then
                    Return 1
                ElseIf Trim(v1) < Trim(v2) Then
                    Return -1
                End If
            End If

        Next

        ' When no configured key separates the items, the trimmed qd_no and then the whole trimmed
        ' remark decide, both ascending.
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
            End If
        End If
        Return 0
    End Function
End Class
