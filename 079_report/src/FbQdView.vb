' Turns bill-of-quantities result records into a filtered flat list and into tree views for a
' report. init hands in the tree control, the shared list and the two result collections, and
' registers the beam classes that may be merged. DataInsert refills list through AddCol, which can
' divert those beam rows to CombingGrid so that matching rows become one. AddFbQdTree sorts and
' regroups a caller's list into one walk order, and AddLayerData expands each closed floor row
' from records read out of list. AddDORLETORTree builds only section and bill item totals, using
' GetOnlyTz for the feature text.
Imports Func

''' <summary>
''' Fills list with bill-of-quantities results and builds summary trees from them. AddFbQdTree
''' builds section, numbered bill item, floor row, component and position levels; AddDORLETORTree builds
''' section and bill item totals.
''' </summary>
Public Class FbQdView
    Inherits ViewClass

    '钢筋类清单的结果集
    Public qdkResultCol As New Collection
    '施工类清单的结果集
    Public sgqdkResultCol As New Collection


    ''' <summary>
    ''' Stores the tree control, the shared output list and the floor collection in base-class
    ''' members and replaces both result collections. It also adds five beam class names to
    ''' GridCptClass, each keyed by its own name, so that AddCol can test membership with Contains.
    ''' </summary>
    Public Sub init(treelist As System.Windows.Forms.TreeListView, ByRef list As ArrayList, qdkResultcol As Collection, sgqdkResultCol As Collection, addfloorcol As Collection)
        Tree = treelist
        Me.list = list
        Me.addfloorcol = addfloorcol

        Me.qdkResultCol = qdkResultcol
        Me.sgqdkResultCol = sgqdkResultCol

        GridCptClass.Add("基础梁", "基础梁")
        GridCptClass.Add("框架梁", "框架梁")
        GridCptClass.Add("次梁", "次梁")
        GridCptClass.Add("独立梁", "独立梁")
        GridCptClass.Add("连梁", "连梁")
    End Sub

    Public Overrides Sub DataInsert(nebn As Boolean, ZeroBn As Boolean, floorbn As Boolean, iscombine As Boolean)
        ' Clearing first stops repeated calls from stacking rows. The rebar-type rows are then
        ' added ahead of the construction-type rows.
        list.Clear()

        AddCol(qdkResultCol, nebn, ZeroBn, floorbn, iscombine)
        ' The construction-type collection always keeps negative values and is never merged.
        ' ZeroBn and floorbn still apply to it.
        AddCol(sgqdkResultCol, True, ZeroBn, floorbn, False)
    End Sub

    ''' <summary>
    ''' Copies one collection into list in collection order. Rows of merge-eligible beam classes are
    ''' held back, one ArrayList per class in gridCol. CombingGrid appends them afterwards, so they
    ''' land after every ordinary row of this collection.
    ''' </summary>
    Private Sub AddCol(col As Collection, nebn As Boolean, ZeroBn As Boolean, floorbn As Boolean, iscombine As Boolean)

        Dim gridCol As New Collection

        Dim result As DataResluts
        For Each result In col
            ' With floorbn set, a row must pass both the floor check and the component-class
            ' check. Without floorbn, neither filter applies.
            If floorbn Then
                If Not IsInFloor(result) Then Continue For
                If Not IsInCptClass(result) Then Continue For
            End If

            ' Drops negatives unless nebn is set, and near-zero values unless ZeroBn is set. With
            ' ZeroBn False, 0.0004 and -0.0004 are dropped while 0.0005 is kept. A negative row is
            ' kept only when nebn is set and its magnitude is at least 0.0005, or ZeroBn is set.
            If (result.result < 0 And Not nebn) Or (Math.Abs(CDbl(result.result)) < 0.0005 And Not ZeroBn) Then
                Continue For
            End If

            '判断是否整理网基类名称
            If iscombine AndAlso GridCptClass.Contains(result.cptclass) Then
                ' The class list in gridCol is created on the class's first row and keyed by the
                ' class name. CType is needed because Collection returns Object.
                If gridCol.Contains(result.cptclass) Then
                    CType(gridCol(result.cptclass), ArrayList).Add(result)
                Else
                    Dim AL As New ArrayList
                    AL.Add(result)
                    gridCol.Add(AL, result.cptclass)
                End If

            Else
                list.Add(result)
            End If
        Next

        If iscombine Then
            CombingGrid(gridCol)
        End If

    End Sub

    ''' <summary>
    ''' For each beam class, sorts its rows and walks them once, merging each run of rows that agree
    ''' with the run's first row on qd_no, value, floorfrom, Gj_name, remark, TQD and pfid. A merged
    ''' run becomes one row: the head, with its result set to the run's sum, its formula replaced by
    ''' the joined member formulas, and its position taken from the last later member whose fid
    ''' equals its pfid.
    ''' </summary>
    Private Sub CombingGrid(gridCol As Collection)
        If gridCol Is Nothing Then Return
        If gridCol.Count = 0 Then Return

        Dim result As New DataResluts
        Dim resultt As DataResluts

        Dim firstformula As String
        Dim firstmter As String
        Dim nexttmter As String

        Dim firstresult As Double

        Dim firstpostion As String

        Dim firstipnost As Integer

        Dim AL As ArrayList

        Dim gridCombiner As New GridReverserClass

        ' Collection indices are 1-based, hence 1 To Count.
        For ii As Integer = 1 To gridCol.Count
            AL = CType(gridCol(ii), ArrayList)
            ' The merge joins only adjacent rows. Sorting with GridReverserClass is what brings
            ' matching rows together; matches separated by a non-matching row stay apart.
            AL.Sort(gridCombiner)

            ' result is the head of the open run. firstresult, firstformula and firstpostion
            ' accumulate the run, and firstipnost counts its members.
            result = AL(0)

            firstformula = result.formula
            firstresult = result.result
            firstpostion = result.position
            firstipnost = 1

            ' A lone row goes to list unchanged.
            If AL.Count = 1 Then
                list.Add(result)
            Else
                For i As Integer = 1 To AL.Count - 1
                    resultt = AL(i)
                    ' Each candidate is compared with the run head, not with the previous row.
                    If result.qd_no = resultt.qd_no And result.value = resultt.value _
                    And result.floorfrom = resultt.floorfrom And result.Gj_name = resultt.Gj_name And result.remark = resultt.remark And result.TQD = resultt.TQD And result.pfid = resultt.pfid Then
                        firstresult += resultt.result

                        If resultt.fid = resultt.pfid Then
                            firstpostion = resultt.position
                        End If

                        ' On the second member, the head's own formula is rewritten with its
                        ' 【name(GetGirdMS text)】 prefix as well; later members only append.
                        ' Example: head A at 2.0 with f1 and member B at 3.0 with f2 give 5.0 and
                        ' 【A(m1)】f1+【B(m2)】f2.
                        If firstipnost = 1 Then
                            firstmter = GetGirdMS(result.Gj_id)
                            nexttmter = GetGirdMS(resultt.Gj_id)
                            firstformula = "【" & result.Gj_name & "(" & firstmter & ")】" & result.formula & "+【" & resultt.Gj_name & "(" & nexttmter & ")】" & resultt.formula
                        Else
                            nexttmter = GetGirdMS(resultt.Gj_id)
                            firstformula &= "+【" & resultt.Gj_name & "(" & nexttmter & ")】" & resultt.formula
                        End If

                        firstipnost += 1

                    Else
                        ' A mismatch closes the run. A single-member run is emitted as is. A
                        ' longer run first has its head's formula, result and position overwritten
                        ' with the accumulated values. resultt then becomes the new head.
                        If firstipnost = 1 Then
                            list.Add(result)
                        Else
                            result.formula = firstformula
                            result.result = firstresult
                            result.position = firstpostion
                            list.Add(result)
                        End If
                        result = resultt
                        firstformula = result.formula
                        firstresult = result.result
                        firstpostion = result.position
                        firstipnost = 1
                    End If

                    ' The last row has no successor to trigger a close, so the open run is emitted
                    ' here. This covers both a run that just absorbed the last row and a head
                    ' newly made from it.
                    If i = AL.Count - 1 Then
                        If firstipnost = 1 Then
                            list.Add(result)
                        Else
                            result.formula = firstformula
                            result.result = firstresult
                            result.position = firstpostion
                            list.Add(result)
                        End If
                    End If
                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Clears the tree, then walks the regrouped rows once, keeping one open section, one open bill
    ''' item and one open floor row. A floor row closes when the next row changes section, bill item
    ''' or floor, and at the last row. Closing writes its caption, quantity and formula, and adds
    ''' component children unless the value repeats the previous floor's. A bill item closes with
    ''' its total and a + list of its floor quantities.
    ''' </summary>
    Public Sub AddFbQdTree(grouplist As ArrayList, tzbn As Boolean)
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()

        ' Sorting is switched off so items keep the insertion order chosen here.
        Tree.Items.SortOrder = SortOrder.None
        ' A missing or empty grouplist leaves the tree cleared.
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub

        Dim fbItem As TreeListViewItem
        Dim qdItem As TreeListViewItem
        Dim poItem As TreeListViewItem
        Dim fItem As TreeListViewItem

        Dim formulaStr As String
        Dim result As DataResluts
        Dim resultt As DataResluts
        Dim qd_name As String
        Dim total_result As Double

        Dim tfo As Integer

        Dim firstresult As Double
        Dim firstformula As String
        Dim prepo As Double

        Dim iii As Integer
        Dim jjj As Integer

        Dim temp_list As ArrayList
        Dim oorr As New FbQdReverserClass
        ' grouplist is sorted in place with FbQdReverserClass before GetqdFZ splits it, starting
        ' from cursor jjj = 0.
        grouplist.Sort(oorr)

        Dim totalcol As New Collection

        '对排序重新组阵
        Dim jii As Integer
        Dim orderlist As New ArrayList
        jjj = 0


        ' GetqdFZ is called until it returns False. Each non-empty temp_list it yields is
        ' reordered by QDOrderArraylist and appended, so orderlist is built only from these
        ' chunks. orderlist(0) is read below, so at least one chunk must hold rows.
        While GetqdFZ(grouplist, jjj, temp_list)

            If temp_list Is Nothing Then
                Continue While
            End If
            If temp_list.Count = 0 Then
                Continue While
            End If

            QDOrderArraylist(temp_list)

            For jii = 0 To temp_list.Count - 1
                orderlist.Add(temp_list(jii))
            Next

        End While


        ' qdnum numbers bill items across the whole tree and is not reset per section.
        Dim qdnum = 0

        ' The first row opens the first section, bill item and floor row. The loop from index 1
        ' compares each row with result, which is the head of the open floor row.
        result = orderlist(0)

        fbItem = New TreeListViewItem("")
        fbItem.SubItems.Add(result.fb_name)
        totalcol.Add(fbItem)
        fbItem.Items.SortOrder = SortOrder.None

        qd_name = result.qd_na

        ' total_result is the open bill item's running total, and firstresult is the open floor
        ' row's per-floor quantity. Both start from the first row's result.
        total_result = result.result
        firstresult = result.result
        ' GetTz receives qd_name, tzbn and addfloorcol along with the row's bill fields. The
        ' caption below shows qd_no and qd_name on two lines.
        GetTz(result.qd_no, result, qd_name, result.TQD, result.remark, tzbn, addfloorcol)

        qdnum += 1
        qdItem = New TreeListViewItem(qdnum)
        qdItem.SubItems.Add(result.qd_no & vbNewLine & qd_name)
        qdItem.SubItems.Add(result.dw)
        fbItem.Items.Add(qdItem)

        formulaStr = ""
        firstformula = ""
        ' prepo holds the per-floor quantity of the last floor row that was expanded. The value -1
        ' makes the first floor row of each bill item count as different.
        prepo = -1

        poItem = New TreeListViewItem("")
        poItem.SubItems.Add(result.floorfrom)
        qdItem.Items.Add(poItem)

        ' With a single row the loop below never runs, so that row's floor row and bill item are
        ' closed here by the same rules.
        If orderlist.Count = 1 Then
            ' A floor range multiplies by the floor count tfo + 1. Example: floorfrom 2, floorto 5
            ' and firstresult 10 give tfo 3, total_result 10 + 30 = 40, formula 10×4层 and floor
            ' quantity 40. If either end is -100, tfo is floorto minus PaperClass.GetMinLay plus
            ' one.
            If result.floorfrom <> result.floorto Then
                If result.floorfrom = -100 Or result.floorto = -100 Then
                    tfo = Math.Abs(result.floorto - PaperClass.GetMinLay + 1)
                Else
                    tfo = Math.Abs(result.floorto - result.floorfrom)
                End If
                ' Only tfo extra copies are added, because one floor's quantity is already in
                ' total_result.
                total_result = total_result + firstresult * tfo

                firstformula = CTDbl(firstresult) & "×" & (tfo + 1) & "层"
                firstresult = firstresult * (tfo + 1)

                If formulaStr = "" Then
                    formulaStr = ComponentMath.CTDbl(firstresult)
                Else
                    formulaStr = formulaStr & "+" & ComponentMath.CTDbl(firstresult)
                End If
                poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"

                poItem.SubItems.Add("")
                poItem.SubItems.Add(CTDbl(firstresult))
                poItem.SubItems.Add(firstformula)
                AddLayerData(0, 0, poItem)

            Else
                If formulaStr = "" Then
                    formulaStr = ComponentMath.CTDbl(firstresult)
                Else
                    formulaStr = formulaStr & "+" & ComponentMath.CTDbl(firstresult)
                End If

                ' A single floor equal to SgFloornum takes ShouG as its caption. Any other floor
                ' is labelled by GetFloorStr plus 层.
                If result.floorfrom = SgFloornum Then
                    poItem.SubItems(1).Text = ShouG
                    poItem.SubItems.Add("")
                    poItem.SubItems.Add(CTDbl(firstresult))

                    AddLayerData(0, 0, poItem)
                Else
                    poItem.SubItems.Add("")
                    poItem.SubItems.Add(CTDbl(firstresult))
                    poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                    AddLayerData(0, 0, poItem)
                End If

            End If

            qdItem.SubItems.Add(CTDbl(total_result))
            qdItem.SubItems.Add(formulaStr)
        End If

        ' frist_si is the orderlist index of the open floor row's first record. When that row
        ' closes, frist_si to iii - 1 is the range handed to AddLayerData.
        Dim frist_si = 0
        For iii = 1 To orderlist.Count - 1
            resultt = orderlist(iii)

            ' A section change closes the floor row and the bill item, then opens a new section,
            ' bill item and floor row headed by resultt.
            If result.fb_name <> resultt.fb_name Then

                If result.floorfrom <> result.floorto Then
                    If result.floorfrom = -100 Or result.floorto = -100 Then
                        tfo = Math.Abs(result.floorto - PaperClass.GetMinLay + 1)
                    Else
                        tfo = Math.Abs(result.floorto - result.floorfrom)
                    End If
                    total_result = total_result + firstresult * tfo

                    firstformula = CTDbl(firstresult) & "×" & (tfo + 1) & "层"

                    ' The per-floor value is compared with prepo before multiplying. Within 0.001,
                    ' the formula gets the 同上楼层计算式 marker and no component children are added.
                    ' Otherwise prepo moves to this value and the children are built.
                    If Math.Abs(firstresult - prepo) > 0.001 Then

                        prepo = firstresult
                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If
                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"

                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula)
                        AddLayerData(frist_si, iii - 1, poItem)
                    Else
                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If

                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula & " 同上楼层计算式")
                    End If

                Else
                    If formulaStr = "" Then
                        formulaStr = CTDbl(firstresult)
                    Else
                        formulaStr = formulaStr & "+" & CTDbl(firstresult)
                    End If

                    ' SgFloornum always gets children. Other single floors get children only when
                    ' they differ from prepo by more than 0.001; otherwise they get the 同上楼层计算式
                    ' marker.
                    If result.floorfrom = SgFloornum Then
                        poItem.SubItems(1).Text = ShouG
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))

                        AddLayerData(frist_si, iii - 1, poItem)
                    ElseIf Math.Abs(firstresult - prepo) > 0.001 Then
                        prepo = firstresult
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                        AddLayerData(frist_si, iii - 1, poItem)
                    Else
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add("同上楼层计算式")
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                    End If

                End If

                qdItem.SubItems.Add(CTDbl(total_result))
                qdItem.SubItems.Add(formulaStr)

                ' The new floor row starts at resultt, so frist_si moves to iii before result
                ' advances.
                frist_si = iii

                result = resultt
                fbItem = New TreeListViewItem("")
                fbItem.SubItems.Add(result.fb_name)
                totalcol.Add(fbItem)
                fbItem.Items.SortOrder = SortOrder.None

                qd_name = result.qd_na

                total_result = result.result
                firstresult = result.result

                GetTz(result.qd_no, result, qd_name, result.TQD, result.remark, tzbn, addfloorcol)

                qdnum += 1
                qdItem = New TreeListViewItem(qdnum)
                qdItem.SubItems.Add(result.qd_no & vbNewLine & qd_name)
                qdItem.SubItems.Add(result.dw)
                fbItem.Items.Add(qdItem)
                formulaStr = ""
                firstformula = ""


                poItem = New TreeListViewItem("")
                poItem.SubItems.Add(result.floorfrom)
                ' Resetting prepo makes sure the new bill item's first floor row is never marked
                ' as a repeat.
                prepo = -1
                qdItem.Items.Add(poItem)
            Else

                ' Within a section, equal qd_no, remark and TQD keep the row in the open bill
                ' item, at lastqdname. Any other difference falls through to jump.
                If result.qd_no = resultt.qd_no Then
                    If result.remark <> resultt.remark Then GoTo jump
                    If result.TQD = resultt.TQD Then GoTo lastqdname
                End If

' Closes the floor row and bill item as a section change does, but the new numbered bill item is
' added under the current section.
jump:
                If result.floorfrom <> result.floorto Then
                    If result.floorfrom = -100 Or result.floorto = -100 Then
                        tfo = Math.Abs(result.floorto - PaperClass.GetMinLay + 1)
                    Else
                        tfo = Math.Abs(result.floorto - result.floorfrom)
                    End If
                    total_result = total_result + firstresult * tfo

                    firstformula = CTDbl(firstresult) & "×" & (tfo + 1) & "层"

                    If Math.Abs(firstresult - prepo) > 0.001 Then

                        prepo = firstresult
                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If
                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"

                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula)

                        AddLayerData(frist_si, iii - 1, poItem)
                    Else

                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If
                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula & " 同上楼层计算式")
                    End If

                Else
                    If formulaStr = "" Then
                        formulaStr = CTDbl(firstresult)
                    Else
                        formulaStr = formulaStr & "+" & CTDbl(firstresult)
                    End If

                    If result.floorfrom = SgFloornum Then
                        poItem.SubItems(1).Text = ShouG
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))

                        AddLayerData(frist_si, iii - 1, poItem)
                    ElseIf Math.Abs(firstresult - prepo) > 0.001 Then
                        prepo = firstresult
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                        ' This close also writes firstformula. For a single-floor row it is the
                        ' empty string, cleared when the floor row or bill item opened.
                        poItem.SubItems.Add(firstformula)

                        AddLayerData(frist_si, iii - 1, poItem)
                    Else
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add("同上楼层计算式")
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"

                    End If

                End If

                qdItem.SubItems.Add(CTDbl(total_result))
                qdItem.SubItems.Add(formulaStr)

                frist_si = iii

                result = resultt

                qd_name = result.qd_na
                total_result = result.result
                firstresult = result.result
                GetTz(result.qd_no, result, qd_name, result.TQD, result.remark, tzbn, addfloorcol)

                qdnum += 1
                qdItem = New TreeListViewItem(qdnum)
                qdItem.SubItems.Add(result.qd_no & vbNewLine & qd_name)
                qdItem.SubItems.Add(result.dw)
                fbItem.Items.Add(qdItem)
                formulaStr = ""
                firstformula = ""

                poItem = New TreeListViewItem("")
                poItem.SubItems.Add(result.floorfrom)
                prepo = -1
                qdItem.Items.Add(poItem)

                ' Skips the same-item handling so the last-row check still runs for the new bill
                ' item.
                GoTo lastitem
' A row on a new floor closes the open floor row and opens another, adding its result to
' total_result. A row on the same floor is summed into both totals without a new row.
lastqdname:
                If result.floorfrom <> resultt.floorfrom Then
                    If result.floorfrom <> result.floorto Then
                        If result.floorfrom = -100 Or result.floorto = -100 Then
                            tfo = Math.Abs(result.floorto - PaperClass.GetMinLay + 1)
                        Else
                            tfo = Math.Abs(result.floorto - result.floorfrom)
                        End If
                        total_result = total_result + firstresult * tfo

                        firstformula = CTDbl(firstresult) & "×" & (tfo + 1) & "层"

                        If Math.Abs(firstresult - prepo) > 0.001 Then

                            prepo = firstresult
                            firstresult = firstresult * (tfo + 1)

                            If formulaStr = "" Then
                                formulaStr = CTDbl(firstresult)
                            Else
                                formulaStr = formulaStr & "+" & CTDbl(firstresult)
                            End If
                            poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"

                            poItem.SubItems.Add("")
                            poItem.SubItems.Add(CTDbl(firstresult))
                            poItem.SubItems.Add(firstformula)

                            AddLayerData(frist_si, iii - 1, poItem)
                        Else
                            firstresult = firstresult * (tfo + 1)

                            If formulaStr = "" Then
                                formulaStr = CTDbl(firstresult)
                            Else
                                formulaStr = formulaStr & "+" & CTDbl(firstresult)
                            End If
                            poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"
                            poItem.SubItems.Add("")
                            poItem.SubItems.Add(CTDbl(firstresult))
                            poItem.SubItems.Add(firstformula & " 同上楼层计算式")

                        End If


                    Else

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If

                        If result.floorfrom = SgFloornum Then
                            poItem.SubItems(1).Text = ShouG
                            poItem.SubItems.Add("")
                            poItem.SubItems.Add(CTDbl(firstresult))

                            AddLayerData(frist_si, iii - 1, poItem)
                        ElseIf Math.Abs(firstresult - prepo) > 0.001 Then
                            prepo = firstresult
                            poItem.SubItems.Add("")
                            poItem.SubItems.Add(CTDbl(firstresult))
                            poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"

                            AddLayerData(frist_si, iii - 1, poItem)
                        Else
                            poItem.SubItems.Add("")
                            poItem.SubItems.Add(CTDbl(firstresult))
                            poItem.SubItems.Add("同上楼层计算式")
                            poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                        End If

                    End If

                    ' The new floor row's first record is resultt, at index iii.
                    result = resultt
                    frist_si = iii

                    total_result = total_result + result.result
                    firstresult = result.result

                    poItem = New TreeListViewItem("")
                    poItem.SubItems.Add(result.floorfrom)
                    qdItem.Items.Add(poItem)
                    firstformula = ""
                Else
                    ' result stays the floor row's head, but its result field takes resultt's
                    ' value first. Example: head 4.0 and a same-floor row 1.5 give firstresult 5.5
                    ' and add 1.5 to total_result.
                    result.result = resultt.result
                    total_result = total_result + result.result
                    firstresult = firstresult + result.result
                End If
            End If

' Whatever branch ran, the last row leaves a floor row and a bill item open. They are closed here,
' with AddLayerData covering frist_si through iii inclusive.
lastitem:
            If iii = orderlist.Count - 1 Then
                If result.floorfrom <> result.floorto Then
                    If result.floorfrom = -100 Or result.floorto = -100 Then
                        tfo = Math.Abs(result.floorto - PaperClass.GetMinLay + 1)
                    Else
                        tfo = Math.Abs(result.floorto - result.floorfrom)
                    End If
                    total_result = total_result + firstresult * tfo

                    firstformula = CTDbl(firstresult) & "×" & (tfo + 1) & "层"

                    If Math.Abs(firstresult - prepo) > 0.001 Then

                        prepo = firstresult
                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If
                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"

                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula)

                        AddLayerData(frist_si, iii, poItem)
                    Else
                        firstresult = firstresult * (tfo + 1)

                        If formulaStr = "" Then
                            formulaStr = CTDbl(firstresult)
                        Else
                            formulaStr = formulaStr & "+" & CTDbl(firstresult)
                        End If
                        poItem.SubItems(1).Text = GetFloorStr(result.floorfrom) & "-" & GetFloorStr(result.floorto) & "层"
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add(firstformula & " 同上楼层计算式")
                    End If

                Else
                    If formulaStr = "" Then
                        formulaStr = CTDbl(firstresult)
                    Else
                        formulaStr = formulaStr & "+" & CTDbl(firstresult)
                    End If

                    If result.floorfrom = SgFloornum Then
                        poItem.SubItems(1).Text = ShouG
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))

                        AddLayerData(frist_si, iii, poItem)
                    ElseIf Math.Abs(firstresult - prepo) > 0.001 Then
                        prepo = firstresult
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                        AddLayerData(frist_si, iii, poItem)
                    Else
                        poItem.SubItems.Add("")
                        poItem.SubItems.Add(CTDbl(firstresult))
                        poItem.SubItems.Add("同上楼层计算式")
                        poItem.SubItems(1).Text = GetFloorStr(poItem.SubItems(1).Text) & "层"
                    End If
                End If

                qdItem.SubItems.Add(CTDbl(total_result))
                qdItem.SubItems.Add(formulaStr)
            End If
        Next

        ' Sections gathered in totalcol are added to the control only at the end, inside one
        ' BeginUpdate/EndUpdate pair.
        Tree.BeginUpdate()
        For Each fItem In totalcol
            Tree.Items.Add(fItem)
        Next
        Tree.EndUpdate()
        totalcol.Clear()
    End Sub


    ''' <summary>
    ''' Adds component and position rows under a floor row for records begIdx through endIdx of
    ''' list. Adjacent records with the same Gj_name share one component row ending with their
    ''' subtotal. Example: A 2.0, A 3.0, B 1.5 give A with subtotal 5 and two positions, then B with
    ''' 1.5. If endIdx is below begIdx, only the begIdx record is shown.
    ''' </summary>
    Private Sub AddLayerData(begIdx As Integer, endIdx As Integer, ByRef item As TreeListViewItem)
        Dim ii As Integer
        Dim Citem As TreeListViewItem
        Dim Ditem As TreeListViewItem

        Dim toprst As DataResluts
        Dim CResult As DataResluts
        Dim total As Double = 0

        toprst = list(begIdx)

        Citem = New TreeListViewItem("")
        Citem.SubItems.Add(toprst.Gj_name)
        ' The blank column puts the subtotal, added when the component closes, in the same column
        ' as the floor row's quantity.
        Citem.SubItems.Add("")
        item.Items.Add(Citem)

        Ditem = New TreeListViewItem("")
        Citem.Items.Add(Ditem)
        Ditem.SubItems.Add(toprst.position)
        Ditem.SubItems.Add("")
        Ditem.SubItems.Add(CTDbl(toprst.result))
        Ditem.SubItems.Add(toprst.formula)
        ' Each position row carries the record's result, formula, fno and fid after its position
        ' and a blank column.
        Ditem.SubItems.Add(toprst.fno)
        Ditem.SubItems.Add(toprst.fid)
        total += toprst.result

        For ii = begIdx + 1 To endIdx
            CResult = list(ii)

            ' Only adjacent records are grouped, so a name that reappears after another one gets a
            ' second component row.
            If toprst.Gj_name <> CResult.Gj_name Then
                Citem.SubItems.Add(CTDbl(total))
                total = 0

                toprst = CResult
                Citem = New TreeListViewItem("")
                Citem.SubItems.Add(CResult.Gj_name)
                Citem.SubItems.Add("")
                item.Items.Add(Citem)

                Ditem = New TreeListViewItem("")
                Citem.Items.Add(Ditem)
                Ditem.SubItems.Add(toprst.position)
                Ditem.SubItems.Add("")
                Ditem.SubItems.Add(CTDbl(toprst.result))
                Ditem.SubItems.Add(toprst.formula)
                Ditem.SubItems.Add(toprst.fno)
                Ditem.SubItems.Add(toprst.fid)
                total += toprst.result
            Else
                toprst = CResult
                Ditem = New TreeListViewItem("")
                Citem.Items.Add(Ditem)
                Ditem.SubItems.Add(toprst.position)
                Ditem.SubItems.Add("")
                Ditem.SubItems.Add(CTDbl(toprst.result))
                Ditem.SubItems.Add(toprst.formula)
                Ditem.SubItems.Add(toprst.fno)
                Ditem.SubItems.Add(toprst.fid)
                total += toprst.result
            End If
        Next
        ' Closes the last component, since no name change in the loop closed it.
        Citem.SubItems.Add(CTDbl(total))
    End Sub

    ''' <summary>
    ''' Builds numbered feature text for a bill code into tzStr from sys_qd_xmtz2 rows matching
    ''' fx_no, in orderid order. tzStr stays empty for a null code, a failed query or no rows. The
    ''' remark is appended after three spaces only when rows were found.
    ''' </summary>
    Private Sub GetOnlyTz(qd_no As String, ByRef tzStr As String, value As String, remark As String)
        tzStr = ""
        If qd_no Is Nothing Then Return
        Dim Total As Integer
        Dim tz_nr As String = "", tz_na As String = ""
        Dim Opath As DataSet = Nothing
        Dim ii As Integer

        ' The code binds to the ? placeholder through g_db.SqlParameters. Clearing first keeps any
        ' earlier parameter from being reused.
        Dim sql As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2 where fx_no=? order by orderid  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If Not g_db.QueryInterfacePara(sql, Opath, "工程量清单表的清单号出错") Then Exit Sub

        If Opath.Tables(0).Rows.Count = 0 Then
            Opath.Dispose()
            Opath = Nothing
            Exit Sub
        Else
            Total = 1
            For ii = 0 To Opath.Tables(0).Rows.Count - 1
                ' Rows with a null name or content, or with blank content, are skipped before
                ' Total is incremented, so the numbers stay contiguous.
                If IsDBNull(Opath.Tables(0).Rows(ii)(0)) Or IsDBNull(Opath.Tables(0).Rows(ii)(1)) Then
                    Continue For
                ElseIf CStr(Opath.Tables(0).Rows(ii)(1)).Trim.Length = 0 Then
                    Continue For
                Else
                    tz_na = CStr(Opath.Tables(0).Rows(ii)(0))
                    tz_nr = CStr(Opath.Tables(0).Rows(ii)(1))

                    ' The concrete strength grade row shows the passed value instead of the stored
                    ' content when value is not blank.
                    If tz_na = "混凝土强度等级" And Trim(value) <> "" Then
                        tz_nr = value
                    End If
                End If
                ' With islook set and a non-blank name, a line reads (n)name:content; otherwise it
                ' reads (n)content. Example: rows a:x and b:y with islook set give (1)a:x, a line
                ' break, then (2)b:y.
                If CBool(Opath.Tables(0).Rows(ii)("islook")) Then
                    If CStr(Opath.Tables(0).Rows(ii)(0)).Trim.Length = 0 Then
                        If Total = 1 Then
                            tzStr = "(" & Total & ")" & tz_nr
                        Else
                            tzStr &= vbNewLine & "(" & Total & ")" & tz_nr
                        End If
                    Else
                        If Total = 1 Then
                            tzStr = "(" & Total & ")" & tz_na & ":" & tz_nr
                        Else
                            tzStr &= vbNewLine & "(" & Total & ")" & tz_na & ":" & tz_nr
                        End If
                    End If
                Else
                    If Total = 1 Then
                        tzStr = "(" & Total & ")" & tz_nr
                    Else
                        tzStr &= vbNewLine & "(" & Total & ")" & tz_nr
                    End If
                End If

                Total += 1

            Next
        End If


        If remark <> "" Then
            tzStr = tzStr & "   " & remark
        Else
            tzStr = tzStr
        End If

        Opath.Dispose()
        Opath = Nothing
    End Sub

    ''' <summary>
    ''' Clears the tree and builds sections and numbered bill items from grouplist, sorted and
    ''' regrouped as in AddFbQdTree, with no floor or component rows. Each item shows qd_no, qd_na
    ''' joined with value, the GetOnlyTz text, dw and a total. Rows with the same section, qd_no and
    ''' value add GetFloors(floorfrom, floorto) times their result to one total.
    ''' </summary>
    Public Sub AddDORLETORTree(grouplist As ArrayList)
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()

        Tree.Items.SortOrder = SortOrder.None
        If grouplist Is Nothing Then Exit Sub
        If grouplist.Count = 0 Then Exit Sub
        Dim fbItem As TreeListViewItem
        Dim qdItem As TreeListViewItem

        Dim result As DataResluts
        Dim resultt As DataResluts
        Dim total_result As Double

        Dim jjj As Integer
        Dim Totalfloor As Integer

        Dim temp_list As ArrayList

        Dim oorr As New FbQdReverserClass
        grouplist.Sort(oorr)

        Dim totalcol As New Collection

        '对排序重新组阵
        Dim jii As Integer
        Dim orderlist As New ArrayList
        jjj = 0

        While GetqdFZ(grouplist, jjj, temp_list)

            If temp_list Is Nothing Then
                Continue While
            End If
            If temp_list.Count = 0 Then
                Continue While
            End If

            QDOrderArraylist(temp_list)

            For jii = 0 To temp_list.Count - 1
                orderlist.Add(temp_list(jii))
            Next
        End While

        Dim qd_name As String
        Dim qdnum As Integer = 0

        result = orderlist(0)

        fbItem = New TreeListViewItem("")
        fbItem.SubItems.Add(result.fb_name)
        totalcol.Add(fbItem)
        fbItem.Items.SortOrder = SortOrder.None

        ' qd_name here receives the GetOnlyTz feature text. Because the remark argument is empty,
        ' no remark is appended.
        qd_name = ""
        qdnum += 1

        qdItem = New TreeListViewItem(qdnum)
        qdItem.SubItems.Add(result.qd_no)
        qdItem.SubItems.Add(result.qd_na & result.value)

        GetOnlyTz(result.qd_no, qd_name, result.value, "")

        qdItem.SubItems.Add(qd_name)
        qdItem.SubItems.Add(result.dw)
        fbItem.Items.Add(qdItem)

        Totalfloor = GetFloors(result.floorfrom, result.floorto)
        ' Example: a row with result 5.0 and a GetFloors count of 3 starts total_result at 15.
        total_result = Totalfloor * result.result


        ' With one row the loop never runs, so the total is written here.
        If orderlist.Count = 1 Then
            qdItem.SubItems.Add(CTDbl(total_result))
        End If

        Dim pii As Integer
        For pii = 1 To orderlist.Count - 1
            resultt = orderlist(pii)

            ' A section change writes the open item's total, then starts a new section and item;
            ' qdnum keeps counting across sections.
            If result.fb_name <> resultt.fb_name Then
                qdItem.SubItems.Add(CTDbl(total_result))

                result = resultt
                fbItem = New TreeListViewItem("")
                fbItem.SubItems.Add(result.fb_name)
                totalcol.Add(fbItem)

                qdnum += 1
                qdItem = New TreeListViewItem(qdnum)
                fbItem.Items.Add(qdItem)

                qdItem.SubItems.Add(result.qd_no)
                qdItem.SubItems.Add(result.qd_na & result.value)
                GetOnlyTz(result.qd_no, qd_name, result.value, "")
                qdItem.SubItems.Add(qd_name)

                qdItem.SubItems.Add(result.dw)
                Totalfloor = GetFloors(result.floorfrom, result.floorto)
                total_result = Totalfloor * result.result

            Else
                ' Within a section, equal qd_no and value continue the open item at lastvalue.
                ' Anything else closes it at jump and adds a new numbered item to the current
                ' section.
                If result.qd_no = resultt.qd_no Then
                    If result.remark <> result.remark Then
                        GoTo jump
                    End If
                    If result.value = resultt.value Then
                        GoTo lastvalue
                    End If
                End If

jump:
                qdItem.SubItems.Add(CTDbl(total_result))

                result = resultt
                qdnum += 1
                qdItem = New TreeListViewItem(qdnum)

                qdItem.SubItems.Add(result.qd_no)
                qdItem.SubItems.Add(result.qd_na & result.value)

                GetOnlyTz(result.qd_no, qd_name, result.value, "")
                qdItem.SubItems.Add(qd_name)
                qdItem.SubItems.Add(result.dw)
                Totalfloor = GetFloors(result.floorfrom, result.floorto)
                total_result = Totalfloor * result.result
                fbItem.Items.Add(qdItem)

                GoTo lastitem

lastvalue:
                result = resultt
                Totalfloor = GetFloors(result.floorfrom, result.floorto)
                total_result = total_result + Totalfloor * result.result

            End If

' The last row's item is still open, so its total column is written here.
lastitem:
            If pii = orderlist.Count - 1 Then
                qdItem.SubItems.Add(CTDbl(total_result))
            End If
        Next

        Tree.Items.Clear()
        Tree.BeginUpdate()
        For Each fbItem In totalcol
            Tree.Items.Add(fbItem)
        Next
        Tree.EndUpdate()

        totalcol.Clear()

    End Sub
End Class
