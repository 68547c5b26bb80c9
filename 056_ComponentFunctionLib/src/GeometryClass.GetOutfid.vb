' Collects the point indexes of several closed point lists and returns those that occur exactly
' once across all of them. Each Collection is read from its second item onward, and each item is
' cast to UserPointNew for its index. The indexes are appended into one flat array, and FilterFid
' reduces them to distinct values in first-seen order. Each distinct value is then counted against
' the flat array. If closePs is Nothing or empty, Indexs is left as passed in.
Imports GraphicsMathLib

Partial Public Class GeometryClass

    Public Shared Sub GetOutfid_New(ByVal closePs() As Collection, ByRef Indexs() As Integer)
        If closePs Is Nothing Then Exit Sub

        If closePs.Length = 0 Then Exit Sub

        Dim ti As Integer = 0
        Dim j As Integer = 0

        ' The array is sized to Count-1 slots, for items 2..Count of the 1-based Collection; a
        ' first list of Count 4 fills slots 0..2.
        Dim pointids(closePs(0).Count - 2) As Integer
        For i As Integer = 2 To closePs(0).Count
            pointids(i - 2) = CType(closePs(0)(i), UserPointNew).index
        Next
        For j = 1 To closePs.Length - 1
            Dim ti2 As Integer = pointids.Length - 1
            ' The array grows by Count-1, and item i lands at ti2+i-1: with ti2=2 and Count 5,
            ' items 2..5 go to slots 3..6.
            ReDim Preserve pointids(ti2 + closePs(j).Count - 1)
            For i As Integer = 2 To closePs(j).Count
                pointids(ti2 + i - 1) = CType(closePs(j)(i), UserPointNew).index
            Next
        Next

        Dim fids() As Integer = Nothing
        FilterFid(pointids, fids)
        Dim count As Integer = 0
        Dim cc As Integer = 0
        '取不重复的点，如果该点出现了一次则是外边线上的
        Indexs = Nothing
        count = 0
        cc = 0
        ' For example, ids [1,2,3,2,3,4] give fids [1,2,3,4] with counts 1,2,2,1, so Indexs
        ' becomes [1,4].
        For i As Integer = 0 To fids.Length - 1
            cc = 0
            For j = 0 To pointids.Length - 1
                If fids(i) = pointids(j) Then
                    cc += 1
                End If
            Next
            If cc = 1 Then
                ' If no value occurs exactly once, Indexs stays Nothing.
                If Indexs Is Nothing Then
                    ReDim Indexs(0)
                Else
                    ReDim Preserve Indexs(Indexs.Length)
                End If
                Indexs(Indexs.Length - 1) = fids(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the same steps as GetOutfid_New, with the same result.
    ''' </summary>
    Public Shared Sub GetOutfid(ByVal closePs() As Collection, ByRef Indexs() As Integer)
        If closePs Is Nothing Then Exit Sub

        If closePs.Length = 0 Then Exit Sub

        Dim ti As Integer = 0
        Dim j As Integer = 0

        Dim pointids(closePs(0).Count - 2) As Integer
        For i As Integer = 2 To closePs(0).Count
            pointids(i - 2) = CType(closePs(0)(i), UserPointNew).index
        Next
        For j = 1 To closePs.Length - 1
            Dim ti2 As Integer = pointids.Length - 1
            ReDim Preserve pointids(ti2 + closePs(j).Count - 1)
            For i As Integer = 2 To closePs(j).Count
                pointids(ti2 + i - 1) = CType(closePs(j)(i), UserPointNew).index
            Next
        Next

        Dim fids() As Integer = Nothing
        FilterFid(pointids, fids)
        Dim count As Integer = 0
        Dim cc As Integer = 0
        '取不重复的点，如果该点出现了一次则是外边线上的
        Indexs = Nothing
        count = 0
        cc = 0
        For i As Integer = 0 To fids.Length - 1
            cc = 0
            For j = 0 To pointids.Length - 1
                If fids(i) = pointids(j) Then
                    cc += 1
                End If
            Next
            If cc = 1 Then
                If Indexs Is Nothing Then
                    ReDim Indexs(0)
                Else
                    ReDim Preserve Indexs(Indexs.Length)
                End If
                Indexs(Indexs.Length - 1) = fids(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the distinct values of fids into Outfids, in order of first appearance.
    ''' </summary>
    Private Shared Sub FilterFid(ByVal fids() As Integer, ByRef Outfids() As Integer)
        If fids Is Nothing Then Exit Sub
        ReDim Outfids(0)
        Outfids(0) = fids(0)
        Dim i As Integer = 0
        For j As Integer = 1 To fids.Length - 1
            For i = 0 To Outfids.Length - 1
                If fids(j) = Outfids(i) Then
                    Exit For
                End If
            Next
            ' After the inner loop, i equals Outfids.Length only when it finished without a match,
            ' so only new values are appended.
            If i >= Outfids.Length Then
                ReDim Preserve Outfids(Outfids.Length)
                Outfids(Outfids.Length - 1) = fids(j)
            End If
        Next
    End Sub


End Class
