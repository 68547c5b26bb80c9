' Builds the quota report view for beam results. DataInsert refills the shared list field from two
' result collections, filtering each record and, when asked, merging matching records of the beam
' classes registered in init. AddTree or AddDorletorTree then turns a sorted record list into
' TreeListView rows. init must run first, because it binds the tree, the list and both source
' collections and registers the classes that may be merged. AddTree nests each group name over its
' quota rows, their floor rows and, through AddLayerData, member and detail rows, while
' AddDorletorTree writes only group and quota rows with floor-weighted totals. The list field is
' both what DataInsert produces and what AddLayerData reads by index.
Imports report.JcsjClass
Imports Func
Public Class FbDeJJView
    Inherits ViewClass
    Public qdkResultCol As New Collection
    ''' <summary>
    ''' Replaced in init by the caller's collection; DataInsert filters it first and applies every
    ''' one of its flags to it.
    ''' </summary>
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    Public sgqdkResultCol As New Collection
    ''' <summary>
    ''' Replaced in init; DataInsert appends its records after DekResultCol's, keeping negatives and
    ''' never merging them.
    ''' </summary>
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection
    ''' <summary>
    ''' Must be called before DataInsert or either tree builder. The list field ends up referring to
    ''' the caller's ArrayList, so the Clear and Add calls made later are seen by the caller. The
    ''' two source collections are swapped in and the mergeable beam classes are registered.
    ''' </summary>
    Public Sub init(ByVal treelist As TreeListView, ByRef list As ArrayList, ByVal DekResultCol As Collection, ByRef sgDekResultCol As Collection)
        Tree = treelist
        Me.list = list
        Me.DekResultCol = DekResultCol
        Me.sgDekResultCol = sgDekResultCol
        ' Each class name is both item and key, so AddCol can look up a record's cptclass
        ' directly. Only records of these five classes are ever put into buckets for merging.
        gridcptclass.Add("基础梁", "基础梁")
        gridcptclass.Add("框架梁", "框架梁")
        gridcptclass.Add("次梁", "次梁")
        gridcptclass.Add("独立梁", "独立梁")
        gridcptclass.Add("连梁", "连梁")
    End Sub
    ''' <summary>
    ''' Rebuilds list from scratch: it clears the list, appends the filtered DekResultCol records
    ''' (merged by class when iscombine is True), then appends the sgDekResultCol records. Records
    ''' from the first collection therefore always come before those from the second.
    ''' </summary>
    Public Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByVal floorbn As Boolean, _
                                    ByVal iscombine As Boolean)
        '调用此函数之前，确保FjList表是新数据
        list.Clear()
        AddCol(DekResultCol, nebn, ZeroBn, floorbn, iscombine)
        ''地上
        AddCol(sgDekResultCol, True, ZeroBn, floorbn, iscombine:=False)
        '地上的不合并
    End Sub

    ''' <summary>
    ''' Filters one collection into list. When iscombine is True, it holds back records of the
    ''' registered beam classes in per-class buckets, and CombingGrid merges and appends those
    ''' buckets after the loop. Merged rows therefore land after every unmerged row from the same
    ''' collection.
    ''' </summary>
    Private Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByVal floorbn As Boolean, _
                       ByVal iscombine As Boolean)
        ''此过程也是过滤过程
        Dim gridCol As New Collection
        ' gridCol, filled below, holds one ArrayList per beam class met, keyed by cptclass and
        ' kept in input order.
        For Each fleform As DataResluts In col
            ' The floor and class checks run only when floorbn is True; with floorbn False, every
            ' record goes on to the value test.
            If floorbn = True Then
                If IsInFloor(fleform) = False Then
                    Continue For
                End If
                If IsInCptClass(fleform) = False Then
                    Continue For
                End If
            End If
            ' Worked cases: a result of -2 with nebn False is dropped even if ZeroBn is True, and
            ' 0.0003 with ZeroBn False is dropped. Exactly 0.0005 is kept, because the test is
            ' strict.
            If (fleform.result < 0 And nebn = False) Or (Math.Abs(fleform.result) < 0.0005 And ZeroBn = False) Then
                Continue For
            Else
                '属于应合并的构件
                If iscombine = True AndAlso gridcptclass.Contains(fleform.cptclass) = True Then
                    If gridCol.Contains(fleform.cptclass) Then
                        CType(gridCol(fleform.cptclass), ArrayList).Add(fleform)
                    Else
                        Dim ar As New ArrayList
                        ar.Add(fleform)
                        gridCol.Add(ar, fleform.cptclass)
                    End If
                Else
                    list.Add(fleform)
                End If
            End If
        Next
        ' Buckets are only filled when iscombine is True, so the merge step is tied to the same
        ' flag.
        If iscombine = True Then
            CombingGrid(gridCol) '合并
        End If
    End Sub

    ''' <summary>
    ''' Merges runs of adjacent records within each class bucket after sorting the bucket with
    ''' GridReverserClass. A run is a sequence of records that equal the run's first record on
    ''' qd_no, value, floorfrom, Gj_name, remark, TQD and pfid. Each run becomes one record in list
    ''' with the summed result, a joined formula and a chosen position; a run of one is added
    ''' unchanged. Only neighbours are compared, so which records merge depends on the sort order.
    ''' </summary>
    Private Sub CombingGrid(ByVal gridCol As Collection)
        If gridCol Is Nothing Then Exit Sub
        If gridCol.Count = 0 Then Exit Sub
        Dim gridreverser As New GridReverserClass
        Dim FirstResult As DataResluts = New DataResluts
        Dim fsult As DataResluts
        ' Collection indexes start at 1; each item is the ArrayList built for one class in AddCol.
        For i As Integer = 1 To gridCol.Count
            Dim ar As ArrayList = CType(gridCol(i), ArrayList)
            ar.Sort(gridreverser)
            ' The run's first record is the one that receives the merged formula, result and
            ' position when the run is flushed.
            FirstResult = CType(ar(0), DataResluts)
            Dim formula As String = FirstResult.formula
            Dim resultsum As Double = FirstResult.result
            Dim firstposition As String = FirstResult.position
            ' idIdx counts the records in the current run; a value of 1 means nothing has been
            ' merged into FirstResult yet.
            Dim idIdx As Integer = 1
            ' A bucket of one record has nothing to merge with, so that record is added as it is.
            If ar.Count = 1 Then
                list.Add(FirstResult)
            Else
                Dim bn As Boolean = False
                Dim gjid1 As String
                Dim gjid2 As String
                Dim gjid3 As String
                For fleform = 1 To ar.Count - 1
                    fsult = CType(ar(fleform), DataResluts)
                    ' Each record is compared with the run's first record, not with its
                    ' predecessor; a mismatch on any of the seven fields ends the run.
                    If FirstResult.qd_no = fsult.qd_no And _
                      FirstResult.value = fsult.value And _
                        FirstResult.floorfrom = fsult.floorfrom And FirstResult.Gj_name = fsult.Gj_name And _
                        FirstResult.remark = fsult.remark And FirstResult.TQD = fsult.TQD And FirstResult.pfid = fsult.pfid Then
                        resultsum = resultsum + fsult.result
                        ' The merged row takes the position of the last merged record whose fid
                        ' equals its pfid. If no merged record matches, the first record's own
                        ' position stays.
                        If fsult.fid = fsult.pfid Then
                            firstposition = fsult.position
                        End If
                        ' On the first merge, the formula is rebuilt so that both parts carry a
                        ' 【Gj_name(GetGirdMS text)】 prefix; each later merge appends one prefixed
                        ' part. Example: formulas 1*2 and 1*3 for members L1 and L2 become
                        ' 【L1(g1)】1*2+【L2(g2)】1*3, where g1 and g2 are the GetGirdMS texts of
                        ' their Gj_id, and results 2 and 3 sum to 5.
                        If idIdx = 1 Then
                            gjid2 = GetGirdMS(FirstResult.Gj_id)
                            gjid1 = GetGirdMS(fsult.Gj_id)
                            formula = "【" & FirstResult.Gj_name & "(" & gjid2 & ")】" & FirstResult.formula & "+" & _
                               "【" & fsult.Gj_name & "(" & gjid1 & ")】" & fsult.formula
                        Else
                            gjid3 = GetGirdMS(fsult.Gj_id)
                            formula = formula & "+" & "【" & fsult.Gj_name & "(" & gjid3 & ")】" & fsult.formula
                        End If

                        idIdx = idIdx + 1
                    Else
                        ' A mismatch flushes the open run. A single record is added untouched; a
                        ' merged run has its formula, result and position written into FirstResult
                        ' before it is added. The mismatching record then opens a new run.
                        If idIdx = 1 Then
                            list.Add(FirstResult)
                        Else
                            FirstResult.formula = formula
                            FirstResult.result = resultsum
                            FirstResult.position = firstposition
                            list.Add(FirstResult)
                        End If
                        FirstResult = fsult
                        formula = FirstResult.formula
                        resultsum = FirstResult.result
                        firstposition = FirstResult.position
                        idIdx = 1
                    End If
                    ' The last record must flush whichever run is open, or that run would never
                    ' reach list. Trace: A and B match and C does not. At C, the A+B run is
                    ' flushed; C, alone at the end, is then added here as a single record.
                    If fleform = ar.Count - 1 Then
                        If idIdx = 1 Then
                            list.Add(FirstResult)
                        Else
                            FirstResult.formula = formula
                            FirstResult.result = resultsum
                            FirstResult.position = firstposition
                            list.Add(FirstResult)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Tree from grouplist. The records are sorted with GJdeReverserClass, regrouped chunk
    ''' by chunk into arylist, then walked once to build four levels: a row per fb_name, a numbered
    ''' quota row per quota, a floor row per floor, and member and detail rows from AddLayerData.
    ''' Each quota row ends with its total and the floor amounts joined with +.
    ''' </summary>
    Public Sub AddTree(ByVal grouplist As ArrayList)
        ' The tree is cleared before the empty check, so a Nothing or empty grouplist still wipes
        ' earlier rows. SortOrder None keeps rows in the order they are added.
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()
        Tree.Items.SortOrder = SortOrder.None
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim BegIdx As Integer
        Dim Layer As Integer
        Dim GJdeReverser As GJdeReverserClass = New GJdeReverserClass
        grouplist.Sort(GJdeReverser)
        Dim currentDe As DataResluts
        Dim currentGrid As Windows.Forms.TreeListViewItem
        Dim currentDeItem As Windows.Forms.TreeListViewItem
        Dim currentItem As Windows.Forms.TreeListViewItem
        Dim count As Integer
        Dim lastValue As Double
        Dim pos As Integer = 0
        Dim deary As ArrayList
        Dim arylist As New ArrayList
        '同构件中的构件排序
        While True
            ' GetdeFZ moves pos on and returns the next chunk in deary; a False result ends the
            ' walk, and Nothing or empty chunks are skipped. Each chunk is ordered by
            ' DEOrderArraylist before its records are appended to arylist.
            If GetdeFZ(grouplist, pos, deary) = False Then
                Exit While
            End If
            If deary Is Nothing Then Continue While
            If deary.Count = 0 Then Continue While
            Call DEOrderArraylist(deary)
            For i = 0 To deary.Count - 1
                arylist.Add(deary(i))
            Next
        End While
        ' ResultSum is the running total for the open quota row, including the extra copies added
        ' for floor ranges.
        Dim ResultSum As Double
        '构件计算式放在TreeListView中

        Dim grouplist1 As New Collection

        ' Group rows are gathered in grouplist1 and added to Tree only at the end, inside one
        ' BeginUpdate/EndUpdate pair. count numbers quota rows across all groups and never
        ' restarts per group.
        count = 0
        ' arylist must hold at least one record here, because index 0 is read without a check.
        ' That record opens the first group, quota and floor rows, and the loop compares each
        ' later record with currentDe.
        currentDe = CType(arylist.Item(0), DataResluts)
        currentGrid = New Windows.Forms.TreeListViewItem("")
        currentGrid.SubItems.Add(currentDe.fb_name)
        grouplist1.Add(currentGrid)
        currentGrid.Items.SortOrder = SortOrder.None

        ResultSum = currentDe.result

        count = count + 1
        currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
        Dim currentqd_na As String = currentDe.qd_na
        ' The quota cell shows qd_no on one line and, below it, the name text left in currentqd_na
        ' after GetDeNameDemode; the unit goes in the next cell.
        PubJssClass.GetDeNameDemode(currentqd_na, currentDe)
        currentDeItem.SubItems.Add(currentDe.qd_no & vbCrLf & currentqd_na)
        currentDeItem.SubItems.Add(currentDe.dw)
        Dim currentFormula As String = ""
        currentGrid.Items.Add(currentDeItem)
        ' lastResult is the open floor row's amount for a single floor; it is multiplied by the
        ' floor count only when the row is closed.
        Dim lastResult As Double = currentDe.result
        currentItem = New Windows.Forms.TreeListViewItem("")
        currentItem.SubItems.Add(currentDe.floorfrom)
        currentItem.SubItems.Add("")
        currentDeItem.Items.Add(currentItem)
        ' lastValue is reset to -1 whenever a quota row opens. It changes only in the same-quota,
        ' new-floor branch, where it keeps the previous floor row's single-floor amount for
        ' comparison with the next floor.
        lastValue = -1
        Dim currentlay As String = ""
        ' With a single record the loop never runs, so its floor row and quota totals are closed
        ' here, and AddLayerData is given index 0 only.
        If arylist.Count = 1 Then
            ' A floor range covers more than one floor. Example: floorfrom 3, floorto 6 and result
            ' 2.5 give Layer 3; ResultSum goes from 2.5 to 10, the note reads CTDbl(2.5)×4层, and
            ' the row shows 10.
            If CInt(currentDe.floorfrom) <> CInt(currentDe.floorto) Then
                ' When either end equals -100, the count is taken from floorto and
                ' PaperClass.GetMinLay instead of floorfrom. With GetMinLay at -2 and floorto at
                ' 5, Layer is |5+2+1| = 8.
                If currentDe.floorfrom = -100 Or currentDe.floorto = -100 Then
                    Layer = Math.Abs(CInt(currentDe.floorto) - PaperClass.GetMinLay + 1)
                Else
                    Layer = Math.Abs(CInt(currentDe.floorto) - CInt(currentDe.floorfrom))
                End If
                ' ResultSum already holds one floor's amount, so only Layer more copies are added,
                ' which makes Layer+1 floors in all.
                ResultSum = ResultSum + lastResult * Layer
                currentlay = ComponentMath.CTDbl(lastResult) & "×" & Layer + 1 & "层"
                lastResult = lastResult * (Layer + 1)

                If currentFormula = "" Then
                    currentFormula = ComponentMath.CTDbl(lastResult)
                Else
                    currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                End If

                currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                currentItem.SubItems.Add(currentlay)
                AddLayerData(0, 0, currentItem)
            Else

                If currentFormula = "" Then
                    currentFormula = ComponentMath.CTDbl(lastResult)
                Else
                    currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                End If
                ' A single floor equal to PubJssClass.SgFloornum is labelled with
                ' PubJssClass.ShouG. Any other floor gets GetFloorStr of its number followed by 层.
                If currentDe.floorfrom = PubJssClass.SgFloornum Then
                    currentItem.SubItems(1).Text = PubJssClass.ShouG
                    currentItem.SubItems.Add(ComponentMath.CTDbl(currentDe.result))
                    AddLayerData(0, 0, currentItem)
                Else
                    currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                    currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                    AddLayerData(0, 0, currentItem)
                End If

            End If
            ' The quota row's last two cells are its grand total and the floor amounts joined with
            ' +.
            currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
            currentDeItem.SubItems.Add(currentFormula)
        End If
        ' BegIdx marks the first arylist position of the open floor row, so positions BegIdx to
        ' i-1 are the records that AddLayerData lists under that row.
        BegIdx = 0
        ' Each pass works out how nextDe relates to currentDe and closes the open rows to match.
        ' Closing a floor row always appends the floor label and amount, plus the ×N层 note for
        ' ranges.
        For i = 1 To arylist.Count - 1
            Dim nextDe As DataResluts = CType(arylist.Item(i), DataResluts)

            ' A new fb_name closes the open floor and quota rows, then opens a new group row with
            ' its own first quota and floor rows.
            If currentDe.fb_name <> nextDe.fb_name Then
                If CInt(currentDe.floorfrom) <> CInt(currentDe.floorto) Then


                    If currentDe.floorfrom = -100 Or currentDe.floorto = -100 Then
                        Layer = Math.Abs(CInt(currentDe.floorto) - PaperClass.GetMinLay + 1)
                    Else
                        Layer = Math.Abs(CInt(currentDe.floorto) - CInt(currentDe.floorfrom))
                    End If
                    ResultSum = ResultSum + lastResult * Layer
                    currentlay = ComponentMath.CTDbl(lastResult) & "×" & Layer + 1 & "层"
                    ' If the single-floor amount equals lastValue within 0.001, the row is marked
                    ' 同上楼层计算式 and AddLayerData is skipped. No member rows then repeat those of the
                    ' previous floor; the same test recurs wherever a floor row closes.
                    If Math.Abs(lastResult - lastValue) > 0.001 Then
                        lastResult = lastResult * (Layer + 1)


                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay)
                        ' AddLayerData reads the list field at these arylist positions, so list
                        ' must hold the records in the same order as arylist.
                        AddLayerData(BegIdx, i - 1, currentItem)
                    Else
                        lastResult = lastResult * (Layer + 1)


                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay & "同上楼层计算式")
                    End If
                Else

                    If currentFormula = "" Then
                        currentFormula = ComponentMath.CTDbl(lastResult)
                    Else
                        currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                    End If
                    If currentDe.floorfrom = PubJssClass.SgFloornum Then
                        currentItem.SubItems(1).Text = PubJssClass.ShouG
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))

                        AddLayerData(BegIdx, i - 1, currentItem)
                    Else
                        If Math.Abs(lastResult - lastValue) > 0.001 Then
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            AddLayerData(BegIdx, i - 1, currentItem)
                        Else
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            currentItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If
                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
                currentDeItem.SubItems.Add(currentFormula)
                ' The next record opens a fresh floor row, so BegIdx moves to it.
                BegIdx = i

                currentDe = nextDe
                currentGrid = New Windows.Forms.TreeListViewItem("")
                currentGrid.SubItems.Add(currentDe.fb_name)
                grouplist1.Add(currentGrid)
                currentGrid.Items.SortOrder = SortOrder.None
                ResultSum = currentDe.result

                count = count + 1
                currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
                currentqd_na = currentDe.qd_na

                PubJssClass.GetDeNameDemode(currentqd_na, currentDe)
                currentDeItem.SubItems.Add(currentDe.qd_no & vbCrLf & currentqd_na)
                currentDeItem.SubItems.Add(currentDe.dw)
                currentGrid.Items.Add(currentDeItem)

                currentFormula = ""

                lastResult = currentDe.result
                currentItem = New Windows.Forms.TreeListViewItem("")
                currentItem.SubItems.Add(currentDe.floorfrom)
                currentItem.SubItems.Add(currentDe.dw)
                lastValue = -1
                currentDeItem.Items.Add(currentItem)
                currentlay = ""
            Else
                '同跨梁名称
                If currentDe.qd_no = nextDe.qd_no Then
                    ' Within one fb_name, nextDe stays on the open quota row only if qd_no and
                    ' remark match and, for counts whose countitem contains 体积, TQD also matches.
                    ' Every other case falls to nextDeName and opens a new quota row under the
                    ' same group.
                    If currentDe.countitem.Contains("体积") Then
                        If currentDe.TQD <> nextDe.TQD Then
                            GoTo nextDeName
                        End If
                    End If
                    If nextDe.remark = currentDe.remark Then
                        GoTo nextQdName
                    End If
                End If
' Closes the floor and quota rows exactly as the group-change branch does, but the new quota row
' goes under the current group row.
nextDeName:
                If CInt(currentDe.floorfrom) <> CInt(currentDe.floorto) Then


                    If currentDe.floorfrom = -100 Or currentDe.floorto = -100 Then
                        Layer = Math.Abs(CInt(currentDe.floorto) - PaperClass.GetMinLay + 1)
                    Else
                        Layer = Math.Abs(CInt(currentDe.floorto) - CInt(currentDe.floorfrom))
                    End If
                    ResultSum = ResultSum + lastResult * Layer
                    currentlay = ComponentMath.CTDbl(lastResult) & "×" & Layer + 1 & "层"
                    If Math.Abs(lastResult - lastValue) > 0.001 Then
                        lastResult = lastResult * (Layer + 1)


                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay)
                        AddLayerData(BegIdx, i - 1, currentItem)
                    Else
                        lastResult = lastResult * (Layer + 1)


                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay & "同上楼层计算式")
                    End If

                Else

                    If currentFormula = "" Then
                        currentFormula = ComponentMath.CTDbl(lastResult)
                    Else
                        currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                    End If
                    If currentDe.floorfrom = PubJssClass.SgFloornum Then
                        currentItem.SubItems(1).Text = PubJssClass.ShouG
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))

                        AddLayerData(BegIdx, i - 1, currentItem)
                    Else
                        If Math.Abs(lastResult - lastValue) > 0.001 Then
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            AddLayerData(BegIdx, i - 1, currentItem)
                        Else
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            currentItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If
                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
                currentDeItem.SubItems.Add(currentFormula)
                BegIdx = i

                currentDe = nextDe
                ResultSum = currentDe.result

                count = count + 1
                currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
                currentqd_na = currentDe.qd_na

                PubJssClass.GetDeNameDemode(currentqd_na, currentDe)
                currentDeItem.SubItems.Add(currentDe.qd_no & vbCrLf & currentqd_na)
                currentDeItem.SubItems.Add(currentDe.dw)
                currentGrid.Items.Add(currentDeItem)
                currentFormula = ""

                lastResult = currentDe.result
                currentItem = New Windows.Forms.TreeListViewItem("")
                currentItem.SubItems.Add(currentDe.floorfrom)
                currentItem.SubItems.Add(currentDe.dw)
                lastValue = -1
                currentDeItem.Items.Add(currentItem)
                currentlay = ""
                ' Skips the same-quota branch; the last-record check at nextEnd still runs.
                GoTo nextEnd
nextQdName:
                ' Same quota on the same floor: the record joins the open floor row and adds its
                ' result to both the single-floor amount and the quota total. BegIdx stays where
                ' it is, so AddLayerData later lists all these records together. Example: 1.2 and
                ' then 0.8 on floor 2 give lastResult 2.0.
                If currentDe.floorfrom = nextDe.floorfrom Then
                    currentDe = nextDe
                    ResultSum = ResultSum + currentDe.result

                    lastResult = lastResult + currentDe.result
                Else
                    ' Same quota on a new floor: the open floor row is closed and a new one starts
                    ' with nextDe's result, which is also added to ResultSum.
                    If CInt(currentDe.floorfrom) <> CInt(currentDe.floorto) Then
                        If currentDe.floorfrom = -100 Or currentDe.floorto = -100 Then
                            Layer = Math.Abs(CInt(currentDe.floorto) - PaperClass.GetMinLay + 1)
                        Else
                            Layer = Math.Abs(CInt(currentDe.floorto) - CInt(currentDe.floorfrom))
                        End If
                        ResultSum = ResultSum + lastResult * Layer
                        currentlay = ComponentMath.CTDbl(lastResult) & "×" & Layer + 1 & "层"
                        If Math.Abs(lastResult - lastValue) > 0.001 Then
                            ' This is set before the multiplication, so lastValue holds the
                            ' single-floor amount that the next floor is compared with.
                            lastValue = lastResult
                            lastResult = lastResult * (Layer + 1)
                            If currentFormula = "" Then
                                currentFormula = ComponentMath.CTDbl(lastResult)
                            Else
                                currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                            End If
                            currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            currentItem.SubItems.Add(currentlay)
                            AddLayerData(BegIdx, i - 1, currentItem)
                        Else
                            lastResult = lastResult * (Layer + 1)
                            If currentFormula = "" Then
                                currentFormula = ComponentMath.CTDbl(lastResult)
                            Else
                                currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                            End If
                            currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            currentItem.SubItems.Add(currentlay & "同上楼层计算式")
                        End If
                    Else
                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        If currentDe.floorfrom = PubJssClass.SgFloornum Then
                            currentItem.SubItems(1).Text = PubJssClass.ShouG
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            AddLayerData(BegIdx, i - 1, currentItem)
                        Else
                            If Math.Abs(lastResult - lastValue) > 0.001 Then
                                lastValue = lastResult
                                currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                                currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                                AddLayerData(BegIdx, i - 1, currentItem)
                            Else
                                currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                                currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                                currentItem.SubItems.Add("同上楼层计算式")
                            End If
                        End If
                    End If
                    ' The new floor row starts at nextDe's position, within the same quota row.
                    BegIdx = i
                    currentDe = nextDe
                    lastResult = currentDe.result
                    currentItem = New Windows.Forms.TreeListViewItem("")
                    currentItem.SubItems.Add(currentDe.floorfrom)
                    currentItem.SubItems.Add(currentDe.dw)
                    currentDeItem.Items.Add(currentItem)
                    ResultSum = ResultSum + currentDe.result
                End If

            End If
nextEnd:
            ' The last record closes whatever floor and quota rows are open. Here the range given
            ' to AddLayerData runs to i itself, because no later record follows.
            If i = arylist.Count - 1 Then

                If CInt(currentDe.floorfrom) <> CInt(currentDe.floorto) Then


                    If currentDe.floorfrom = -100 Or currentDe.floorto = -100 Then
                        Layer = Math.Abs(CInt(currentDe.floorto) - PaperClass.GetMinLay + 1)
                    Else
                        Layer = Math.Abs(CInt(currentDe.floorto) - CInt(currentDe.floorfrom))
                    End If
                    ResultSum = ResultSum + lastResult * Layer
                    currentlay = ComponentMath.CTDbl(lastResult) & "×" & Layer + 1 & "层"
                    If Math.Abs(lastResult - lastValue) > 0.001 Then
                        lastResult = lastResult * (Layer + 1)
                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay)
                        AddLayerData(BegIdx, i, currentItem)
                    Else
                        lastResult = lastResult * (Layer + 1)
                        If currentFormula = "" Then
                            currentFormula = ComponentMath.CTDbl(lastResult)
                        Else
                            currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                        End If
                        currentItem.SubItems(1).Text = GetFloorStr(currentDe.floorfrom) & "-" & GetFloorStr(currentDe.floorto) & "层"
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        currentItem.SubItems.Add(currentlay & "同上楼层计算式")
                    End If
                Else

                    If currentFormula = "" Then
                        currentFormula = ComponentMath.CTDbl(lastResult)
                    Else
                        currentFormula = currentFormula & "+" & ComponentMath.CTDbl(lastResult)
                    End If
                    If currentDe.floorfrom = PubJssClass.SgFloornum Then
                        currentItem.SubItems(1).Text = PubJssClass.ShouG
                        currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                        AddLayerData(BegIdx, i, currentItem)
                    Else
                        If Math.Abs(lastResult - lastValue) > 0.001 Then
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            AddLayerData(BegIdx, i, currentItem)
                        Else
                            currentItem.SubItems(1).Text = GetFloorStr(currentItem.SubItems(1).Text) & "层"
                            currentItem.SubItems.Add(ComponentMath.CTDbl(lastResult))
                            currentItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If

                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
                currentDeItem.SubItems.Add(currentFormula)

            End If

        Next
        ' All group rows are added in one update, and grouplist1 is then emptied; the rows
        ' themselves stay in Tree.
        Tree.BeginUpdate()


        For Each item As Windows.Forms.TreeListViewItem In grouplist1
            Tree.Items.Add(item)
        Next

        Tree.EndUpdate()
        grouplist1.Clear()
    End Sub
    ''' <summary>
    ''' Adds member rows under a floor row for list positions begIdx through endIdx. Each run of
    ''' adjacent records with the same Gj_name becomes one member row, and each record becomes a
    ''' detail row below it showing position, an empty cell, result, formula, fno and fid. When the
    ''' run ends, the member row's last cell receives the sum of its records' results. If endIdx is
    ''' not above begIdx, only the begIdx record is shown.
    ''' </summary>
    Private Sub AddLayerData(ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef item As Windows.Forms.TreeListViewItem)
        Dim GjName As String
        Dim layerIdx As Integer
        Dim GjItem As Windows.Forms.TreeListViewItem
        Dim detailitem As Windows.Forms.TreeListViewItem
        Dim frDe As DataResluts
        Dim tDe As DataResluts
        Dim total As Double = 0
        ' begIdx must be a valid index into list; the record there always opens the first member
        ' row.
        frDe = CType(list(begIdx), DataResluts)
        GjItem = New Windows.Forms.TreeListViewItem("")
        GjItem.SubItems().Add(frDe.Gj_name)
        GjItem.SubItems.Add("")
        item.Items.Add(GjItem)
        detailitem = New Windows.Forms.TreeListViewItem("")
        detailitem.SubItems.Add(frDe.position)
        GjItem.Items.Add(detailitem)


        detailitem.SubItems.Add("")
        detailitem.SubItems.Add(PubJssClass.CTDbl(CDbl(CStr(frDe.result))))
        detailitem.SubItems.Add(frDe.formula)
        detailitem.SubItems.Add(CStr(frDe.fno))
        detailitem.SubItems.Add(CStr(frDe.fid))
        total = total + frDe.result

        For layerIdx = begIdx + 1 To endIdx
            tDe = CType(list(layerIdx), DataResluts)
            ' Only neighbours are compared, so names in the order A, B, A give three member rows,
            ' not two.
            If frDe.Gj_name <> tDe.Gj_name Then
                ' The finished member row gets its total before total is reset for the next run.
                GjItem.SubItems.Add(ComponentMath.CTDbl(total))
                total = 0
                frDe = tDe
                GjItem = New Windows.Forms.TreeListViewItem("")
                GjItem.SubItems().Add(frDe.Gj_name)
                GjItem.SubItems.Add("")
                item.Items.Add(GjItem)

                detailitem = New Windows.Forms.TreeListViewItem("")
                detailitem.SubItems.Add(frDe.position)
                GjItem.Items.Add(detailitem)

                detailitem.SubItems.Add("")
                detailitem.SubItems.Add(PubJssClass.CTDbl(CDbl(CStr(frDe.result))))
                detailitem.SubItems.Add(frDe.formula)
                detailitem.SubItems.Add(CStr(frDe.fno))
                detailitem.SubItems.Add(CStr(frDe.fid))
                total = total + frDe.result
            Else
                frDe = CType(list(layerIdx), DataResluts)
                detailitem = New Windows.Forms.TreeListViewItem("")
                detailitem.SubItems.Add(frDe.position)
                GjItem.Items.Add(detailitem)

                detailitem.SubItems.Add("")
                detailitem.SubItems.Add(PubJssClass.CTDbl(CDbl(CStr(frDe.result))))
                detailitem.SubItems.Add(frDe.formula)
                detailitem.SubItems.Add(CStr(frDe.fno))
                detailitem.SubItems.Add(CStr(frDe.fid))
                total = total + frDe.result
            End If
        Next
        ' Closes the last run, which the loop never finishes on its own.
        GjItem.SubItems.Add(ComponentMath.CTDbl(total))
    End Sub
    ''' <summary>
    ''' Rebuilds Tree as a two-level quantity list: a row per fb_name, and under it numbered quota
    ''' rows. Each quota row's last cell is the floor-weighted total, with each record contributing
    ''' GetFloors(floorfrom, floorto) times its result. Sorting and chunk ordering are done as in
    ''' AddTree. Adjacent records share a quota row when fb_name, qd_no, remark and value all match.
    ''' </summary>
    Public Sub AddDorletorTree(ByVal grouplist As ArrayList, ByVal nebn As Boolean)
        '工程量
        Tree.BeginUpdate()
        ' Clearing happens before the empty check, as in AddTree, so an empty input still leaves
        ' the tree cleared.
        Tree.Items.Clear()
        Tree.EndUpdate()
        Tree.Items.SortOrder = SortOrder.None
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim LayerCount As Integer
        Dim Layer As Integer
        Dim i As Integer
        Dim GJdeReverser As GJdeReverserClass = New GJdeReverserClass
        grouplist.Sort(GJdeReverser)
        Dim currentDe As DataResluts
        Dim currentGrid As Windows.Forms.TreeListViewItem
        Dim currentDeItem As Windows.Forms.TreeListViewItem
        Dim count As Integer
        Dim pos As Integer = 0
        Dim deary As ArrayList
        Dim arylist As New ArrayList
        '同构件中的构件排序
        While True
            If GetdeFZ(grouplist, pos, deary) = False Then
                Exit While
            End If
            If deary Is Nothing Then Continue While
            If deary.Count = 0 Then Continue While
            Call DEOrderArraylist(deary)
            For i = 0 To deary.Count - 1
                arylist.Add(deary(i))
            Next
        End While
        Dim grouplist1 As New Collection
        Dim ResultSum As Double
        '构件计算式放在TreeListView中
        count = 0
        ' Index 0 is read without a check, so arylist must not be empty.
        currentDe = CType(arylist.Item(0), DataResluts)
        currentGrid = New Windows.Forms.TreeListViewItem("")
        currentGrid.SubItems.Add(currentDe.fb_name)
        grouplist1.Add(currentGrid)
        currentGrid.Items.SortOrder = SortOrder.None

        count = count + 1
        currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
        Dim currentqd_na As String = currentDe.qd_na
        PubJssClass.GetDeNameDemode(currentqd_na, currentDe)
        ' Unlike AddTree, qd_no and the name text go in separate cells here.
        currentDeItem.SubItems.Add(currentDe.qd_no)
        currentDeItem.SubItems.Add(currentqd_na)
        currentDeItem.SubItems.Add(currentDe.dw)
        currentGrid.Items.Add(currentDeItem)

        ' The quota total starts as the record's result times the GetFloors count for its floor
        ' range.
        LayerCount = GetFloors(CInt(currentDe.floorfrom), CInt(currentDe.floorto))
        ResultSum = LayerCount * currentDe.result
        ' With a single record the loop never runs, so the total is written here.
        If arylist.Count = 1 Then
            currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
        End If

        For i = 1 To arylist.Count - 1
            Dim nextDe As DataResluts = CType(arylist.Item(i), DataResluts)

            ' A new fb_name closes the open quota row with its total and opens a new group row and
            ' quota row.
            If nextDe.fb_name <> currentDe.fb_name Then
                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
                currentDe = nextDe
                currentGrid = New Windows.Forms.TreeListViewItem("")
                currentGrid.SubItems.Add(currentDe.fb_name)
                grouplist1.Add(currentGrid)

                currentqd_na = currentDe.qd_na

                PubJssClass.GetDeNameDemode(currentqd_na, currentDe)

                count = count + 1
                currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
                currentDeItem.SubItems.Add(currentDe.qd_no)
                currentDeItem.SubItems.Add(currentqd_na)
                currentDeItem.SubItems.Add(currentDe.dw)
                currentGrid.Items.Add(currentDeItem)

                LayerCount = GetFloors(CInt(currentDe.floorfrom), CInt(currentDe.floorto))
                ResultSum = LayerCount * currentDe.result
            ElseIf nextDe.qd_no = currentDe.qd_no Then
                ' Same group and qd_no: a different remark or value jumps to addnextgril to start
                ' a new quota row; otherwise the record's weighted amount is added. Example:
                ' results 2 and 3 whose GetFloors counts are 1 and 4 give 2 + 12 = 14.
                If currentDe.remark <> nextDe.remark Then
                    GoTo addnextgril
                Else
                    If nextDe.value <> currentDe.value Then
                        GoTo addnextgril
                    End If
                End If
                currentDe = nextDe
                Layer = GetFloors(CInt(currentDe.floorfrom), CInt(currentDe.floorto))
                ResultSum = ResultSum + Layer * currentDe.result


            Else
' Also reached for a different qd_no in the same group; the new quota row goes under the current
' group row.
addnextgril:
                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))

                currentDe = nextDe

                currentqd_na = currentDe.qd_na

                PubJssClass.GetDeNameDemode(currentqd_na, currentDe)

                count = count + 1
                currentDeItem = New Windows.Forms.TreeListViewItem(CStr(count))
                currentDeItem.SubItems.Add(currentDe.qd_no)
                currentDeItem.SubItems.Add(currentqd_na)
                currentDeItem.SubItems.Add(currentDe.dw)
                currentGrid.Items.Add(currentDeItem)

                LayerCount = GetFloors(CInt(currentDe.floorfrom), CInt(currentDe.floorto))
                ResultSum = LayerCount * currentDe.result

            End If
            ' The last record closes the open quota row by writing its total, because no later
            ' record will.
            If i = arylist.Count - 1 Then
                currentDeItem.SubItems.Add(ComponentMath.CTDbl(ResultSum))
            End If
        Next
        ' Rows are added to Tree in one update, and grouplist1 is then emptied.
        Tree.BeginUpdate()


        For Each item As Windows.Forms.TreeListViewItem In grouplist1
            Tree.Items.Add(item)
        Next

        Tree.EndUpdate()
        grouplist1.Clear()
    End Sub


End Class
