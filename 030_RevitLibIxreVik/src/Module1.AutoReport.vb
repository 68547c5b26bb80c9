' The member of Module1 that 021 AutoReport's water-supply report window (ChaKanReportForm) reads.
Partial Public Module Module1
    ''' <summary>
    ''' The project's kind as the template 项目信息 names it (an item's name): the report lists that kind's second-level
    ''' sections (二级分项) first, in the template's order. Nothing in the tree sets it; empty, every section is sorted
    ''' by name.
    ''' </summary>
    Public m_clFBXM As String = ""
End Module
