Imports DevExpress.XtraTreeList

''' <summary>
''' 分部清单定额 and 措施清单定额 (bill items with the quota items under them, by section) and their quantity
''' summaries, as 034 ChaKanForm's tabs fill them. Written from its callers (the class is not in the tree).
''' </summary>
Public Class FbQdDeView
    Inherits ViewClass

    ''' <summary>The window's lap-quota collection (区分底筋搭接和顶筋标准搭接), handed on with the view; nothing here reads it.</summary>
    Public colQDDEDJ As New Collection
    Private ReadOnly m_sources As New List(Of Collection)

    ''' <summary>
    ''' The tree list and the result collections: bills, quotas, their construction (sg) results, their merged results
    ''' and two more (any may be Nothing).
    ''' </summary>
    Public Sub init(tl As TreeList, qdkResultCol As Collection, dekResultCol As Collection, sgqdkResultCol As Collection,
                    sgDekResultCol As Collection, unionQdkResultCol As Collection, unionDekResultCol As Collection,
                    otherQdResultCol As Collection, otherDeResultCol As Collection)
        treelist = tl
        m_sources.Clear()
        m_sources.AddRange({qdkResultCol, dekResultCol, sgqdkResultCol, sgDekResultCol, unionQdkResultCol, unionDekResultCol,
                            otherQdResultCol, otherDeResultCol})
    End Sub

    ''' <summary>Keeps the rows to show in list (ViewClass.AddCol); all but the first two collections keep their negatives.</summary>
    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        For i = 0 To m_sources.Count - 1
            AddCol(m_sources(i), nebn OrElse i >= 2, zerobn, floorbn, i < 2 AndAlso iscombine)
        Next
    End Sub

    ''' <summary>分部清单定额: per section, each bill item and the quota items under it, with their floors and elements.</summary>
    Public Sub AddFbQdDeTree(grouplist As ArrayList, tzbn As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean,
                             tzTableName As String, isSwl As Boolean, isZdy As Boolean)
        AddDetailTree(grouplist.Cast(Of DataResluts)(), tzbn, isContainRemark, tzTableName)
    End Sub

    ''' <summary>清单定额工程量汇总: per section, each bill item and its quota items with code, name, characteristics, unit and quantity.</summary>
    Public Sub AddDORLETORTree(grouplist As ArrayList, tzbn As Boolean, isbmcp As Boolean, isdwhs As Boolean,
                               isContainRemark As Boolean, tzTableName As String, isZdy As Boolean, isAuto As Boolean)
        AddSummaryTree(grouplist.Cast(Of DataResluts)(), tzbn, isContainRemark, tzTableName)
    End Sub
End Class
