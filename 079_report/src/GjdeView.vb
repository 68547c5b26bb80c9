' Builds the quantity-list tree of the report from DataResluts records. AddCol filters records by
' sign, near-zero value, floor and class, and for classes in GridCptClass hands them to
' CombingGrid, which merges matching neighbours before AddAllCol stores them. allCol is the shared
' store: a Collection of ArrayLists keyed by cptclass. AddGjdeTree sorts the buckets the caller
' names and builds one parent row per quota item and one child per floor or floor range, and
' AddLayerData lists the components and records under a floor row. DataInsert empties allCol, so
' buckets only accumulate between its calls.
Imports CadLib
Imports System.Windows.Forms
Imports System.Drawing
Imports report.PubJssClass

Partial Public Class GjdeView : Inherits report.ViewClass

    ''' <summary>
    ''' Each item is an ArrayList of DataResluts, filled only through AddAllCol. Keys of a
    ''' Microsoft.VisualBasic.Collection compare without regard to case, so classes differing only
    ''' by case share a bucket.
    ''' </summary>
    Public allCol As New Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Discards every bucket from an earlier fill; the flags are not read here.
    ''' </summary>
    Public Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)
        allCol.Clear()
    End Sub

    ''根据条件添加数据源
    Private Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal tobn As Boolean, ByVal iscombine As Boolean)
        ' When tobn is True a record must pass both IsInFloor and IsInCptClass. With iscombine,
        ' records whose cptclass is in GridCptClass wait in GridCol, grouped by cptclass, and
        ' reach allCol only through CombingGrid after the loop, so they follow the ungrouped
        ' records. All other records go straight to allCol.
        Dim GridCol As New Collection
        Dim data As DataResluts
        For Each data In col
            If tobn Then
                If Me.IsInFloor(data) = False Then
                    Continue For
                End If
                If Me.IsInCptClass(data) = False Then
                    Continue For
                End If
            End If

            ' Example: result -2 with nebn False is skipped, and result 0.0003 with zerobn False
            ' is skipped. Result -0.0003 is skipped if either flag is False.
            If (data.result < 0 And nebn = False) Or (Math.Abs(data.result) < 0.0005 And zerobn = False) Then
                Continue For
            End If
            If iscombine Then
                If Me.GridCptClass.Contains(data.cptclass) Then
                    If GridCol.Contains(data.cptclass) Then
                        DirectCast(GridCol.Item(data.cptclass), ArrayList).Add(data)
                    Else
                        Dim arrDounds As New ArrayList
                        arrDounds.Add(data)
                        GridCol.Add(arrDounds, data.cptclass)
                    End If
                Else
                    Me.AddAllCol(data)
                End If
            Else
                Me.AddAllCol(data)
            End If
        Next
        If iscombine Then
            Me.CombingGrid(GridCol)
        End If
    End Sub

    ''' <summary>
    ''' A record joins the running one only when qd_no, value, floorfrom, Gj_name, remark, TQD and
    ''' pfid all match, so only neighbours in GridReverserClass order merge. A merged record keeps
    ''' the running record's other fields and gets the summed result and a joined formula. Example:
    ''' sorted A, B, C where A and B match. At i=1, B is added and fno becomes 2. At i=2, A is
    ''' flushed with A+B and C becomes the running record; being last, C is added unchanged.
    ''' </summary>
    Private Sub CombingGrid(ByVal gridCol As Collection)
        If gridCol Is Nothing OrElse gridCol.Count = 0 Then
            Exit Sub
        End If
        Dim diffdetailData, sumdetailData, data As DataResluts
        Dim gjformula As String
        Dim allresult As Double
        Dim fno As Integer
        Dim pos As String
        Dim i, idx As Integer
        Dim di As ArrayList
        Dim gjdeRever As New GridReverserClass
        sumdetailData = New DataResluts
        For idx = 1 To gridCol.Count
            ' The sort reorders the group's ArrayList in place before di(0) seeds the running
            ' record.
            di = CType(gridCol.Item(idx), ArrayList)
            di.Sort(gjdeRever)
            data = CType(di(0), DataResluts)
            sumdetailData = data
            gjformula = sumdetailData.formula
            allresult = sumdetailData.result  '将所有别名的工程量加起来,避免构件被分解别名和别名构件时工程量不完整的问题
            pos = sumdetailData.position
            fno = 1
            If di.Count = 1 Then
                Me.AddAllCol(sumdetailData)
            Else
                For i = 1 To di.Count - 1
                    diffdetailData = CType(di(i), DataResluts)
                    If sumdetailData.qd_no = diffdetailData.qd_no _
                        And sumdetailData.value = diffdetailData.value _
                        And sumdetailData.floorfrom = diffdetailData.floorfrom _
                        And sumdetailData.Gj_name = diffdetailData.Gj_name _
                        And sumdetailData.remark = diffdetailData.remark _
                        And sumdetailData.TQD = diffdetailData.TQD _
                        And sumdetailData.pfid = diffdetailData.pfid Then

                        ' The position comes from the last matching record whose fid equals its
                        ' pfid; if there is none, the first record's position is kept.
                        allresult = allresult + diffdetailData.result

                        If diffdetailData.fid = diffdetailData.pfid Then
                            pos = diffdetailData.position
                        End If

                        ' On the first join the formula is rebuilt so the first record is labelled
                        ' as well. Later joins only append, e.g. 【A(m)】f1+【B(n)】f2+【C(n)】f3, where
                        ' each bracket holds Gj_name and GetGirdMS of its Gj_id.
                        If fno = 1 Then
                            Dim m As String = GetGirdMS(sumdetailData.Gj_id)
                            Dim n As String = GetGirdMS(diffdetailData.Gj_id)
                            gjformula = "【" & sumdetailData.Gj_name & "(" & m & ")】" & sumdetailData.formula & "+【" & diffdetailData.Gj_name & "(" & n & ")】" & diffdetailData.formula
                        Else
                            Dim n As String = GetGirdMS(diffdetailData.Gj_id)
                            gjformula = gjformula & "+【" & diffdetailData.Gj_name & "(" & n & ")】" & diffdetailData.formula
                        End If
                        fno += 1
                    Else
                        ' A non-matching record closes the run. Merged values are written only
                        ' when fno shows that something joined; then the new record becomes the
                        ' running one.
                        If fno = 1 Then
                            Me.AddAllCol(sumdetailData)
                        Else
                            sumdetailData.formula = gjformula
                            sumdetailData.result = allresult
                            sumdetailData.position = pos
                            Me.AddAllCol(sumdetailData)
                        End If
                        sumdetailData = diffdetailData
                        gjformula = sumdetailData.formula
                        allresult = sumdetailData.result
                        pos = sumdetailData.position
                        fno = 1
                    End If
                    ' The last element has no follower to trigger a flush, so the running record
                    ' is written here. This covers both a run ending in a merge and a lone final
                    ' record.
                    If i = di.Count - 1 Then '最后一次循环
                        If fno = 1 Then
                            Me.AddAllCol(sumdetailData)
                        Else
                            sumdetailData.formula = gjformula
                            sumdetailData.result = allresult
                            sumdetailData.position = pos
                            Me.AddAllCol(sumdetailData)
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' The ArrayList is created on first use, so every bucket holds at least one record.
    ''' </summary>
    Private Sub AddAllCol(ByVal data As DataResluts)
        If allCol.Contains(data.cptclass) Then
            CType(allCol.Item(data.cptclass), ArrayList).Add(data)
        Else
            Dim arr As New ArrayList
            arr.Add(data)
            allCol.Add(arr, data.cptclass)
        End If
    End Sub

#Region "增加工程量单"
    ''添加工程量单的树
    Public Sub AddGjdeTree(ByVal className() As String)
        ' Rebuilds the tree from allCol in the order of className, skipping names that have no
        ' bucket or an empty one. Each bucket is sorted with GJdeReverserClass, then GetdeFZ is
        ' called repeatedly to pull groups from it; each group is reordered by DEOrderArraylist
        ' and appended to sortDas. The tree is cleared before the input checks, so empty input
        ' leaves it empty.
        Me.Tree.BeginUpdate()
        Me.Tree.Items.Clear()
        Me.Tree.EndUpdate()
        ' With SortOrder None, rows stay in the order they are built here.
        Me.Tree.Items.SortOrder = Windows.Forms.SortOrder.None
        ' Parent rows are numbered continuously across all classes; index is not reset per class.
        Dim index As Integer = 0
        If className Is Nothing OrElse className.Length = 0 Then
            Exit Sub
        End If
        If allCol Is Nothing OrElse allCol.Count = 0 Then
            Exit Sub
        End If
        Dim deName As String
        Dim donuts, diffdonuts As DataResluts
        Dim itemFather, itemSon As Windows.Forms.TreeListViewItem
        Dim i, idx As Integer
        Dim da As ArrayList
        Dim carry As Double
        Dim allvalue As Double
        For idx = 0 To className.Length - 1
            If allCol.Contains(className(idx)) Then
                da = CType(allCol.Item(className(idx)), ArrayList)
                If da Is Nothing OrElse da.Count = 0 Then
                    Continue For
                End If
                Dim gjdeReverser As New GJdeReverserClass
                Dim cols As ArrayList
                da.Sort(gjdeReverser)
                Dim sortDas As New ArrayList
                Dim pp As Integer = 0 '将排序后的Arraylist按回到原位的次序再次排序
                ' The loop ends only when GetdeFZ returns False. pp is passed on each call, cols
                ' receives the next group, and an empty group is skipped.
                While GetdeFZ(da, pp, cols)
                    If cols Is Nothing OrElse cols.Count = 0 Then
                        Continue While
                    End If
                    DEOrderArraylist(cols)
                    For i = 0 To cols.Count - 1
                        sortDas.Add(cols(i))
                    Next
                End While
                ' Parent rows for this class are collected here and added to the tree in one batch
                ' at the end.
                Dim colItems As New Collection 'ListViewItem集合
                ' Parent columns, in SubItems.Add order, are number, qd_no with the name on a new
                ' line, unit, total (carry) and sum formula (allStr). Floor rows use blank, floor,
                ' unit, quantity and formula, so the totals share one column. carry is the parent
                ' total and allvalue the open floor row's quantity.
                donuts = CType(sortDas(0), DataResluts)
                carry = donuts.result
                deName = donuts.qd_na
                GetDeNameDemode(deName, donuts)
                index += 1
                itemFather = New Windows.Forms.TreeListViewItem(index)
                itemFather.SubItems.Add(donuts.qd_no & vbCrLf & deName)
                itemFather.SubItems.Add(donuts.dw)
                itemFather.Items.SortOrder = Windows.Forms.SortOrder.None
                colItems.Add(itemFather)
                allvalue = donuts.result


                ' Column 1 first holds the raw floorfrom and is reformatted once the row's
                ' quantity is known.
                itemSon = New Windows.Forms.TreeListViewItem("")
                itemSon.SubItems.Add("")
                itemSon.SubItems(1).Text = donuts.floorfrom
                itemFather.Items.Add(itemSon)
                ' lastDetailedValue holds the per-floor quantity of the last floor row that was given component
                ' detail. The value -1 makes the first comparison differ for nonnegative
                ' quantities.
                Dim lastDetailedValue As Double = -1
                Dim n As Integer
                Dim Str As String = ""
                Dim allStr As String = "" '总计算式
                ' A lone record completes its parent and floor row here and always gets component
                ' detail through AddLayerData(0, 0); the loop below does not run.
                If sortDas.Count = 1 Then
                    ' In a floor range the value counts once per floor. n is the number of extra
                    ' floors, |floorto - floorfrom|, or, when either end is -100, it is measured
                    ' from Func.PaperClass.GetMinLay(). Example: 2.5 for floors 2 to 4 gives n=2,
                    ' carry grows by 5 to 7.5, and the row shows 7.5 with "2.5×3 层".
                    If CInt(donuts.floorfrom) <> CInt(donuts.floorto) Then '相同工程量 层数-层数
                        If donuts.floorfrom = -100 Or donuts.floorto = -100 Then
                            n = Math.Abs(CInt(donuts.floorto) - Func.PaperClass.GetMinLay() + 1)
                        Else
                            n = Math.Abs(CInt(donuts.floorto) - CInt(donuts.floorfrom))
                        End If
                        carry = carry + allvalue * n
                        Str = CTDbl(allvalue) & "×" & n + 1 & " 层"
                        allvalue = allvalue * (n + 1)

                        itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                        itemSon.SubItems.Add(donuts.dw)
                        itemSon.SubItems.Add(CTDbl(allvalue))
                        itemSon.SubItems.Add(Str)
                    Else
                        ' The floor equal to SgFloornum is labelled ShouG instead of a floor
                        ' number.
                        If donuts.floorfrom = SgFloornum Then
                            itemSon.SubItems(1).Text = ShouG
                        Else
                            itemSon.SubItems(1).Text = Me.GetFloorStr(itemSon.SubItems(1).Text) & "层"
                        End If
                        itemSon.SubItems.Add(donuts.dw)
                        itemSon.SubItems.Add(CTDbl(allvalue))
                    End If
                    If allStr = "" Then
                        allStr = CTDbl(allvalue)
                    Else
                        allStr += "+" & CTDbl(allvalue)
                    End If
                    itemFather.SubItems.Add(CTDbl(carry))
                    itemFather.SubItems.Add(allStr)
                    Me.AddLayerData(sortDas, 0, 0, itemSon)
                End If
                ' BeginNum is the sortDas index of the first record under the open floor row.
                ' AddLayerData lists records up to i-1 when record i closes the row, and up to i
                ' at the final record.
                Dim BeginNum As Integer = 0
                ' A record stays in the current parent (goToSameDe) only when fb_name, qd_no, pro
                ' and remark match donuts, plus TQD when donuts.countitem contains 体积. Any other
                ' case falls through to goToFaltherAdd.
                For i = 1 To sortDas.Count - 1
                    diffdonuts = CType(sortDas(i), DataResluts)
                    If donuts.fb_name = diffdonuts.fb_name Then
                        If donuts.qd_no = diffdonuts.qd_no Then
                            If donuts.countitem.Contains("体积") Then
                                If donuts.TQD = diffdonuts.TQD Then '体积
                                Else
                                    GoTo goToFaltherAdd
                                End If
                            End If
                            If diffdonuts.pro = donuts.pro Then '面积
                            Else
                                GoTo goToFaltherAdd
                            End If
                            If donuts.remark = diffdonuts.remark Then
                                GoTo goToSameDe
                            End If
                        End If
                    End If
' Closes the open floor row and its parent, then opens a new parent and floor row from diffdonuts.
' It jumps to goToLastItem so these are closed too if diffdonuts is the final record.
goToFaltherAdd:
                    If CInt(donuts.floorfrom) <> CInt(donuts.floorto) Then '相同工程量 层数-层数
                        If donuts.floorfrom = -100 Or donuts.floorto = -100 Then
                            n = Math.Abs(CInt(donuts.floorto) - Func.PaperClass.GetMinLay() + 1)
                        Else
                            n = Math.Abs(CInt(donuts.floorto) - CInt(donuts.floorfrom))
                        End If
                        carry = carry + allvalue * n
                        Str = CTDbl(allvalue) & "×" & n + 1 & " 层"
                        ' When the per-floor value equals the last detailed row's within 0.001,
                        ' the row only says "同上楼层计算式" and gets no component detail. Example:
                        ' consecutive floors both at 3.0 show detail under the first only.
                        If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                            ' lastDetailedValue keeps the per-floor value, taken before it is multiplied by the
                            ' floor count.
                            lastDetailedValue = allvalue
                            allvalue = allvalue * (n + 1)

                            itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                            itemSon.SubItems.Add(donuts.dw)
                            itemSon.SubItems.Add(CTDbl(allvalue))
                            itemSon.SubItems.Add(Str)
                            Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                        Else
                            allvalue = allvalue * (n + 1)

                            itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                            itemSon.SubItems.Add(donuts.dw)
                            itemSon.SubItems.Add(CTDbl(allvalue))
                            itemSon.SubItems.Add(Str & "同上楼层计算式")
                        End If
                    Else
                        ' The SgFloornum row gets only the unit, with no quantity or formula
                        ' column, and always lists its records.
                        If donuts.floorfrom = SgFloornum Then
                            itemSon.SubItems(1).Text = ShouG
                            itemSon.SubItems.Add(donuts.dw)
                            Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                        Else
                            If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                                lastDetailedValue = allvalue
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                            Else
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                itemSon.SubItems.Add("同上楼层计算式")
                            End If
                        End If
                    End If
                    ' allStr joins each closed floor row's quantity with +. Example: floor 1 at 3
                    ' and floors 2-4 at 2 each give "3+6" with a parent total of 9.
                    If allStr = "" Then
                        allStr = CTDbl(allvalue)
                    Else
                        allStr += "+" & CTDbl(allvalue)
                    End If
                    itemFather.SubItems.Add(CTDbl(carry))
                    itemFather.SubItems.Add(allStr)
                    ' The new parent starts from diffdonuts. carry and allvalue restart at its
                    ' result, and lastDetailedValue is reset so its first floor row always gets
                    ' detail.
                    BeginNum = i
                    donuts = diffdonuts
                    carry = donuts.result
                    index += 1
                    itemFather = New Windows.Forms.TreeListViewItem(index)
                    deName = donuts.qd_na
                    GetDeNameDemode(deName, donuts)
                    itemFather.SubItems.Add(donuts.qd_no & vbCrLf & deName)
                    itemFather.SubItems.Add(donuts.dw)
                    itemFather.Items.SortOrder = Windows.Forms.SortOrder.None
                    colItems.Add(itemFather)
                    allvalue = donuts.result

                    itemSon = New Windows.Forms.TreeListViewItem("")
                    itemSon.SubItems.Add(donuts.floorfrom)
                    itemFather.Items.Add(itemSon)
                    allStr = ""
                    Str = ""
                    lastDetailedValue = -1
                    GoTo goToLastItem
goToSameDe:
                    ' On the same floor, the result is added to both the row and the parent total.
                    ' donuts moves on, so later comparisons and the row's floorto use the latest
                    ' record.
                    If donuts.floorfrom = diffdonuts.floorfrom Then
                        donuts = diffdonuts
                        carry = carry + donuts.result
                        allvalue = allvalue + donuts.result
                    Else
                        ' A new floorfrom closes the floor row the same way but keeps the parent
                        ' open. lastDetailedValue is not reset, so repeated values are caught
                        ' across floors of one parent.
                        If CInt(donuts.floorfrom) <> CInt(donuts.floorto) Then '相同工程量 层数-层数
                            If donuts.floorfrom = -100 Or donuts.floorto = -100 Then
                                n = Math.Abs(CInt(donuts.floorto) - Func.PaperClass.GetMinLay() + 1)
                            Else
                                n = Math.Abs(CInt(donuts.floorto) - CInt(donuts.floorfrom))
                            End If
                            carry = carry + allvalue * n
                            Str = CTDbl(allvalue) & "×" & n + 1 & " 层"
                            If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                                lastDetailedValue = allvalue
                                allvalue = allvalue * (n + 1)

                                itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems.Add(Str)
                                Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                            Else
                                allvalue = allvalue * (n + 1)

                                itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems.Add(Str & "同上楼层计算式")
                            End If
                        Else
                            If donuts.floorfrom = SgFloornum Then
                                itemSon.SubItems(1).Text = ShouG
                                itemSon.SubItems.Add(donuts.dw)
                                Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                            Else
                                If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                                    lastDetailedValue = allvalue
                                    itemSon.SubItems.Add(donuts.dw)
                                    itemSon.SubItems.Add(CTDbl(allvalue))
                                    itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                    Me.AddLayerData(sortDas, BeginNum, i - 1, itemSon)
                                Else
                                    itemSon.SubItems.Add(donuts.dw)
                                    itemSon.SubItems.Add(CTDbl(allvalue))
                                    itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                    itemSon.SubItems.Add("同上楼层计算式")
                                End If
                            End If
                        End If
                        If allStr = "" Then
                            allStr = CTDbl(allvalue)
                        Else
                            allStr += "+" & CTDbl(allvalue)
                        End If
                        donuts = diffdonuts
                        allvalue = donuts.result

                        itemSon = New Windows.Forms.TreeListViewItem("")
                        itemSon.SubItems.Add(donuts.floorfrom)
                        itemFather.Items.Add(itemSon)
                        Str = ""
                        BeginNum = i
                        ' carry already includes the closed floor's contribution; the new floor
                        ' adds only this record's single result.
                        carry = carry + donuts.result
                    End If
goToLastItem:
                    ' The final record has no follower to close its rows, so the open floor row
                    ' and parent are closed here, with AddLayerData reaching i inclusive.
                    If i = sortDas.Count - 1 Then
                        If CInt(donuts.floorfrom) <> CInt(donuts.floorto) Then '相同工程量 层数-层数
                            If donuts.floorfrom = -100 Or donuts.floorto = -100 Then
                                n = Math.Abs(CInt(donuts.floorto) - Func.PaperClass.GetMinLay() + 1)
                            Else
                                n = Math.Abs(CInt(donuts.floorto) - CInt(donuts.floorfrom))
                            End If
                            carry = carry + allvalue * n
                            Str = CTDbl(allvalue) & "×" & n + 1 & " 层"
                            If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                                lastDetailedValue = allvalue
                                allvalue = allvalue * (n + 1)

                                itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems.Add(Str)
                                Me.AddLayerData(sortDas, BeginNum, i, itemSon)
                            Else
                                allvalue = allvalue * (n + 1)

                                itemSon.SubItems(1).Text = GetFloorStr(donuts.floorfrom) & "-" & GetFloorStr(donuts.floorto) & " 层"
                                itemSon.SubItems.Add(donuts.dw)
                                itemSon.SubItems.Add(CTDbl(allvalue))
                                itemSon.SubItems.Add(Str & "同上楼层计算式")
                            End If
                        Else
                            If donuts.floorfrom = SgFloornum Then
                                itemSon.SubItems(1).Text = ShouG
                                itemSon.SubItems.Add(donuts.dw)
                                Me.AddLayerData(sortDas, BeginNum, i, itemSon)
                            Else
                                If Math.Abs(allvalue - lastDetailedValue) > 0.001 Then '前一项和后一项的工程量不等时
                                    lastDetailedValue = allvalue
                                    itemSon.SubItems.Add(donuts.dw)
                                    itemSon.SubItems.Add(CTDbl(allvalue))
                                    itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                    Me.AddLayerData(sortDas, BeginNum, i, itemSon)
                                Else
                                    itemSon.SubItems.Add(donuts.dw)
                                    itemSon.SubItems.Add(CTDbl(allvalue))
                                    itemSon.SubItems(1).Text = GetFloorStr(itemSon.SubItems(1).Text) & "层"
                                    itemSon.SubItems.Add("同上楼层计算式")
                                End If
                            End If
                        End If
                        If allStr = "" Then
                            allStr = CTDbl(allvalue)
                        Else
                            allStr += "+" & CTDbl(allvalue)
                        End If
                        itemFather.SubItems.Add(CTDbl(carry))
                        itemFather.SubItems.Add(allStr)
                    End If
                Next
                ' Adding the class's parents within one BeginUpdate/EndUpdate pair redraws the
                ' tree once per class.
                Me.Tree.BeginUpdate()
                For Each itemFather In colItems
                    Me.Tree.Items.Add(itemFather)
                Next
                Me.Tree.EndUpdate()
                colItems.Clear()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists records begIdx to endIdx of l, both inclusive, under floor row item. Each run of
    ''' consecutive equal Gj_name gets one node, with one child per record holding position, blank,
    ''' result, formula, fno and fid. A node's subtotal is appended last, landing in column 3 beside
    ''' the results. Example: names A, A, B with results 1, 2, 4 give A with 3 and B with 4.
    ''' </summary>
    Private Sub AddLayerData(ByRef l As ArrayList, ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef item As Windows.Forms.TreeListViewItem)
        Dim subtotal As Double = 0
        Dim donuts As DataResluts = CType(l.Item(begIdx), DataResluts)
        Dim ItemFather As Windows.Forms.TreeListViewItem
        Dim ItemSon As Windows.Forms.TreeListViewItem
        Dim i As Integer
        Dim diffdonuts As DataResluts
        ItemFather = New Windows.Forms.TreeListViewItem("")
        ItemFather.SubItems.Add(donuts.Gj_name)
        ItemFather.SubItems.Add("")
        item.Items.Add(ItemFather)
        ItemSon = New Windows.Forms.TreeListViewItem("")
        ItemSon.SubItems.Add(donuts.position)
        ItemFather.Items.Add(ItemSon)
        ItemSon.SubItems.Add("")
        ItemSon.SubItems.Add(CTDbl(CDbl(CStr(donuts.result))))
        ItemSon.SubItems.Add(donuts.formula)
        ItemSon.SubItems.Add(donuts.fno)
        ItemSon.SubItems.Add(donuts.fid)
        subtotal += donuts.result
        For i = begIdx + 1 To endIdx
            diffdonuts = CType(l.Item(i), DataResluts)
            ' Only adjacent names group, so a later A after B starts a new node. A new name closes
            ' the previous node with its subtotal and restarts the sum.
            If donuts.Gj_name <> diffdonuts.Gj_name Then
                ItemFather.SubItems.Add(CTDbl(subtotal))
                subtotal = 0
                donuts = diffdonuts
                ItemFather = New Windows.Forms.TreeListViewItem("")
                ItemFather.SubItems.Add(donuts.Gj_name)
                ItemFather.SubItems.Add("")
                item.Items.Add(ItemFather)
                ItemSon = New Windows.Forms.TreeListViewItem("")
                ItemSon.SubItems.Add(donuts.position)
                ItemFather.Items.Add(ItemSon)
                ItemSon.SubItems.Add("")
                ItemSon.SubItems.Add(CTDbl(CDbl(CStr(donuts.result))))
                ItemSon.SubItems.Add(donuts.formula)
                ItemSon.SubItems.Add(donuts.fno)
                ItemSon.SubItems.Add(donuts.fid)
                subtotal += donuts.result
            Else
                donuts = diffdonuts
                ItemSon = New Windows.Forms.TreeListViewItem("")
                ItemSon.SubItems.Add(donuts.position)
                ItemFather.Items.Add(ItemSon)
                ItemSon.SubItems.Add("")
                ItemSon.SubItems.Add(CTDbl(CDbl(CStr(donuts.result))))
                ItemSon.SubItems.Add(donuts.formula)
                ItemSon.SubItems.Add(donuts.fno)
                ItemSon.SubItems.Add(donuts.fid)
                subtotal += donuts.result
            End If
        Next
        ItemFather.SubItems.Add(CTDbl(subtotal))
    End Sub
  
#End Region

End Class
