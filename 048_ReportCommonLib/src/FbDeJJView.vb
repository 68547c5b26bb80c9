Imports DevExpress.XtraTreeList

''' <summary>
''' 分部定额计价 and 措施定额计价 (quota items by section, with their floors and elements) and the quota quantity
''' summaries (分部定额工程量), as 034 ChaKanForm's tabs fill them. Written from its callers (the class is not in the tree).
''' </summary>
Public Class FbDeJJView
    Inherits ViewClass

    Private m_result, m_sgResult, m_unionResult As Collection

    ''' <summary>The tree list, the quota results, the construction (sg) results and the merged results (any may be Nothing).</summary>
    Public Sub init(tl As TreeList, dekResultCol As Collection, sgDekResultCol As Collection, unionDekResultCol As Collection)
        treelist = tl
        m_result = dekResultCol
        m_sgResult = sgDekResultCol
        m_unionResult = unionDekResultCol
    End Sub

    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        AddCol(m_result, nebn, zerobn, floorbn, iscombine)
        AddCol(m_sgResult, True, zerobn, floorbn)
        AddCol(m_unionResult, True, zerobn, floorbn)
    End Sub

    ''' <summary>分部定额计价: per section, each quota item (numbered on its own) with its floors and elements.</summary>
    Public Sub AddTree(grouplist As ArrayList)
        AddDetailTree(grouplist.Cast(Of DataResluts)().Select(AddressOf AsOwnItem), False, False, "")
    End Sub

    ''' <summary>分部定额工程量: per section, each quota item with its code, name, unit and quantity; nebn keeps negative totals.</summary>
    Public Sub AddDorletorTree(grouplist As ArrayList, nebn As Boolean)
        Dim rows = grouplist.Cast(Of DataResluts)().Select(AddressOf AsOwnItem).ToList()
        Dim kept = rows.GroupBy(Function(d) d.qd_no & "|" & d.qd_na & "|" & d.dw).
            Where(Function(g) nebn OrElse g.Sum(AddressOf Quantity) >= 0).SelectMany(Function(g) g)
        AddSummaryTree(kept, False, False, "")
    End Sub

    ''' <summary>In the quota reports a quota item stands on its own, not under its bill item.</summary>
    Private Shared Function AsOwnItem(d As DataResluts) As DataResluts
        d.parent_no = ""
        Return d
    End Function
End Class
