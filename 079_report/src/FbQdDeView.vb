' Turns computed result collections into report trees shown in a TreeListView. init must run
' first: it stores the tree, the shared list and the four result collections, and registers five
' component class names in GridCptClass. DataInsert then filters those collections into list. When
' iscombine is set, entries of the registered classes pass through CombingGrid, which merges
' matching neighbours. AddFbQdDeTree and AddDORLETORTree each sort an input list, regroup it
' through GetqdFZ and QDOrderArraylist into one flat list, and walk it once, opening a node
' whenever fb_name, item or floor changes and closing the previous node with its totals.
Imports System.Math
Imports Func
''' <summary>
''' 分部清单定额视图
''' </summary>
Public Class FbQdDeView : Inherits ViewClass
    ''' <summary>
    ''' Each of the four collections holds DataResluts entries. init swaps these empty placeholders
    ''' for the caller's collections, so DataInsert reads whatever the caller has put into them by
    ''' the time it runs.
    ''' </summary>
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    ''' <summary>
    ''' Must run before DataInsert or the tree builders. The collections are stored as references
    ''' rather than copies, so later changes the caller makes to them appear in the next DataInsert.
    ''' </summary>
    Public Sub init(ByVal treelist As System.Windows.Forms.TreeListView, ByRef list As ArrayList, ByVal qdkResultcol As Collection, ByVal DekResultCol As Collection,
                    ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByVal addfloorcol As Collection)
        Tree = treelist
        Me.list = list
        Me.addfloorcol = addfloorcol
        Me.qdkResultCol = qdkResultcol
        Me.DekResultCol = DekResultCol
        Me.sgqdkResultCol = sgQdkResultcol
        Me.sgDekResultCol = sgDekResultCol
        ' Key and item are the same text, so AddCol can test an entry's cptclass with
        ' GridCptClass.Contains.
        GridCptClass.Add("基础梁", "基础梁", Nothing, Nothing)
        GridCptClass.Add("框架梁", "框架梁", Nothing, Nothing)
        GridCptClass.Add("次梁", "次梁", Nothing, Nothing)
        GridCptClass.Add("独立梁", "独立梁", Nothing, Nothing)
        GridCptClass.Add("连梁", "连梁", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds list from scratch on every call, appending qdkResultCol, DekResultCol,
    ''' sgqdkResultCol and sgDekResultCol in that order. The two sg collections always keep negative
    ''' values and are never merged, whatever nebn and iscombine say.
    ''' </summary>
    Public Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)
        list.Clear()
        AddCol(qdkResultCol, nebn, ZeroBn, floorbn, iscombine)
        AddCol(DekResultCol, nebn, ZeroBn, floorbn, iscombine)
        AddCol(sgqdkResultCol, True, ZeroBn, floorbn, False)
        AddCol(sgDekResultCol, True, ZeroBn, floorbn, False)

    End Sub
    ''' <summary>
    ''' Filters one collection into list. With floorbn set, an entry must pass both IsInFloor and
    ''' IsInCptClass. With iscombine set, entries whose cptclass is a GridCptClass key are held back
    ''' in gridCol, one ArrayList per class, and passed to CombingGrid after the loop. Merged
    ''' entries therefore land in list after this collection's uncombined ones.
    ''' </summary>
    Private Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal ZeroBn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)
        Dim gridCol As New Collection
        Dim qddeResult As DataResluts
        Dim qdobj As ArrayList
        For Each qddeResult In col
            If floorbn Then
                If Not IsInFloor(qddeResult) Then Continue For
                If Not IsInCptClass(qddeResult) Then Continue For
            End If
            ' And binds tighter than Or, so an entry is dropped when it is negative and nebn is
            ' off, or when its magnitude is under 0.0005 and ZeroBn is off. For example, -2 with
            ' nebn False is dropped, and -0.0003 is dropped when ZeroBn is False even if nebn is
            ' True. The empty Then branch is the drop.
            If qddeResult.result < 0 And Not nebn Or Math.Abs(qddeResult.result) < 0.0005 And Not ZeroBn Then
            Else
                ' Only classes registered in init are grouped; every other entry goes straight to
                ' list in collection order.
                If iscombine AndAlso GridCptClass.Contains(qddeResult.cptclass) Then
                    ' The first entry of a class creates its ArrayList under the class key; later
                    ' entries are appended to that list.
                    If gridCol.Contains(qddeResult.cptclass) Then
                        CType(gridCol.Item(qddeResult.cptclass), ArrayList).Add(qddeResult)
                    Else
                        qdobj = New ArrayList
                        qdobj.Add(qddeResult)
                        gridCol.Add(qdobj, qddeResult.cptclass)
                    End If
                Else
                    list.Add(qddeResult)
                End If
            End If
        Next
        If iscombine Then
            CombingGrid(gridCol)
        End If

    End Sub
    ''' <summary>
    ''' Merges runs of matching entries inside each class group and appends the results to list.
    ''' After sorting with GridReverserClass, the loop keeps a run head (qddeResult) and compares
    ''' each following entry against that head, not the previous entry, on qd_no, value, floorfrom,
    ''' Gj_name, remark, TQD and pfid. Only entries that sit next to each other after the sort can
    ''' merge.
    ''' </summary>
    Private Sub CombingGrid(ByVal gridCol As Collection)
        If gridCol Is Nothing Then Exit Sub
        If gridCol.Count = 0 Then Exit Sub
        Dim GridCompare As New GridReverserClass
        Dim qddeResult As New DataResluts
        Dim gridData As ArrayList
        Dim formula As String
        Dim result As Double
        Dim position As String
        Dim nextQddeResult As DataResluts
        Dim idx As Integer
        Dim btybidx As Integer
        Dim CptClass As String
        Dim FrontGridMS As String
        Dim NextGridMs As String
        Dim formulaidx As Integer
        For idx = 1 To gridCol.Count
            gridData = gridCol.Item(idx)
            gridData.Sort(GridCompare)
            qddeResult = gridData.Item(0)
            formula = qddeResult.formula
            result = qddeResult.result
            position = qddeResult.position
            formulaidx = 1
            ' A one-entry group needs no merge and is added unchanged.
            If gridData.Count = 1 Then
                list.Add(qddeResult)
            Else
                ' formulaidx counts the entries in the current run. While it is 1 the head is
                ' still alone, so the head can be added without its formula, result or position
                ' being rewritten.
                For btybidx = 1 To gridData.Count - 1
                    nextQddeResult = gridData.Item(btybidx)
                    If qddeResult.qd_no = nextQddeResult.qd_no And qddeResult.value = nextQddeResult.value And _
                        qddeResult.floorfrom = nextQddeResult.floorfrom And qddeResult.Gj_name = nextQddeResult.Gj_name And _
                        qddeResult.remark = nextQddeResult.remark And qddeResult.TQD = nextQddeResult.TQD And qddeResult.pfid = nextQddeResult.pfid Then
                        ' Results add up across the run. For example, a head of 2 followed by
                        ' matches of 3 and 4 gives 5 after the second entry and 9 after the third.
                        result += nextQddeResult.result
                        ' A matching entry whose fid equals its pfid supplies the run's position.
                        ' If several do, the last one wins; if none does, the head keeps its own
                        ' position.
                        If nextQddeResult.fid = nextQddeResult.pfid Then
                            position = nextQddeResult.position
                        End If
                        ' The first merge rebuilds the whole formula so the head's part also gets
                        ' its 【Gj_name(GetGirdMS text)】 prefix. Later merges only append another
                        ' prefixed part, so three merged entries read 【n(a)】fa+【n(b)】fb+【n(c)】fc.
                        If formulaidx = 1 Then
                            FrontGridMS = GetGirdMS(qddeResult.Gj_id)
                            NextGridMs = GetGirdMS(nextQddeResult.Gj_id)
                            formula = "【" & qddeResult.Gj_name & "(" & FrontGridMS & ")】" & qddeResult.formula & "+【" & nextQddeResult.Gj_name & "(" & _
                                NextGridMs & ")】" & nextQddeResult.formula
                        Else
                            CptClass = GetGirdMS(nextQddeResult.Gj_id)
                            formula &= "+【" & nextQddeResult.Gj_name & "(" & CptClass & ")】" & nextQddeResult.formula
                        End If
                        formulaidx += 1
                    Else
                        ' A mismatch closes the current run. A lone head goes in as it is; a
                        ' merged head first gets the accumulated formula, result and position
                        ' written onto it.
                        If formulaidx = 1 Then
                            list.Add(qddeResult)
                        Else
                            qddeResult.formula = formula
                            qddeResult.result = result
                            qddeResult.position = position
                            list.Add(qddeResult)
                        End If
                        ' The mismatching entry starts a new run with its own formula, result and
                        ' position.
                        qddeResult = nextQddeResult
                        formula = qddeResult.formula
                        result = qddeResult.result
                        position = qddeResult.position
                        formulaidx = 1
                    End If
                    ' The last entry never meets another mismatch, so the open run is flushed
                    ' here. Example: A and B match and C does not. At C the merged A (result 5) is
                    ' added and C becomes head, and because C is last, this block adds it alone.
                    If btybidx = gridData.Count - 1 Then
                        If formulaidx = 1 Then
                            list.Add(qddeResult)
                        Else
                            qddeResult.formula = formula
                            qddeResult.result = result
                            qddeResult.position = position
                            list.Add(qddeResult)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' 添加分布清单定额条目
    ''' </summary>
    Public Sub AddFbQdDeTree(ByVal Grouplist As ArrayList, ByVal tzbn As Boolean)
        ' Builds the detailed tree. Each fb_name gets a top node; under it sits a numbered node
        ' per 清单 entry, or per 定额 entry with a parent header node. Each item node holds one node
        ' per floor group, and each floor group holds component and position rows from
        ' AddLayerData. The tree is emptied first, so a null or empty Grouplist leaves it blank.
        Dim zero = New Func.ClearZeroClass
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()
        ' Items keep the order in which they are added, so the numbering laid out below is what
        ' the user sees.
        Tree.Items.SortOrder = Windows.Forms.SortOrder.None
        If Grouplist Is Nothing Then Exit Sub
        If Grouplist.Count = 0 Then Exit Sub
        Dim qdidx As Integer
        Dim DeIdx As Integer
        Dim QdItem As System.Windows.Forms.TreeListViewItem
        Dim DeItem As System.Windows.Forms.TreeListViewItem
        Dim FloorItem As System.Windows.Forms.TreeListViewItem
        Dim FloorFzItem As System.Windows.Forms.TreeListViewItem
        Dim RemVFrom As String
        Dim ReMFromValue As Double
        Dim RemToV As Double
        Dim baseFromFloor As String
        Dim oldparNo As String
        Dim oldqdnum As String
        Dim qddeResult As DataResluts
        Dim grouptreeitem As Collection
        Dim FbCompare As New FbQddeReverserClass
        ' Sorting comes before chunking. GetqdFZ is called with qidx and qdListLoop until it
        ' returns False, and each non-empty chunk is reordered by QDOrderArraylist and appended to
        ' quanbuqd. quanbuqd is the only list walked afterwards.
        Grouplist.Sort(FbCompare)
        Dim BtyBToTol As Double
        Dim BtyBToGj As Double
        Dim nextdeResult As DataResluts
        Dim idx As Integer
        Dim item As Object
        Dim fromFloor As Integer
        Dim ToFloor As Integer
        Dim deRemark As String

        Dim quanbuqd As New ArrayList

        Dim qidx As Integer = 0
        Dim qdListLoop As ArrayList
        Do While GetqdFZ(Grouplist, qidx, qdListLoop)
            If qdListLoop IsNot Nothing Then
                If qdListLoop.Count <> 0 Then
                    QDOrderArraylist(qdListLoop)
                    For aidx As Integer = 0 To qdListLoop.Count - 1
                        quanbuqd.Add(qdListLoop(aidx))
                    Next
                End If
            End If
        Loop

        ' BtyBToGj holds the value of the open floor group, and BtyBToTol the running total of the
        ' open item node. RemVFrom is the '+'-joined text of closed floor-group values for that
        ' item, and RemToV the last floor-group value kept for spotting repeats. ReMFromValue is
        ' the last closed 清单 total, and oldparNo the number that following 定额 entries are nested
        ' under.
        grouptreeitem = New Collection
        qdidx = 0
        DeIdx = 0
        QdItem = New System.Windows.Forms.TreeListViewItem
        FloorItem = New System.Windows.Forms.TreeListViewItem
        ReMFromValue = -1
        RemToV = -1
        baseFromFloor = ""
        RemVFrom = ""
        oldparNo = ""
        oldqdnum = ""
        ' quanbuqd must hold at least one entry here. Its first entry opens the first fb_name node
        ' and item node before the loop, which then starts at index 1.
        qddeResult = quanbuqd.Item(0)
        FloorFzItem = New Windows.Forms.TreeListViewItem("")
        FloorFzItem.SubItems.Add(qddeResult.fb_name)
        grouptreeitem.Add(FloorFzItem)
        FloorFzItem.Items.SortOrder = Windows.Forms.SortOrder.None
        BtyBToTol = qddeResult.result
        BtyBToGj = qddeResult.result
        ReMFromValue = -1
        RemToV = -1
        RemVFrom = ""
        baseFromFloor = ""
        ' A 清单 entry opens a node numbered by qdidx and resets DeIdx. oldparNo takes its qd_no, so
        ' 定额 entries that follow with that parent_no are numbered 1.1, 1.2 as siblings in the same
        ' fb_name node, without a header of their own.
        If qddeResult.pro.Contains("清单") Then
            '转换清单单位
            qdidx += 1
            DeIdx = 0
            QdItem = New Windows.Forms.TreeListViewItem(qdidx)
            QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
            FloorFzItem.Items.Add(QdItem)
            oldparNo = qddeResult.qd_no
            oldqdnum = qddeResult.qd_na
            ' GetTz receives oldqdnum together with the entry's TQD, remark, tzbn and addfloorcol.
            ' Whatever oldqdnum holds afterwards is shown next to qd_no.
            GetTz(qddeResult.qd_no, qddeResult, oldqdnum, qddeResult.TQD, qddeResult.remark, tzbn, addfloorcol)
            QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
            QdItem.SubItems.Add(qddeResult.dw)
            For Each item In QdItem.SubItems
                item.BackColor = bkCol
            Next
            ' Each item node starts with one floor node whose second column holds the raw
            ' floorfrom. The closing code later rewrites that text into a floor label.
            FloorItem = New Windows.Forms.TreeListViewItem("")
            QdItem.Items.Add(FloorItem)
            FloorItem.SubItems.Add(qddeResult.floorfrom)
        ElseIf qddeResult.pro.Contains("定额") Then
            qdidx += 1
            DeIdx += 1
            oldparNo = qddeResult.parent_no
            QdItem = New Windows.Forms.TreeListViewItem(qdidx)
            QdItem.SubItems.Add(qddeResult.parent_no & vbCrLf & qddeResult.Parent_name)
            QdItem.SubItems.Add(qddeResult.dw)
            FloorFzItem.Items.Add(QdItem)
            QdItem = New Windows.Forms.TreeListViewItem(qdidx & "." & DeIdx)
            QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
            FloorFzItem.Items.Add(QdItem)
            oldqdnum = qddeResult.qd_na
            GetDeNameDemode(oldqdnum, qddeResult)
            QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
            QdItem.SubItems.Add(qddeResult.dw)
            FloorItem = New Windows.Forms.TreeListViewItem("")
            QdItem.Items.Add(FloorItem)
            FloorItem.SubItems.Add(qddeResult.floorfrom)
        End If
        ' With a single entry the loop below never runs, so the only floor group is closed here.
        If quanbuqd.Count = 1 Then
            ' When floorfrom differs from floorto, the entry stands for several floors. Example:
            ' floorfrom 2, floorto 5 and value 10 give span 3, BtyBToTol 10 + 10×3 = 40, BtyBToGj
            ' 40 and the text '10×4层'. When either end is -100, the span is instead measured from
            ' PaperClass.GetMinLay with one added.
            If Not qddeResult.floorfrom = qddeResult.floorto Then
                If qddeResult.floorfrom = -100 Or qddeResult.floorto = -100 Then
                    fromFloor = Math.Abs(CDbl(qddeResult.floorto) - PaperClass.GetMinLay) + 1
                Else
                    fromFloor = Math.Abs(CDbl(qddeResult.floorto) - CDbl(qddeResult.floorfrom))
                End If
                ' BtyBToGj was already counted once in BtyBToTol. That is why only span copies are
                ' added here, while BtyBToGj itself is multiplied by span + 1.
                BtyBToTol += BtyBToGj * fromFloor
                baseFromFloor = ComponentMath.CTDbl(BtyBToGj) & "×" & fromFloor + 1 & "层"
                BtyBToGj *= fromFloor + 1
                If RemVFrom = "" Then
                    RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                Else
                    RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                End If
                FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                FloorItem.SubItems.Add("")
                FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                FloorItem.SubItems.Add(baseFromFloor)
                AddLayerData(quanbuqd, 0, 0, FloorItem)
            Else
                If RemVFrom = "" Then
                    RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                Else
                    RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                End If
                ' A one-floor group whose floor equals SgFloornum is labelled ShouG; any other
                ' floor is labelled through GetFloorStr.
                If CDbl(qddeResult.floorfrom) = SgFloornum Then
                    FloorItem.SubItems(1).Text = ShouG
                    FloorItem.SubItems.Add("")
                    FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                    AddLayerData(quanbuqd, 0, 0, FloorItem)
                Else
                    FloorItem.SubItems.Add("")
                    FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                    FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                    AddLayerData(quanbuqd, 0, 0, FloorItem)
                End If
            End If
        End If
        ' Layeridx is the quanbuqd index where the open floor group starts. When the next entry
        ' closes a group, AddLayerData gets Layeridx through idx - 1; for the final group it gets
        ' Layeridx through idx.
        Dim Layeridx = 0
        ' Each step compares the open entry with the next one and takes one of three paths. A new
        ' fb_name closes the floor group and the item, then opens a new fb_name node. The same
        ' qd_no, remark and value either add to the open floor group or, on a different floorfrom,
        ' close it and open a sibling floor node. Anything else closes the item and opens a new
        ' one in the same fb_name node.
        For idx = 1 To quanbuqd.Count - 1
            nextdeResult = quanbuqd.Item(idx)
            If qddeResult.fb_name <> nextdeResult.fb_name Then
                If Not qddeResult.floorfrom = qddeResult.floorto Then
                    If qddeResult.floorfrom = -100 Or qddeResult.floorto = -100 Then
                        ToFloor = Math.Abs(CDbl(qddeResult.floorto) - PaperClass.GetMinLay) + 1
                    Else
                        ToFloor = Math.Abs(CDbl(qddeResult.floorto) - CDbl(qddeResult.floorfrom))
                    End If
                    BtyBToTol += BtyBToGj * ToFloor
                    baseFromFloor = ComponentMath.CTDbl(BtyBToGj) & "×" & ToFloor + 1 & "层"
                    ' If a floor group's per-floor value matches RemToV within 0.001, '同上楼层计算式' is
                    ' appended in place of a fresh AddLayerData breakdown. A repeated floor
                    ' therefore shows no component rows.
                    If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                        RemToV = BtyBToGj
                        BtyBToGj = BtyBToGj * (ToFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor)
                        AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                    Else
                        BtyBToGj = BtyBToGj * (ToFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor & "同上楼层计算式")
                    End If
                Else
                    If RemVFrom = "" Then
                        RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                    Else
                        RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                    End If
                    ' Single-floor groups go through the same repeat check, except the SgFloornum
                    ' case, which always gets its breakdown.
                    If CDbl(qddeResult.floorfrom) = SgFloornum Then
                        FloorItem.SubItems(1).Text = ShouG
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                    Else
                        If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                            RemToV = BtyBToGj
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                        Else
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If
                ' Closing a 清单 item shows BtyBToTol and the joined floor text, and records the
                ' total in ReMFromValue. A 定额 item whose total matches that recorded total within
                ' 0.001 shows '同上清单计算式子' and drops its floor children. Any other 定额 item shows its
                ' own total and text.
                If qddeResult.pro.Contains("清单") Then
                    QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                    QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    ReMFromValue = BtyBToTol
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                Else
                    If Math.Abs(BtyBToTol - ReMFromValue) <= 0.001 Then
                        QdItem.SubItems.Add(PubJssClass.CTDbl(ReMFromValue))
                        QdItem.SubItems.Add("同上清单计算式子")
                        QdItem.Items.Clear()
                    Else
                        QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                        QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    End If
                End If
                ' The next entry opens the new fb_name node, and its value seeds both
                ' accumulators, just as the first entry did before the loop.
                Layeridx = idx
                qddeResult = nextdeResult
                BtyBToTol = qddeResult.result
                BtyBToGj = qddeResult.result
                FloorFzItem = New System.Windows.Forms.TreeListViewItem("")
                FloorFzItem.SubItems.Add(qddeResult.fb_name)
                grouptreeitem.Add(FloorFzItem)
                FloorFzItem.Items.SortOrder = Windows.Forms.SortOrder.None
                ' The new item opens the same way the first one did, followed by a state reset. A
                ' 清单 clears every repeat marker. A 定额 keeps ReMFromValue unless a new parent
                ' header is made, which lets it be compared with the preceding 清单's total.
                If qddeResult.pro.Contains("清单") Then
                    '转换清单单位
                    qdidx += 1
                    DeIdx = 0
                    QdItem = New Windows.Forms.TreeListViewItem(qdidx)
                    QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
                    FloorFzItem.Items.Add(QdItem)
                    oldparNo = qddeResult.qd_no
                    oldqdnum = qddeResult.qd_na
                    GetTz(qddeResult.qd_no, qddeResult, oldqdnum, qddeResult.TQD, qddeResult.remark, tzbn, addfloorcol)
                    QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
                    QdItem.SubItems.Add(qddeResult.dw)
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                    FloorItem = New Windows.Forms.TreeListViewItem("")
                    QdItem.Items.Add(FloorItem)
                    FloorItem.SubItems.Add(qddeResult.floorfrom)
                    ReMFromValue = -1
                    RemToV = -1
                    RemVFrom = ""
                    baseFromFloor = ""
                ElseIf qddeResult.pro.Contains("定额") Then
                    ' A header is made only when parent_no differs from oldparNo, which holds
                    ' either the last header's parent_no or the last 清单's qd_no. qdidx is never
                    ' reset per fb_name node, so numbers continue across the whole tree.
                    If Not qddeResult.parent_no = oldparNo Then
                        qdidx += 1
                        DeIdx = 0
                        oldparNo = qddeResult.parent_no
                        QdItem = New Windows.Forms.TreeListViewItem(qdidx)
                        QdItem.SubItems.Add(qddeResult.parent_no & vbCrLf & qddeResult.Parent_name)
                        QdItem.SubItems.Add(qddeResult.dw)
                        FloorFzItem.Items.Add(QdItem)
                        ReMFromValue = -1
                    End If
                    DeIdx += 1
                    QdItem = New Windows.Forms.TreeListViewItem(qdidx & "." & DeIdx)
                    QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
                    FloorFzItem.Items.Add(QdItem)
                    oldparNo = qddeResult.parent_no
                    oldqdnum = qddeResult.qd_na
                    GetDeNameDemode(oldqdnum, qddeResult)
                    QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
                    QdItem.SubItems.Add(qddeResult.dw)
                    FloorItem = New Windows.Forms.TreeListViewItem("")
                    QdItem.Items.Add(FloorItem)
                    FloorItem.SubItems.Add(qddeResult.floorfrom)
                    RemToV = -1
                    RemVFrom = ""
                    baseFromFloor = ""
                End If
            ElseIf qddeResult.qd_no = nextdeResult.qd_no AndAlso qddeResult.remark = nextdeResult.remark AndAlso qddeResult.value = nextdeResult.value Then
                ' A different floorfrom closes the open floor group in the same way an item end
                ' does. The item stays open, so its total keeps growing.
                If Not qddeResult.floorfrom = nextdeResult.floorfrom Then
                    If Not qddeResult.floorfrom = qddeResult.floorto Then
                        If qddeResult.floorfrom = -100 Or qddeResult.floorto = -100 Then
                            fromFloor = Math.Abs(CDbl(qddeResult.floorto) - PaperClass.GetMinLay) + 1
                        Else
                            fromFloor = Math.Abs(CDbl(qddeResult.floorto) - CDbl(qddeResult.floorfrom))
                        End If
                        BtyBToTol += BtyBToGj * fromFloor
                        baseFromFloor = ComponentMath.CTDbl(BtyBToGj) & "×" & fromFloor + 1 & "层"
                        If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                            RemToV = BtyBToGj
                            BtyBToGj = BtyBToGj * (fromFloor + 1)
                            If RemVFrom = "" Then
                                RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                            Else
                                RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                            End If
                            FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems.Add(baseFromFloor)
                            AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                        Else
                            BtyBToGj = BtyBToGj * (fromFloor + 1)
                            If RemVFrom = "" Then
                                RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                            Else
                                RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                            End If
                            FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems.Add(baseFromFloor & "同上楼层计算式")
                        End If
                    Else
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        If CDbl(qddeResult.floorfrom) = SgFloornum Then
                            FloorItem.SubItems(1).Text = ShouG
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                        Else
                            If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                                RemToV = BtyBToGj
                                FloorItem.SubItems.Add("")
                                FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                                FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                                AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                            Else
                                FloorItem.SubItems.Add("")
                                FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                                FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                                FloorItem.SubItems.Add("同上楼层计算式")
                            End If
                        End If
                    End If
                    ' The next entry opens a sibling floor node under the same item. Its value is
                    ' added once to BtyBToTol now, and its span copies are added when its group
                    ' closes.
                    qddeResult = nextdeResult
                    Layeridx = idx
                    BtyBToGj = qddeResult.result
                    BtyBToTol += qddeResult.result
                    FloorItem = New Windows.Forms.TreeListViewItem("")
                    FloorItem.SubItems.Add(qddeResult.floorfrom)
                    QdItem.Items.Add(FloorItem)
                Else
                    ' Same floor, so the values simply add up. Example: entries of 4 and 6 on one
                    ' floor leave BtyBToGj at 10, which is multiplied by the span when the group
                    ' closes.
                    qddeResult = nextdeResult
                    BtyBToTol += qddeResult.result
                    BtyBToGj += qddeResult.result
                End If
            Else
                ' A different item within the same fb_name closes the floor group and the item as
                ' above, then opens the next item under the existing FloorFzItem.
                If CInt(qddeResult.floorfrom) <> CInt(qddeResult.floorto) Then
                    If qddeResult.floorfrom = -100 Or qddeResult.floorto = -100 Then
                        fromFloor = Math.Abs(CInt(qddeResult.floorto) - PaperClass.GetMinLay) + 1
                    Else
                        fromFloor = Math.Abs(CInt(qddeResult.floorto) - CInt(qddeResult.floorfrom))
                    End If
                    BtyBToTol += BtyBToGj * fromFloor
                    baseFromFloor = ComponentMath.CTDbl(BtyBToGj) & "×" & fromFloor + 1 & "层"
                    ' RemToV is left as it was on this path, so the repeat check for the next
                    ' group still compares against the value recorded earlier.
                    If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                        BtyBToGj = BtyBToGj * (fromFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor)
                        AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                    Else
                        BtyBToGj = BtyBToGj * (fromFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor & "同上楼层计算式")
                    End If
                Else
                    If RemVFrom = "" Then
                        RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                    Else
                        RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                    End If
                    If CDbl(qddeResult.floorfrom) = SgFloornum Then
                        FloorItem.SubItems(1).Text = ShouG
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                    Else
                        If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            AddLayerData(quanbuqd, Layeridx, idx - 1, FloorItem)
                        Else
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            FloorItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If
                If qddeResult.pro.Contains("清单") Then
                    QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                    QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    ReMFromValue = BtyBToTol
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                Else
                    If Math.Abs(BtyBToTol - ReMFromValue) <= 0.001 Then
                        QdItem.SubItems.Add(PubJssClass.CTDbl(ReMFromValue))
                        QdItem.SubItems.Add("同上清单计算式子")
                        QdItem.Items.Clear()
                    Else
                        QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                        QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    End If
                End If
                Layeridx = idx
                qddeResult = nextdeResult
                BtyBToTol = qddeResult.result
                BtyBToGj = qddeResult.result
                ' The next item opens as on the fb_name path, with one difference: the 定额 name
                ' goes through GetReMark and GetDeNamedqmode with addfloorcol, not through
                ' GetDeNameDemode.
                If qddeResult.pro.Contains("清单") Then
                    '转换清单单位
                    qdidx += 1
                    DeIdx = 0
                    QdItem = New Windows.Forms.TreeListViewItem(qdidx)
                    QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
                    FloorFzItem.Items.Add(QdItem)
                    oldparNo = qddeResult.qd_no
                    oldqdnum = qddeResult.qd_na
                    GetTz(qddeResult.qd_no, qddeResult, oldqdnum, qddeResult.TQD, qddeResult.remark, tzbn, addfloorcol)
                    QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
                    QdItem.SubItems.Add(qddeResult.dw)
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                    FloorItem = New Windows.Forms.TreeListViewItem("")
                    QdItem.Items.Add(FloorItem)
                    FloorItem.SubItems.Add(qddeResult.floorfrom)
                    ReMFromValue = -1
                    RemToV = -1
                    RemVFrom = ""
                    baseFromFloor = ""
                ElseIf qddeResult.pro.Contains("定额") Then
                    If Not qddeResult.parent_no = oldparNo Then
                        qdidx += 1
                        DeIdx = 0
                        oldparNo = qddeResult.parent_no
                        QdItem = New Windows.Forms.TreeListViewItem(qdidx)
                        QdItem.SubItems.Add(qddeResult.parent_no & vbCrLf & qddeResult.Parent_name)
                        QdItem.SubItems.Add(qddeResult.dw)
                        FloorFzItem.Items.Add(QdItem)
                        ReMFromValue = -1
                    End If
                    DeIdx += 1
                    QdItem = New Windows.Forms.TreeListViewItem(qdidx & "." & DeIdx)
                    QdItem.Items.SortOrder = Windows.Forms.SortOrder.None
                    FloorFzItem.Items.Add(QdItem)
                    oldparNo = qddeResult.parent_no
                    oldqdnum = qddeResult.qd_na
                    deRemark = GetReMark(qddeResult, addfloorcol)
                    GetDeNamedqmode(oldqdnum, deRemark, addfloorcol)
                    QdItem.SubItems.Add(qddeResult.qd_no & vbCrLf & oldqdnum)
                    QdItem.SubItems.Add(qddeResult.dw)
                    FloorItem = New Windows.Forms.TreeListViewItem("")
                    QdItem.Items.Add(FloorItem)
                    FloorItem.SubItems.Add(qddeResult.floorfrom)
                    RemToV = -1
                    RemVFrom = ""
                    baseFromFloor = ""
                End If
            End If
            ' After the last entry is handled, any group and item it left open are closed here,
            ' with AddLayerData covering Layeridx through idx inclusive. This runs after the
            ' branch above, so when the last entry opened a new node, that node is closed here on
            ' its own.
            If idx = quanbuqd.Count - 1 Then
                If CInt(qddeResult.floorfrom) <> CInt(qddeResult.floorto) Then
                    If qddeResult.floorfrom = -100 Or qddeResult.floorto = -100 Then
                        ToFloor = Math.Abs(CDbl(qddeResult.floorto) - PaperClass.GetMinLay) + 1
                    Else
                        ToFloor = Math.Abs(CInt(qddeResult.floorto) - CInt(qddeResult.floorfrom))
                    End If
                    BtyBToTol += BtyBToGj * ToFloor
                    baseFromFloor = ComponentMath.CTDbl(BtyBToGj) & "×" & ToFloor + 1 & "层"
                    If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                        BtyBToGj = BtyBToGj * (ToFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor)
                        AddLayerData(quanbuqd, Layeridx, idx, FloorItem)
                    Else
                        BtyBToGj = BtyBToGj * (ToFloor + 1)
                        If RemVFrom = "" Then
                            RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                        Else
                            RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                        End If
                        FloorItem.SubItems(1).Text = GetFloorStr(qddeResult.floorfrom) & "-" & GetFloorStr(qddeResult.floorto) & "层"
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        FloorItem.SubItems.Add(baseFromFloor & "同上楼层计算式")
                    End If
                Else
                    If RemVFrom = "" Then
                        RemVFrom = ComponentMath.CTDbl(BtyBToGj)
                    Else
                        RemVFrom = RemVFrom & "+" & ComponentMath.CTDbl(BtyBToGj)
                    End If
                    If CDbl(qddeResult.floorfrom) = SgFloornum Then
                        FloorItem.SubItems(1).Text = ShouG
                        FloorItem.SubItems.Add("")
                        FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                        AddLayerData(quanbuqd, Layeridx, idx, FloorItem)
                    Else
                        If Math.Abs(BtyBToGj - RemToV) > 0.001 Then
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            AddLayerData(quanbuqd, Layeridx, idx, FloorItem)
                        Else
                            FloorItem.SubItems.Add("")
                            FloorItem.SubItems.Add(ComponentMath.CTDbl(BtyBToGj))
                            FloorItem.SubItems(1).Text = GetFloorStr(FloorItem.SubItems(1).Text) & "层"
                            FloorItem.SubItems.Add("同上楼层计算式")
                        End If
                    End If
                End If
                If qddeResult.pro.Contains("清单") Then
                    QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                    QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    ReMFromValue = BtyBToTol
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                Else
                    If Math.Abs(BtyBToTol - ReMFromValue) <= 0.001 Then
                        QdItem.SubItems.Add(PubJssClass.CTDbl(ReMFromValue))
                        QdItem.SubItems.Add("同上清单计算式子")
                        QdItem.Items.Clear()
                    Else
                        QdItem.SubItems.Add(PubJssClass.CTDbl(BtyBToTol))
                        QdItem.SubItems.Add(zero.ClearZero(RemVFrom))
                    End If
                End If
            End If
        Next
        ' Nodes are built off-tree in grouptreeitem and added in one batch between BeginUpdate and
        ' EndUpdate. Clearing grouptreeitem afterwards empties only the holder, not the tree.
        Tree.BeginUpdate()
        '加入清单
        For Each DeItem In grouptreeitem
            Tree.Items.Add(DeItem)
        Next
        Tree.EndUpdate()
        grouptreeitem.Clear()
    End Sub
    ''' <summary>
    ''' Adds the component breakdown for list entries begIdx through endIdx inclusive under item.
    ''' Consecutive entries with the same Gj_name share one layer node, and each entry adds a
    ''' position node with position, result, formula, fno and fid. The layer's last column gets the
    ''' sum of its positions. Example: A 2, A 3, B 4 gives layer A totalling 5 and layer B totalling
    ''' 4; an A after B would open a second A node.
    ''' </summary>
    Private Sub AddLayerData(ByVal list As ArrayList, ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef item As System.Windows.Forms.TreeListViewItem)
        Dim TotalValue = 0.0
        Dim layeridx As Integer
        Dim LayerItem As System.Windows.Forms.TreeListViewItem
        Dim PosItem As System.Windows.Forms.TreeListViewItem
        Dim CptResult As DataResluts
        Dim TmpResult As DataResluts
        ' The list parameter hides the class's list field here, so every read uses the caller's
        ' quanbuqd.
        CptResult = list.Item(begIdx)
        LayerItem = New System.Windows.Forms.TreeListViewItem("")
        LayerItem.SubItems.Add(CptResult.Gj_name)
        LayerItem.SubItems.Add("")
        item.Items.Add(LayerItem)
        PosItem = New System.Windows.Forms.TreeListViewItem("")
        LayerItem.Items.Add(PosItem)
        PosItem.SubItems.Add(CptResult.position)
        PosItem.SubItems.Add("")
        PosItem.SubItems.Add(ComponentMath.CTDbl(CptResult.result))
        PosItem.SubItems.Add(CptResult.formula)
        PosItem.SubItems.Add(CptResult.fno)
        PosItem.SubItems.Add(CptResult.fid)
        TotalValue += CptResult.result
        ' When endIdx equals begIdx the loop is skipped, and only the first layer is closed below.
        For layeridx = begIdx + 1 To endIdx
            TmpResult = list.Item(layeridx)
            ' A name change closes the open layer with its total before a new layer starts.
            If CptResult.Gj_name <> TmpResult.Gj_name Then
                LayerItem.SubItems.Add(ComponentMath.CTDbl(TotalValue))
                TotalValue = 0.0
                CptResult = TmpResult
                LayerItem = New System.Windows.Forms.TreeListViewItem("")
                LayerItem.SubItems.Add(CptResult.Gj_name)
                LayerItem.SubItems.Add("")
                item.Items.Add(LayerItem)
                PosItem = New System.Windows.Forms.TreeListViewItem("")
                LayerItem.Items.Add(PosItem)
                PosItem.SubItems.Add(CptResult.position)
                PosItem.SubItems.Add("")
                PosItem.SubItems.Add(ComponentMath.CTDbl(CptResult.result))
                PosItem.SubItems.Add(CptResult.formula)
                PosItem.SubItems.Add(CptResult.fno)
                PosItem.SubItems.Add(CptResult.fid)
                TotalValue += CptResult.result
            Else
                CptResult = TmpResult
                '如果构件名称相同，将其加入同一个节点
                PosItem = New System.Windows.Forms.TreeListViewItem("")
                LayerItem.Items.Add(PosItem)
                PosItem.SubItems.Add(CptResult.position)
                PosItem.SubItems.Add("")
                PosItem.SubItems.Add(ComponentMath.CTDbl(CptResult.result))
                PosItem.SubItems.Add(CptResult.formula)
                PosItem.SubItems.Add(CptResult.fno)
                PosItem.SubItems.Add(CptResult.fid)
                TotalValue += CptResult.result
            End If
        Next
        ' The last open layer is closed here because no name change follows it.
        LayerItem.SubItems.Add(ComponentMath.CTDbl(TotalValue))
    End Sub
    ''' <summary>
    ''' Builds a flatter tree: one node per fb_name, and under it one node per item with its total,
    ''' but no floor or component rows. Input is sorted and chunked through GetqdFZ and
    ''' QDOrderArraylist in the same way as in AddFbQdDeTree. Each entry contributes
    ''' GetFloors(floorfrom, floorto) times its result, and consecutive entries with the same
    ''' fb_name, qd_no and value add into one item total.
    ''' </summary>
    Public Sub AddDORLETORTree(ByVal grouplist As ArrayList)
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()
        Tree.Items.SortOrder = Windows.Forms.SortOrder.None
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim QdIdx As Integer
        Dim DeIdx As Integer
        Dim QdItem As System.Windows.Forms.TreeListViewItem
        Dim FbItem As System.Windows.Forms.TreeListViewItem
        Dim TreeItem As System.Windows.Forms.TreeListViewItem
        Dim FbCompare As New FbQddeReverserClass
        Dim itemIdx As Integer
        Dim oldno As String
        Dim deName As String
        Dim qddeResult As DataResluts
        Dim deobjval As String
        Dim grouptreeitem As Collection
        Dim baseFromFloor As Double
        Dim deltailForm As DataResluts
        Dim item As Object
        Dim qdListLoop As ArrayList
        Dim qidx As Integer = 0
        Dim quanbuqd As New ArrayList
        grouplist.Sort(FbCompare)
        Do While GetqdFZ(grouplist, qidx, qdListLoop)
            If qdListLoop IsNot Nothing Then
                If qdListLoop.Count <> 0 Then
                    QDOrderArraylist(qdListLoop)
                    For aidx As Integer = 0 To qdListLoop.Count - 1
                        quanbuqd.Add(qdListLoop(aidx))
                    Next
                End If
            End If
        Loop
        grouptreeitem = New Collection
        QdIdx = 0
        DeIdx = 0
        Dim FloorNum As Integer
        qddeResult = quanbuqd.Item(0)
        FbItem = New System.Windows.Forms.TreeListViewItem("")
        FbItem.SubItems.Add(qddeResult.fb_name)
        grouptreeitem.Add(FbItem)
        FbItem.Items.SortOrder = Windows.Forms.SortOrder.None
        oldno = ""
        ' deobjval plays the role oldparNo plays in AddFbQdDeTree. A 清单 sets it to its qd_no, so
        ' 定额 entries with that parent_no are numbered under it without a header.
        If qddeResult.pro.Contains("清单") Then
            '转换清单单位
            QdIdx += 1
            deobjval = qddeResult.qd_no
            QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
            QdItem.SubItems.Add(qddeResult.qd_no)
            QdItem.SubItems.Add(qddeResult.qd_na & qddeResult.value)
            ' GetOnlyTz is given qd_no, oldno, value and remark, and oldno is then shown in its
            ' own column.
            GetOnlyTz(qddeResult.qd_no, oldno, qddeResult.value, qddeResult.remark)
            QdItem.SubItems.Add(oldno)
            QdItem.SubItems.Add(qddeResult.dw)
            FbItem.Items.Add(QdItem)
        Else
            QdIdx += 1
            deobjval = qddeResult.parent_no
            QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
            QdItem.SubItems.Add(qddeResult.parent_no)
            QdItem.SubItems.Add(qddeResult.Parent_name)
            FbItem.Items.Add(QdItem)
            DeIdx += 1
            deName = qddeResult.qd_na
            QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx & "." & DeIdx)
            QdItem.SubItems.Add(qddeResult.qd_no)
            ' A non-empty value is worked into the 定额 name: it replaces the text C20 where
            ' present, and is otherwise put in front. Example: value C30 turns 'C20 slab' into
            ' 'C30 slab' and 'slab' into 'C30slab'.
            If qddeResult.value IsNot Nothing AndAlso qddeResult.value <> "" Then
                If deName.Contains("C20") Then
                    deName = deName.Replace("C20", qddeResult.value)
                Else
                    deName = qddeResult.value & deName
                End If
            End If
            QdItem.SubItems.Add(deName)
            ' The empty column keeps 定额 rows in line with the column that 清单 rows fill from
            ' GetOnlyTz.
            QdItem.SubItems.Add("")
            QdItem.SubItems.Add(qddeResult.dw)
            FbItem.Items.Add(QdItem)
        End If
        ' An item's total is FloorNum × result summed over its entries. For example, entries of 5
        ' over 3 floors and 2 over 1 floor give 17.
        FloorNum = GetFloors(qddeResult.floorfrom, qddeResult.floorto)
        baseFromFloor = FloorNum * qddeResult.result
        ' A single-entry list never enters the loop, so its total is written here.
        If quanbuqd.Count = 1 Then
            QdItem.SubItems.Add(PubJssClass.CTDbl(baseFromFloor))
        End If
        For itemIdx = 1 To quanbuqd.Count - 1
            deltailForm = quanbuqd.Item(itemIdx)
            ' An fb_name change closes the item with its total, colours 清单 rows with bkCol, then
            ' opens a new fb_name node and a new item.
            If qddeResult.fb_name <> deltailForm.fb_name Then
                QdItem.SubItems.Add(PubJssClass.CTDbl(baseFromFloor))
                If qddeResult.pro.Contains("清单") Then
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                End If
                qddeResult = deltailForm
                FbItem = New System.Windows.Forms.TreeListViewItem("")
                FbItem.SubItems.Add(qddeResult.fb_name)
                grouptreeitem.Add(FbItem)
                If qddeResult.pro.Contains("清单") Then
                    '转换清单单位
                    QdIdx += 1
                    DeIdx = 0
                    QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
                    deobjval = qddeResult.qd_no
                    QdItem.SubItems.Add(qddeResult.qd_no)
                    QdItem.SubItems.Add(qddeResult.qd_na & qddeResult.value)
                    GetOnlyTz(qddeResult.qd_no, oldno, qddeResult.value, qddeResult.remark)
                    QdItem.SubItems.Add(oldno)
                    QdItem.SubItems.Add(qddeResult.dw)
                    FbItem.Items.Add(QdItem)
                Else
                    ' QdIdx keeps counting across fb_name nodes, while DeIdx restarts with each
                    ' new header.
                    If Not qddeResult.parent_no = deobjval Then
                        QdIdx += 1
                        deobjval = qddeResult.parent_no
                        DeIdx = 0
                        QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
                        QdItem.SubItems.Add(qddeResult.parent_no)
                        QdItem.SubItems.Add(qddeResult.Parent_name)
                        FbItem.Items.Add(QdItem)
                    End If
                    DeIdx += 1
                    QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx & "." & DeIdx)
                    deName = qddeResult.qd_na
                    QdItem.SubItems.Add(qddeResult.qd_no)
                    If qddeResult.value IsNot Nothing AndAlso qddeResult.value <> "" Then
                        If deName.Contains("C20") Then
                            deName = deName.Replace("C20", qddeResult.value)
                        Else
                            deName = qddeResult.value & deName
                        End If
                    End If
                    QdItem.SubItems.Add(deName)
                    QdItem.SubItems.Add("")
                    QdItem.SubItems.Add(qddeResult.dw)
                    FbItem.Items.Add(QdItem)
                End If
                FloorNum = GetFloors(qddeResult.floorfrom, qddeResult.floorto)
                baseFromFloor = FloorNum * qddeResult.result
            ElseIf qddeResult.qd_no <> deltailForm.qd_no OrElse qddeResult.value <> deltailForm.value Then
                QdItem.SubItems.Add(PubJssClass.CTDbl(baseFromFloor))
                If qddeResult.pro.Contains("清单") Then
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                End If
                qddeResult = deltailForm
                If qddeResult.pro.Contains("清单") Then
                    '转换清单单位
                    QdIdx += 1
                    DeIdx = 0
                    QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
                    deobjval = qddeResult.qd_no
                    QdItem.SubItems.Add(qddeResult.qd_no)
                    QdItem.SubItems.Add(qddeResult.qd_na & qddeResult.value)
                    GetOnlyTz(qddeResult.qd_no, oldno, qddeResult.value, qddeResult.remark)
                    QdItem.SubItems.Add(oldno)
                    QdItem.SubItems.Add(qddeResult.dw)
                    FbItem.Items.Add(QdItem)
                Else
                    If Not qddeResult.parent_no = deobjval Then
                        QdIdx += 1
                        deobjval = qddeResult.parent_no
                        DeIdx = 0
                        QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx)
                        QdItem.SubItems.Add(qddeResult.parent_no)
                        QdItem.SubItems.Add(qddeResult.Parent_name)
                        FbItem.Items.Add(QdItem)
                    End If
                    DeIdx += 1
                    QdItem = New System.Windows.Forms.TreeListViewItem(QdIdx & "." & DeIdx)
                    QdItem.SubItems.Add(qddeResult.qd_no)
                    deName = qddeResult.qd_na
                    If qddeResult.value IsNot Nothing AndAlso qddeResult.value <> "" Then
                        If deName.Contains("C20") Then
                            deName = deName.Replace("C20", qddeResult.value)
                        Else
                            deName = qddeResult.value & deName
                        End If
                    End If
                    QdItem.SubItems.Add(deName)
                    QdItem.SubItems.Add("")
                    QdItem.SubItems.Add(qddeResult.dw)
                    FbItem.Items.Add(QdItem)
                End If
                FloorNum = GetFloors(qddeResult.floorfrom, qddeResult.floorto)
                baseFromFloor = FloorNum * qddeResult.result
            Else
                qddeResult = deltailForm
                FloorNum = GetFloors(qddeResult.floorfrom, qddeResult.floorto)
                baseFromFloor += FloorNum * qddeResult.result
            End If
            ' The last entry's item is closed here whichever path it took, with bkCol applied only
            ' to 清单 rows.
            If itemIdx = quanbuqd.Count - 1 Then
                If qddeResult.pro.Contains("清单") Then
                    QdItem.SubItems.Add(PubJssClass.CTDbl(baseFromFloor))
                    QdItem.BackColor = bkCol
                    For Each item In QdItem.SubItems
                        item.BackColor = bkCol
                    Next
                Else
                    QdItem.SubItems.Add(PubJssClass.CTDbl(baseFromFloor))
                End If
            End If
        Next
        ' Nodes are built off-tree in grouptreeitem and then added in one batch. Clearing the
        ' holder afterwards leaves the tree's items in place.
        Tree.Items.Clear()
        Tree.BeginUpdate()
        '加入清单
        For Each TreeItem In grouptreeitem
            Tree.Items.Add(TreeItem)
        Next
        Tree.EndUpdate()
        grouptreeitem.Clear()
    End Sub
End Class
