''' <summary>
''' The bill summary of 021's water-supply report window (ChaKanReportForm: 工程量清单 and 台账 tabs, their export),
''' written from its callers: the summary layout of the second-level sections (二级分项) it names, and the rows behind
''' each item, keyed by section name and item code, that the window lists when an item is clicked.
''' </summary>
Partial Public Class FbQdView

    ''' <summary>The rows of each item of the last water summary, keyed by section name (fb_name) and item code joined.</summary>
    Public m_dicDataResultKeyIsFBNameAndXmbh As New Dictionary(Of String, ArrayList)

    ''' <summary>
    ''' 工程量清单汇总 of the given second-level sections (fb_name): per section, each item with its number, code, name,
    ''' characteristics, unit and quantity; m_dicDataResultKeyIsFBNameAndXmbh gets each item's rows.
    ''' </summary>
    Public Sub AddWaterDORLETORTree(className() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean,
                                    isContainRemark As Boolean, tzTableName As String, isZdy As Boolean, isAuto As Boolean,
                                    projectName As String, isZero As Boolean, singleName As String)
        Dim sections As New HashSet(Of String)(If(className, New String() {}).Where(Function(c) c IsNot Nothing))
        Dim rows = list.Cast(Of DataResluts)().Where(Function(d) sections.Contains(If(d.fb_name, ""))).ToList()
        AddSummaryTree(rows, tzbn, isContainRemark, tzTableName)
        If m_dicDataResultKeyIsFBNameAndXmbh Is Nothing Then Return
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        For Each g In rows.GroupBy(Function(d) If(d.fb_name, "") & d.qd_no)
            m_dicDataResultKeyIsFBNameAndXmbh(g.Key) = New ArrayList(g.ToList())
        Next
    End Sub
End Class
