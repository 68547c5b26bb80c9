''' <summary>
''' The grouping by remark (按备注分组) that 034's pricing XML export (XmlFbCsQdDeClass.AddNodes) asks of the report
''' view for each division, after GetFBFZ (the division's rows) and GetQDFz (those rows by bill). Written from that
''' caller: the export merges adjacent rows of one bill number and one remark into one item, so the rows of a bill
''' and a remark must stand together.
''' </summary>
Partial Public Class ViewClass
    ''' <summary>
    ''' Hands back the rows (a bill item's rows and the quota rows under it, bill after bill) as one list: bill after
    ''' bill in the order they come, within a bill each remark in the order it first comes, the rows of one remark in
    ''' the order they come. A quota row belongs to the bill of its parent_no. Returns False without a list.
    ''' </summary>
    Public Function GetRemarkFZ(list As ArrayList, ByRef relist As ArrayList) As Boolean
        relist = Nothing
        If list Is Nothing Then Return False
        relist = New ArrayList
        For Each bill In list.Cast(Of DataResluts)().GroupBy(Function(d) If(IsQuota(d), d.parent_no, If(d.pro IsNot Nothing AndAlso d.pro.Contains("清单"), d.qd_no, "")))
            For Each remark In bill.GroupBy(Function(d) If(d.remark, ""))
                relist.AddRange(remark.ToList())
            Next
        Next
        Return True
    End Function
End Class
