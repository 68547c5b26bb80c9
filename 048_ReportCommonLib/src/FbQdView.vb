Imports DevExpress.XtraTreeList

''' <summary>
''' 分部清单 and 措施清单 (bill items by section, with their floors and elements) and their quantity summaries
''' (清单工程量汇总), as 034 ChaKanForm's tabs fill them. Written from its callers (the class is not in the tree).
''' </summary>
Partial Public Class FbQdView
    Inherits ViewClass

    Private m_result, m_sgResult, m_unionResult As Collection

    ''' <summary>The tree list, the bill results, the construction (sg) results and the merged results (any may be Nothing).</summary>
    Public Sub init(tl As TreeList, qdkResultCol As Collection, sgqdkResultCol As Collection, unionQdkResultCol As Collection)
        treelist = tl
        m_result = qdkResultCol
        m_sgResult = sgqdkResultCol
        m_unionResult = unionQdkResultCol
    End Sub

    ''' <summary>Keeps the rows to show in list (ViewClass.AddCol); the construction and merged results keep their negatives.</summary>
    Public Overrides Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        AddCol(m_result, nebn, zerobn, floorbn, iscombine)
        AddCol(m_sgResult, True, zerobn, floorbn)
        AddCol(m_unionResult, True, zerobn, floorbn)
    End Sub

    ''' <summary>分部清单: per section, each bill item with its floors and elements.</summary>
    Public Sub AddFbQdTree(grouplist As ArrayList, tzbn As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean,
                           tzTableName As String, isSwl As Boolean, isZdy As Boolean)
        AddDetailTree(grouplist.Cast(Of DataResluts)(), tzbn, isContainRemark, tzTableName)
    End Sub

    ''' <summary>清单工程量汇总: per section, each bill item with its code, name, characteristics, unit and quantity.</summary>
    Public Sub AddDORLETORTree(grouplist As ArrayList, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean,
                               isContainRemark As Boolean, tzTableName As String, isZdy As Boolean, isAuto As Boolean)
        AddSummaryTree(grouplist.Cast(Of DataResluts)(), tzbn, isContainRemark, tzTableName)
    End Sub

    ''' <summary>The same summary for the rows of the given component classes only.</summary>
    Public Sub AddDORLETORTree(className() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean,
                               isContainRemark As Boolean, tzTableName As String, isZdy As Boolean, isAuto As Boolean, projectName As String)
        Dim classes As New HashSet(Of String)(If(className, New String() {}).Where(Function(c) c IsNot Nothing))
        AddSummaryTree(list.Cast(Of DataResluts)().Where(Function(d) classes.Contains(d.cptclass)), tzbn, isContainRemark, tzTableName)
    End Sub
End Class
