' Loads a report form's filter lists from t_DataDictionaryCode (code 1006 for hidden component
' types, 1007 for unreported types, 1008 for types needing calculation here), fetches the initial
' statistics through ReportCommonLib, binds the tree, repaints and loads floor data. The two
' filter dictionaries must be filled before the statistics query and the tree binding that consume
' them. The floor collection and the calculation-name dictionary are also assigned to
' ReportCommonLib.ViewClass fields, so library code works from the same lookups. Closing the form
' clears those lookups and every result collection. The remaining helpers walk tree nodes to reset
' colours, gather distinct leaf texts, and measure expanded depth.
Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    Private WithEvents tlCharacter_cs As DevExpress.XtraTreeList.TreeList

    '----------------------------------------------------------------------------------

    Private Sub ChaKanForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '不显示的构件类型
        GetNotShowClassname(m_dicNotShowResultClassname)
        '不统计的构件类型
        GetNotShowType(m_dicNotShowResultType)
        ' Read from the checkbox before binding, because BindFBName_Auto receives this flag to
        ' decide whether zero results appear.
        s_isShowZero = chkShowZero.Checked
        ' Set before RepaintData further down, so the repaint runs with this flag already True.
        s_isAfterArrangement = True

        '查询构件的最初的统计结果
        Dim getR1 As New ReportCommonLib.GetDataClass
        ' Runs after GetNotShowClassname so the hidden-class filter is already populated; the call
        ' receives mode, that filter and twelve auto result collections covering the plain, sg and
        ' union groups.
        getR1.GetDataResluts_AutoQDDE(mode, m_dicNotShowResultClassname, autoQdkResultCol, autoDekResultCol, autoCsqdResultcol, autoCsdeResultCol, autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol, autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol)

        '获取单构件的结果集合
        GetSingleName()
        ' Uses the unreported-type dictionary loaded above by GetNotShowType.
        BindFBName_Auto(m_dicNotShowResultType, s_isShowZero, tvFBName_auto)

        RepaintData()

        '楼层
        Dim form3 As New FloorFilterFrm()
        floorCol = form3.GetFloorData()
        ' Shared with ReportCommonLib.ViewClass so library code sees the same floor list.
        ReportCommonLib.ViewClass.floorCol = floorCol

        '获取需要计算的构件名称
        InitNeedCalcCountitem()
        FloorFilterFrm.s_indexFlag = 1
        ReportCommonLib.PubJssClass.GetMode(mode)

        ' Setting Parent to Nothing removes the page from its TabControl, hiding it; assigning a
        ' TabControl to Parent again brings it back.
        TabPage2.Parent = Nothing
        TabPage4.Parent = Nothing
        TabPage5.Parent = Nothing
        TabPage6.Parent = Nothing

        ' Cleared only after all initialisation, per the existing flag comment for the
        ' index-change event.
        m_firstLoad = False 'indexChange事件标识
    End Sub


    '获取不显示的构件类型,这些构件类型不添加
    Private Sub GetNotShowClassname(ByRef dicNotShowResultClassname As Dictionary(Of String, String))
        ' Cleared first so a repeat call does not keep old entries; if the query fails or returns
        ' no rows, the dictionary stays empty and no class is hidden.
        dicNotShowResultClassname.Clear()
        Dim szsql As String = "select * from t_DataDictionaryCode where DICCode=1006"  '1006表示不显示的构件类型
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(szsql, ds, "") Then
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then

            Else
                For Each r As DataRow In ds.Tables(0).Rows
                    ' Null or blank DICCONTENT rows are skipped, and the text serves as both key
                    ' and value, so duplicate rows collapse into one entry.
                    If IsDBNull(r("DICCONTENT")) OrElse String.IsNullOrWhiteSpace(r("DICCONTENT").ToString()) Then Continue For
                    If Not dicNotShowResultClassname.ContainsKey(r("DICCONTENT").ToString()) Then
                        dicNotShowResultClassname.Add(r("DICCONTENT").ToString(), r("DICCONTENT").ToString())
                    End If
                Next
            End If
        End If
    End Sub


    '获取不统计的构件类型
    Private Sub GetNotShowType(ByRef dicNotShowResultType As Dictionary(Of String, String))

        ' Same rules as GetNotShowClassname, applied to dictionary code 1007.
        dicNotShowResultType.Clear()
        Dim szsql As String = "select * from t_DataDictionaryCode where DICCode=1007"  '1007表示不统计的构件类型
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(szsql, ds, "") Then
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then

            Else
                For Each r As DataRow In ds.Tables(0).Rows
                    If IsDBNull(r("DICCONTENT")) OrElse String.IsNullOrWhiteSpace(r("DICCONTENT").ToString()) Then Continue For
                    If Not dicNotShowResultType.ContainsKey(r("DICCONTENT").ToString()) Then
                        dicNotShowResultType.Add(r("DICCONTENT").ToString(), r("DICCONTENT").ToString())
                    End If
                Next
            End If
        End If
    End Sub

    '获取需要计算的构件名称
    Private Sub InitNeedCalcCountitem()
        gjNameCol.Clear()
        Dim szsql As String = "select * from t_DataDictionaryCode where DICCode=1008" '1008表示需要计算的构件类型
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(szsql, ds, "") Then
            ' Only the table's presence is checked here; an empty table simply loops zero times.
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                For Each dr As DataRow In ds.Tables(0).Rows
                    Dim itementNameID As String = dr("itementCodes").ToString()
                    Dim itementName As String = dr("itementName").ToString()
                    If String.IsNullOrWhiteSpace(itementNameID) OrElse String.IsNullOrWhiteSpace(itementName) Then Continue For
                    If Not IsNeedCalcType(itementNameID) Then Continue For  '判断该单构件在后端没有进行统计，不用前端统计
                    ' The key joins code and name, e.g. code "120" with name "Beam" gives
                    ' "120Beam", so one name under two codes yields two entries whose value is the
                    ' bare name.
                    If Not gjNameCol.ContainsKey(itementNameID + itementName) Then gjNameCol.Add(itementNameID + itementName, itementName)
                Next
            End If
        End If

        ' These two fixed entries are added whatever the query returned, keyed by the class string
        ' repeated twice, so gjNameCol is never empty when it is published.
        If Not gjNameCol.ContainsKey(ReportCommonLib.PubJssClass.sgCptClass + ReportCommonLib.PubJssClass.sgCptClass) Then gjNameCol.Add(ReportCommonLib.PubJssClass.sgCptClass + ReportCommonLib.PubJssClass.sgCptClass, ReportCommonLib.PubJssClass.sgCptClass)
        If Not gjNameCol.ContainsKey(ReportCommonLib.PubJssClass.unionCptClass + ReportCommonLib.PubJssClass.unionCptClass) Then gjNameCol.Add(ReportCommonLib.PubJssClass.unionCptClass + ReportCommonLib.PubJssClass.unionCptClass, ReportCommonLib.PubJssClass.unionCptClass)
        ' Published to ViewClass after both fixed entries are in place.
        ReportCommonLib.ViewClass.dicGjName = gjNameCol

    End Sub

    '判断该单构件在后端没有进行统计，不用前端统计
    Private Function IsNeedCalcType(curType As String) As Boolean
        ' Codes in this list return False and are left out of gjNameCol; any other code, including
        ' one not known here, returns True, e.g. "151" gives False and "120" gives True.
        Dim beSubtractArr1 As String() = New String() {"100", "110", "151", "152", "143", "144", "147", "200", "160", "204", "291", "110", "142"}
        Dim beSubtractlst1 As New ArrayList(beSubtractArr1)
        If beSubtractlst1.Contains(curType) Then Return False
        Return True

    End Function

    '关闭窗体时，清空数据
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '关闭找查询窗体
        isShow = True
        gjNameCol.Clear()
        floorCol.Clear()

        '清空所有的数据
        qdkResultCol.Clear()
        DekResultCol.Clear()
        CsqdResultcol.Clear()
        CsdeResultCol.Clear()
        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()
        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()
        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()
        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()

        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()
        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()

        swlResultCol.Clear()

        zdyQDUnionqdkResultCol.Clear()
        zdyQDUnionDekResultCol.Clear()
        zdyQDUnionCsqdResultcol.Clear()
        zdyQDUnionCsdeResultCol.Clear()
        swlQDResultCol.Clear()

    End Sub


    '设置颜色
    Private Sub SetColor(ByVal node As TreeNode)
        ' Only descendants are recoloured, depth-first; the node passed in keeps its own
        ' BackColor.
        If node.Nodes.Count = 0 Then
            Return
        Else
            For idx1 As Integer = 0 To node.Nodes.Count - 1
                Dim node2 As TreeNode = node.Nodes(idx1)
                node2.BackColor = Color.White
                If node2.Nodes.Count <> 0 Then
                    SetColor(node2)
                End If
            Next
        End If
    End Sub
    '添加构件名称
    Private Sub AddClassName(ByVal pnode As TreeNode, ByRef classname() As String)
        ' Depth-first walk that appends each leaf's text to classname and recurses into nodes that
        ' have children.
        For num As Integer = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes(num).Nodes.Count = 0 Then

                ' The first leaf creates a one-element array without a duplicate check; later
                ' leaves skip texts already present and grow the array by one.
                If classname Is Nothing Then
                    ReDim classname(0)
                Else
                    If classname.Contains(pnode.Nodes(num).Text) Then
                        Continue For
                    End If
                    ReDim Preserve classname(classname.Length)
                End If
                classname(classname.Length - 1) = pnode.Nodes(num).Text
            Else

                AddClassName(pnode.Nodes(num), classname)
            End If
        Next

    End Sub


    '获取 treelists的层数
    Private Function GetLevel(ByVal data As DevExpress.XtraTreeList.TreeList) As Integer
        ' Iterative depth-first traversal over every node, collapsed branches included; the result
        ' is one more than the deepest level holding an expanded node that has children, e.g. an
        ' expanded level-1 parent gives 2.
        If data.Nodes.Count = 0 Then Return 0
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = data.Nodes(0)
        Dim Num As Integer = 0
        ' itemIdx records the current sibling index at each level, so it needs a slot for the
        ' tree's deepest level.
        itemIdx(node.Level) = 0
        Do While 1 = 1
            ' A nonzero child count converts to True here.
            If node.Nodes.Count Then

                If node.Expanded Then
                    If Num <= node.Level Then

                        Num = node.Level + 1
                    End If
                End If
            End If

            If node.Nodes.Count > 0 Then
                node = node.Nodes(0)
                itemIdx(node.Level) = 0
            Else
                ' Backtracking: when the last sibling at a level is done, climb to the parent and
                ' try its next sibling.
                Dim beforenode = node.ParentNode
                Do While 1 = 1
                    If node.Level = 0 Then
                        ' The walk ends only after the last root node's subtree is finished.
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            Return Num
                        Else
                            itemIdx(0) += 1
                            node = data.Nodes(itemIdx(0))
                            Exit Do
                        End If
                    Else
                        If itemIdx(node.Level) = beforenode.Nodes.Count - 1 Then
                            node = beforenode
                            beforenode = node.ParentNode
                        Else
                            itemIdx(node.Level) += 1
                            node = beforenode.Nodes(itemIdx(node.Level))
                            Exit Do
                        End If
                    End If

                Loop

            End If
        Loop
    End Function

End Class
