' RebarEngine.ExpressValueUtility: the reading of a bar notation into a collection, as 055's column section data
' (PoleBmpDataClass: the grade and diameter of a corner or side bar from the column's 角筋/b边/h边 entry) reads it;
' written from that caller over ReinInfoAnalyClass.

Partial Public Class ExpressValueUtility
    ''' <summary>
    ''' A notation's grade and diameter, keyed LB and ZJ (a Collection's keys match whatever their case), each present
    ''' when the notation gives it: "4C25" gives LB "C" and ZJ 25. Text that isn't a notation gives an empty collection.
    ''' </summary>
    Public Shared Function GetRegexCol(ByVal gjxx As String) As Collection
        Dim col As New Collection
        Dim info As ReinInfoAnalyClass = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)
        If info Is Nothing Then Return col
        If info.lb <> "" Then col.Add(info.lb, "LB")
        If info.zj > 0 Then col.Add(info.zj, "ZJ")
        Return col
    End Function
End Class
