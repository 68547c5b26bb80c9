' Fills the form's tree lists with summaries of stage results. Two loaders build a StageView over
' a tree list and a set of result collections, guarded by load-once flags, and show a marquee
' progress indicator while they work. Three material loaders flatten a two-level dictionary of
' StageRationData collections, group the items by material name, total each group and add one
' numbered row per material. The filtered variants pick items by the category looked up in
' m_dicCLBKeyIsID, and the last one evaluates each item's formula through Compute and sorts groups
' with MaterialCategoryOrder. The helpers at the end rank material categories for sorting.
Imports BaseControlLib.Progress
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports ReportCommonLib
Imports TJReportData

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form


    Private Sub LoadGCLSWL()
        ' The flag is set before any work, so later calls return at once whether or not this load
        ' finished; the tree is rebuilt only after other code clears SWLGCL_FBQDIsLoad.
        If SWLGCL_FBQDIsLoad Then Return
        SWLGCL_FBQDIsLoad = True

        ' MarqueeProgress is closed in the Finally block, so the indicator goes away even when
        ' loading throws.
        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo("正在加载...")
            ' A fresh StageView is built on each load and given the form's stage and section
            ' lookup collections before init.
            Dim stageView As New StageView
            stageView.m_colStagenameKeyIsId = m_colStagenameKeyIsId
            stageView.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname

            Me.tlSwlHz.Nodes.Clear()

            ' m_isQDRule chooses the third argument: swlQDResultCol when set, swlResultCol
            ' otherwise. The slots this tree does not use get empty collections.
            If m_isQDRule Then
                stageView.init(Me.tlSwlHz, fbQdList, swlQDResultCol, sgqdkResultCol, New Collection, New Collection, New Collection, New Collection, New Collection, New Collection)
            Else
                stageView.init(Me.tlSwlHz, fbQdList, swlResultCol, sgqdkResultCol, New Collection, New Collection, New Collection, New Collection, New Collection, New Collection)
            End If

            ' DataInsert runs only while IsswlDORLETORFirst is True, and the flag is cleared right
            ' after. It therefore runs at most once until other code sets the flag again, while
            ' the tree is built from stageView.list on every load.
            If IsswlDORLETORFirst Then
                stageView.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                IsswlDORLETORFirst = False
            End If

            stageView.AddDORLETORTree(stageView.list)
        Finally
            MarqueeProgress.close()
        End Try
    End Sub

    Private Sub LoadGCLQDDE()
        ' Same load-once rule as LoadGCLSWL, keyed on DORLETOR_FBQdDeIsLoad instead.
        If DORLETOR_FBQdDeIsLoad Then Return
        DORLETOR_FBQdDeIsLoad = True

        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo("正在加载...")

            Dim stageView As New StageView
            stageView.m_colStagenameKeyIsId = m_colStagenameKeyIsId
            stageView.m_colSectionNameKeyIsClassname = m_colSectionNameKeyIsClassname
            Me.tlQddeHz.Nodes.Clear()
            ' Four result collections are filled here: qdkResultCol, DekResultCol, CsqdResultcol
            ' and CsdeResultCol.
            stageView.init(Me.tlQddeHz, fbQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, New Collection, New Collection, New Collection, New Collection)

            If isFbQdDEFirst Then
                stageView.DataInsert(False, False, False, chkGirderCombine.Checked, chkFilter.Checked)
                isFbQdDEFirst = False
            End If

            ' Unlike LoadGCLSWL, the tree is built with the extra True argument and the current
            ' state of rbtnBmcph.
            stageView.AddDORLETORTree(stageView.list, True, rbtnBmcph.Checked)
        Finally
            MarqueeProgress.close()
        End Try
    End Sub


    ''' <summary>
    ''' 加载材料汇总
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRationHZ(ByVal dicData As Dictionary(Of String, Dictionary(Of String, Collection)), ByRef tlData As DevExpress.XtraTreeList.TreeList)
        ' Missing or empty input returns before the tree is cleared, so tlData keeps whatever rows
        ' it already had.
        If dicData Is Nothing OrElse dicData.Count = 0 Then
            Return
        End If

        tlData.Nodes.Clear()
        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo("正在加载...")

            Dim dicTemp As Dictionary(Of String, Collection) = New Dictionary(Of String, Collection)
            Dim colSingleRation As Collection = Nothing

            ' Flattens both dictionary levels and groups every StageRationData by rationName, so
            ' items with the same name under different outer or inner keys end up in one
            ' collection. Every element must be a StageRationData, or the loop's cast throws.
            For Each dic As Dictionary(Of String, Collection) In dicData.Values
                For Each col As Collection In dic.Values
                    For Each stageRation As StageRationData In col
                        If dicTemp.ContainsKey(stageRation.rationName) Then
                            colSingleRation = dicTemp.Item(stageRation.rationName)
                        Else
                            colSingleRation = New Collection
                            dicTemp.Add(stageRation.rationName, colSingleRation)
                        End If
                        colSingleRation.Add(stageRation)
                    Next
                Next
            Next

            If dicTemp.Count > 0 Then
                Dim index As Integer = 0
                For Each col As Collection In dicTemp.Values
                    If col Is Nothing OrElse col.Count = 0 Then Continue For
                    index = index + 1
                    ' Each group gives one row of five strings: the running number, then name,
                    ' standard and unit from the group's first item (Collection is 1-based), then
                    ' the total of rationSum. For example, items A 2.5, B 1 and A 3 give row A
                    ' with 5.5 and row B with 1.
                    Dim sTemp(4) As String
                    sTemp(0) = index
                    sTemp(1) = CType(col.Item(1), StageRationData).rationName
                    sTemp(2) = CType(col.Item(1), StageRationData).rationStander
                    sTemp(3) = CType(col.Item(1), StageRationData).rationUnit
                    Dim rationhl As Double = 0
                    For Each surfaceRation As StageRationData In col
                        rationhl = rationhl + surfaceRation.rationSum
                    Next
                    sTemp(4) = rationhl
                    tlData.Nodes.Add(sTemp)
                Next
            End If
        Finally
            MarqueeProgress.close()
        End Try
    End Sub


    ''' <summary>
    ''' 加载材料汇总
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRationHZWithCondition(ByVal dicData As Dictionary(Of String, Dictionary(Of String, Collection)), ByVal condition As String, isShowMaterialSPT As Boolean, isShowMaterialBCP As Boolean, ByRef tlData As DevExpress.XtraTreeList.TreeList)
        ' As in LoadRationHZ, missing or empty input leaves the existing rows untouched.
        If dicData Is Nothing OrElse dicData.Count = 0 Then
            Return
        End If

        tlData.Nodes.Clear()
        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo("正在加载...")

            Dim dicTemp As Dictionary(Of String, Collection) = New Dictionary(Of String, Collection)
            Dim colSingleRation As Collection = Nothing

            ' Same grouping by rationName as LoadRationHZ.
            For Each dic As Dictionary(Of String, Collection) In dicData.Values
                For Each col As Collection In dic.Values
                    For Each stageRation As StageRationData In col
                        If dicTemp.ContainsKey(stageRation.rationName) Then
                            colSingleRation = dicTemp.Item(stageRation.rationName)
                        Else
                            colSingleRation = New Collection
                            dicTemp.Add(stageRation.rationName, colSingleRation)
                        End If
                        colSingleRation.Add(stageRation)
                    Next
                Next
            Next

            If dicTemp.Count > 0 Then
                Dim index As Integer = 0
                For Each col As Collection In dicTemp.Values
                    If col Is Nothing OrElse col.Count = 0 Then Continue For
                    ' The number is assigned after the zero-sum check below, so materials dropped
                    ' there use up no number.
                    Dim sTemp(4) As String
                    sTemp(1) = CType(col.Item(1), StageRationData).rationName
                    sTemp(2) = CType(col.Item(1), StageRationData).rationStander
                    sTemp(3) = CType(col.Item(1), StageRationData).rationUnit

                    Dim rationhl As Double = 0
                    For Each surfaceRation As StageRationData In col
                        ' With MaterialRatioCategory every item counts. With any other condition,
                        ' an item counts only when its rationID is in m_dicCLBKeyIsID and that
                        ' entry's CLLB equals the condition.
                        If condition = MaterialRatioCategory Then
                            rationhl = rationhl + surfaceRation.rationSum
                        Else
                            If m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationID) AndAlso m_dicCLBKeyIsID(surfaceRation.rationID).CLLB = condition Then

                                '如果材质子顶升支撑平台类型，则特殊处理
                                If condition = MaterialCXTJZCPT AndAlso surfaceRation.rationParentId <> -1 AndAlso m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationParentId) Then
                                    ' For MaterialCXTJZCPT items whose parent is known, the
                                    ' parent's category decides. When isShowMaterialSPT is set it
                                    ' wins and admits only SPT parents; otherwise
                                    ' isShowMaterialBCP admits only BCP parents; with both off the
                                    ' item is dropped. Items with rationParentId -1 or an unknown
                                    ' parent are still counted.
                                    Dim parentCategory As String = m_dicCLBKeyIsID(surfaceRation.rationParentId).CLLB
                                    Dim isAdd As Boolean = False
                                    If isShowMaterialSPT Then
                                        If parentCategory = MaterialCategorySPT Then
                                            isAdd = True
                                        End If
                                    ElseIf isShowMaterialBCP Then
                                        If parentCategory = MaterialCategoryBCP Then
                                            isAdd = True
                                        End If
                                    End If
                                    If isAdd = False Then
                                        ' Continue For moves on to the next item of the inner
                                        ' loop, so this item adds nothing to the total.
                                        Continue For
                                    End If
                                End If

                                rationhl = rationhl + surfaceRation.rationSum
                            End If
                        End If

                    Next
                    ' A material whose items were all filtered out sums to 0 and gets no row.
                    If rationhl <> 0 Then
                        index = index + 1
                        sTemp(0) = index
                        sTemp(4) = rationhl
                        tlData.Nodes.Add(sTemp)
                    End If
                Next
            End If
        Finally
            MarqueeProgress.close()
        End Try
    End Sub

    ''' <summary>
    ''' This overload differs from the other in three ways. Items must pass IsNeedSum against
    ''' tlSource, amounts come from evaluating rationFormula with Compute rather than from
    ''' rationSum, and totals are rounded to m_resultRoundCount places.
    ''' </summary>
    Private Sub LoadRationHZWithCondition(ByVal dicData As Dictionary(Of String, Dictionary(Of String, Collection)), ByVal condition As String, isShowMaterialSPT As Boolean, isShowMaterialBCP As Boolean, ByVal tlSource As DevExpress.XtraTreeList.TreeList, ByRef tlData As DevExpress.XtraTreeList.TreeList)
        If dicData Is Nothing OrElse dicData.Count = 0 Then
            Return
        End If
        tlData.Nodes.Clear()
        MarqueeProgress.Start()
        Try
            MarqueeProgress.SetTipInfo("正在加载...")

            Dim dicTemp As Dictionary(Of String, Collection) = New Dictionary(Of String, Collection)
            Dim colSingleRation As Collection = Nothing

            For Each dic As Dictionary(Of String, Collection) In dicData.Values
                For Each col As Collection In dic.Values
                    For Each stageRation As StageRationData In col
                        If dicTemp.ContainsKey(stageRation.rationName) Then
                            colSingleRation = dicTemp.Item(stageRation.rationName)
                        Else
                            colSingleRation = New Collection
                            dicTemp.Add(stageRation.rationName, colSingleRation)
                        End If
                        colSingleRation.Add(stageRation)
                    Next
                Next
            Next

            ' The groups are copied into an ArrayList so they can be sorted with the
            ' MaterialCategoryOrder comparer built on m_dicCLBKeyIsID. Row numbers follow this
            ' sorted order.
            Dim listTemp As ArrayList = New ArrayList
            For Each col As Collection In dicTemp.Values
                listTemp.Add(col)
            Next

            '排序
            listTemp.Sort(New MaterialCategoryOrder(m_dicCLBKeyIsID))

            If listTemp.Count > 0 Then
                Dim index As Integer = 0
                For Each col As Collection In listTemp
                    If col Is Nothing OrElse col.Count = 0 Then Continue For
                    Dim rationhl As Double = 0
                    For Each surfaceRation As StageRationData In col
                        ' Items that IsNeedSum rejects for tlSource are skipped before any
                        ' category test. A condition other than MaterialRatioCategory, SPT, BCP or
                        ' MaterialCXTJZCPT matches no branch below, so it sums nothing and adds no
                        ' rows.
                        If Not IsNeedSum(surfaceRation, tlSource) Then Continue For
                        '材料类汇总
                        If condition = MaterialRatioCategory Then
                            ' In the category summary, items whose own category is SPT or BCP
                            ' count only when the matching show flag is on. All other items always
                            ' count, including those with rationID -1 or with no entry in
                            ' m_dicCLBKeyIsID.
                            If surfaceRation.rationID <> -1 AndAlso m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationID) Then

                                Dim category As String = m_dicCLBKeyIsID(surfaceRation.rationID).CLLB
                                Dim isAdd As Boolean = False
                                If category = MaterialCategorySPT OrElse category = MaterialCategoryBCP Then
                                    If category = MaterialCategorySPT Then
                                        If isShowMaterialSPT Then
                                            isAdd = True
                                        End If
                                    ElseIf category = MaterialCategoryBCP Then
                                        If isShowMaterialBCP Then
                                            isAdd = True
                                        End If
                                    End If
                                    If isAdd = False Then
                                        Continue For
                                    End If
                                End If
                            End If
                            rationhl = rationhl + Compute(surfaceRation.rationFormula)
                        ElseIf condition = MaterialCategorySPT OrElse condition = MaterialCategoryBCP Then
                            '特殊处理 - 吊具
                            If m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationID) AndAlso m_dicCLBKeyIsID(surfaceRation.rationID).CLLB = condition Then
                                ' For an SPT or BCP condition, only items of exactly that category
                                ' are summed, and the two show flags are not consulted.
                                rationhl = rationhl + Compute(surfaceRation.rationFormula)
                            End If
                        Else
                            '如果材质子顶升支撑平台类型，则特殊处理
                            If condition = MaterialCXTJZCPT AndAlso m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationID) AndAlso m_dicCLBKeyIsID(surfaceRation.rationID).CLLB = condition Then

                                ' Here the parent category is checked against each flag on its
                                ' own, so with both flags on either parent kind is admitted; in
                                ' the first overload isShowMaterialSPT takes precedence. An
                                ' unknown parent or rationParentId -1 still lets the item count.
                                If surfaceRation.rationParentId <> -1 AndAlso m_dicCLBKeyIsID.ContainsKey(surfaceRation.rationParentId) Then
                                    Dim parentCategory As String = m_dicCLBKeyIsID(surfaceRation.rationParentId).CLLB
                                    Dim isAdd As Boolean = False
                                    If parentCategory = MaterialCategorySPT Then
                                        If isShowMaterialSPT Then
                                            isAdd = True
                                        End If
                                    ElseIf parentCategory = MaterialCategoryBCP Then
                                        If isShowMaterialBCP Then
                                            isAdd = True
                                        End If
                                    End If
                                    If isAdd = False Then
                                        Continue For
                                    End If
                                End If

                                rationhl = rationhl + Compute(surfaceRation.rationFormula)

                            End If
                        End If
                    Next
                    ' The zero test comes before rounding. A small total such as 0.001 with
                    ' m_resultRoundCount 2 therefore still yields a row, shown as 0.
                    If rationhl <> 0 Then
                        index = index + 1

                        Dim sTemp(4) As String
                        sTemp(0) = index
                        sTemp(1) = CType(col.Item(1), StageRationData).rationName
                        sTemp(2) = CType(col.Item(1), StageRationData).rationStander
                        sTemp(3) = CType(col.Item(1), StageRationData).rationUnit

                        ' Math.Round uses banker's rounding by default, so with 2 places 0.125
                        ' becomes 0.12.
                        sTemp(4) = Math.Round(rationhl, m_resultRoundCount)
                        tlData.Nodes.Add(sTemp)
                    End If

                Next
            End If
        Finally
            MarqueeProgress.close()
        End Try

    End Sub

    Protected Function Compute(ByVal str As String) As Double
        ' Each "d" becomes "E-2" and each run of three double quotes becomes one before
        ' DataTable.Compute evaluates the text as an expression. A formula it cannot parse, or a
        ' result CDbl cannot convert, throws; the exception leaves the calling loader after its
        ' Finally block closes the progress indicator.
        str = str.Replace("d", "E-2")
        str = str.Replace("""""""", """")
        ' A throwaway DataTable serves only as the expression evaluator; the filter argument is
        ' empty.
        Dim mydata As System.Data.DataTable = New DataTable()
        Dim oValue As Object
        Dim oResult As Double
        oValue = mydata.Compute(str, "")
        mydata.Dispose()
        oResult = CDbl(oValue)

        Compute = oResult
    End Function

    ''' <summary>
    ''' 按照材料类别排序
    ''' </summary>
    Private Sub OrderByMaterialCategory(ByRef dicDataKeyIsRationName As Dictionary(Of String, Collection))
        ' This is an insertion sort by category rank. Each pair moves left only past strictly
        ' larger ranks, so pairs of equal rank keep their original order. For ranks 2, 0, 2, 1 the
        ' list grows as [2], [0,2], [0,2,2], then the 1 passes both 2s and stops after 0, giving
        ' 0, 1, 2, 2.
        Dim pairs As New List(Of KeyValuePair(Of String, Collection))
        For Each pair As KeyValuePair(Of String, Collection) In dicDataKeyIsRationName
            Dim pos As Integer = pairs.Count
            While pos > 0 AndAlso GetCollectionCategoryIndex(pairs(pos - 1).Value) > GetCollectionCategoryIndex(pair.Value)
                pos -= 1
            End While
            pairs.Insert(pos, pair)
        Next
        ' The caller's dictionary instance is cleared and refilled, with entries added in sorted
        ' order.
        dicDataKeyIsRationName.Clear()
        For Each pair As KeyValuePair(Of String, Collection) In pairs
            dicDataKeyIsRationName.Add(pair.Key, pair.Value)
        Next
    End Sub

    Private Function GetCollectionCategoryIndex(ByVal col As Collection) As Integer
        ' A group is ranked by its first item's category. Empty groups and IDs missing from
        ' m_dicCLBKeyIsID rank 0.
        If col Is Nothing OrElse col.Count = 0 Then Return 0
        Dim rationData As StageRationData = col.Item(1)
        If m_dicCLBKeyIsID.ContainsKey(rationData.rationID) Then Return GetMaterialCategroyIndex(m_dicCLBKeyIsID(rationData.rationID).CLLB)
        Return 0
    End Function

    Private Function GetMaterialCategroyIndex(ByVal matCategory As String) As Integer
        ' Ranks run from 0 to 7. MaterialCXTJZCPT and any unlisted category share rank 0, so they
        ' sort together at the front.
        Select Case matCategory
            Case MaterialCXTJZCPT
                Return 0
            Case MaterialCategorySPT
                Return 1
            Case MaterialCategoryBCP
                Return 2
            Case MaterialCategoryCZJBJ
                Return 3
            Case MaterialCategoryJZCCZBJ
                Return 4
            Case MaterialCategoryYJJJ
                Return 5
            Case MaterialCategoryJGJZBJ
                Return 6
            Case MaterialCategoryJRC
                Return 7
            Case Else
                Return 0
        End Select
    End Function
End Class
