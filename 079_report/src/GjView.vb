' Builds a tree-list report of quantity results grouped by component class, with each bill item or
' quota expanded into floor rows and, beneath those, component and location rows. init stores the
' tree control and eight result collections and registers five beam classes as combinable.
' DataInsert then filters every collection through AddCol into allCol, optionally merging matching
' beam records in CombingGrid first. allCol is a collection of ArrayLists keyed by cptclass.
' GetGoujianResult must run after DataInsert: it reads allCol for the requested classes, sorts and
' regroups each class's records, and walks them once to emit numbered item rows, floor rows and
' totals, with AddLayerData filling the deepest levels.
Imports System.Windows.Forms
Imports system.Data.SqlClient
Imports system.Drawing
Imports Func
''' <summary>
''' Uses members it does not declare and that come from ViewClass, such as Tree, list, addfloorcol,
''' GridCptClass, bkCol, SgFloornum and ShouG.
''' </summary>
Public Class GjView
    Inherits ViewClass

    ''' <summary>
    ''' Filled by DataInsert and read by GetGoujianResult: each entry is an ArrayList of DataResluts
    ''' keyed by the record's cptclass, so records of one class end up in one list whichever source
    ''' collection they came from.
    ''' </summary>
    Public allCol As New Collection
    Private qdkcol As New Collection
    Private dekcol As New Collection
    Private csqdcol As New Collection
    Private csdecol As New Collection

    ''' <summary>
    ''' Source collections of DataResluts assigned by init; DataInsert reads these four and then the
    ''' four sg-prefixed collections in a fixed order.
    ''' </summary>
    Public qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol As New Collection
    '施工用的
    Public sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol As New Collection

    ''' <summary>
    ''' Collection is a reference type, so these fields point at the caller's collections rather
    ''' than copies, and later changes the caller makes to them appear in the next DataInsert.
    ''' </summary>
    Public Sub init(ByVal treelist As TreeListView, ByRef list As ArrayList, ByVal qdkResultcol As Collection, ByVal DekResultCol As Collection, ByVal csqdResultcol As Collection, ByVal csdeResultcol As Collection, ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection, ByRef addfloorcol As Collection)
        Tree = treelist
        Me.list = list
        Me.addfloorcol = addfloorcol
        Me.qdkResultCol = qdkResultcol
        Me.DekResultCol = DekResultCol
        Me.CsqdResultcol = csqdResultcol
        Me.CsdeResultCol = csdeResultcol
        Me.sgqdkResultCol = sgQdkResultcol
        Me.sgDekResultCol = sgDekResultCol
        Me.sgCsqdResultcol = sgCsqdResultcol
        Me.sgCsdeResultCol = sgCsdeResultcol
        ' These five beam class names mark the only classes whose records AddCol may group and
        ' CombingGrid may merge when combining is requested.
        GridCptClass.Add("基础梁", "基础梁")
        GridCptClass.Add("框架梁", "框架梁")
        GridCptClass.Add("次梁", "次梁")
        GridCptClass.Add("独立梁", "独立梁")
        GridCptClass.Add("连梁", "连梁")
    End Sub

    ''' <summary>
    ''' The flags control filtering: nebn keeps negative results, zerobn keeps results near zero,
    ''' floorbn applies the floor and class filters, and iscombine merges beam records.
    ''' CsqdResultcol and the four sg collections are added with negatives kept and without
    ''' combining, so only zerobn and floorbn affect them.
    ''' </summary>
    Public Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)

        ' Clearing first means repeated calls do not pile up records from earlier runs.
        allCol.Clear()

        Call AddCol(qdkResultCol, nebn, zerobn, floorbn, iscombine)
        Call AddCol(DekResultCol, nebn, zerobn, floorbn, iscombine)
        Call AddCol(CsqdResultcol, True, zerobn, floorbn, False)
        Call AddCol(CsdeResultCol, nebn, zerobn, floorbn, iscombine)

        Call AddCol(sgqdkResultCol, True, zerobn, floorbn, False)
        Call AddCol(sgDekResultCol, True, zerobn, floorbn, False)
        Call AddCol(sgCsqdResultcol, True, zerobn, floorbn, False)
        Call AddCol(sgCsdeResultCol, True, zerobn, floorbn, False)
    End Sub


    ''' <summary>
    ''' Sends each record of col either straight into allCol or, when combining applies to its
    ''' class, into a per-class ArrayList in gridCol that CombingGrid merges afterwards. gridCol is
    ''' local, so records from two different source collections are never merged together.
    ''' </summary>
    Private Sub AddCol(ByVal col As Collection, ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)

        Dim gridCol As New Collection
        Dim data As DataResluts
        Dim qdcol As ArrayList
        For Each data In col
            If floorbn Then
                ' With floorbn set, a record must pass both IsInFloor and IsInCptClass to be
                ' shown; neither test runs when floorbn is False.
                If IsInFloor(data) = False Then Continue For
                If IsInCptClass(data) = False Then Continue For
            End If

            ' And binds tighter than Or, so this reads as (negative and negatives unwanted) or
            ' (near zero and zeros unwanted). A magnitude below 0.0005 counts as zero, so 0.0003
            ' is dropped when zerobn is False, while -0.0003 is dropped when either flag is False.
            If data.result < 0 And nebn = False Or (Math.Abs(data.result) < 0.0005 And zerobn = False) Then
                Continue For
            End If
            ' Only classes registered in GridCptClass are held back for merging; every other
            ' record goes directly to allCol even when iscombine is True.
            If iscombine AndAlso GridCptClass.Contains(data.cptclass) Then
                If gridCol.Contains(data.cptclass) Then
                    CType(gridCol(data.cptclass), ArrayList).Add(data)
                Else
                    qdcol = New ArrayList
                    qdcol.Add(data)
                    gridCol.Add(qdcol, data.cptclass)
                End If

            Else
                AddAllCol(data)
            End If
        Next
        ' Merged records are appended after the uncombined records of this collection, so within a
        ' class list in allCol the combined beam records follow the others from the same source.
        If iscombine Then
            Call CombingGrid(gridCol)
        End If
    End Sub

    ''' <summary>
    ''' For each class group, sorts the records with GridReverserClass and scans them in one pass.
    ''' Runs of adjacent records that agree on qd_no, value, floorfrom, Gj_name, remark, TQD and
    ''' pfid are merged into the run's first record. Only neighbours are compared, so the comparer's
    ''' ordering decides which matching records can merge.
    ''' </summary>
    Private Sub CombingGrid(ByVal gridCol As Collection)
        Dim data2, data1 As DataResluts
        If gridCol Is Nothing Then Exit Sub
        If gridCol.Count = 0 Then Exit Sub
        Dim row As ArrayList

        Dim i, j As Integer
        Dim fml As String
        Dim result As Double
        Dim position As String

        Dim cm As New GridReverserClass
        ' reult counts the records in the current run; 1 means data1 has absorbed nothing yet and
        ' can be added unchanged.
        Dim reult As Integer

        Dim ms1, ms2, ms3 As String
        data1 = Nothing
        For i = 1 To gridCol.Count '数量
            row = gridCol(i)
            row.Sort(cm)
            data1 = row(0)
            fml = data1.formula
            result = data1.result
            position = data1.position
            reult = 1
            ' A one-record group has nothing to merge and skips the scan.
            If row.Count = 1 Then
                AddAllCol(data1)
                Continue For
            End If
            For j = 1 To row.Count - 1
                data2 = row(j)
                ' Example: sorted [A result 2, B result 3 matching A, C differing]. At j=1 B
                ' matches, so result becomes 5, fml joins A's and B's prefixed formulas and reult
                ' becomes 2. At j=2 C differs, so A is written back with fml and 5 and added. C
                ' then starts a new run and, being last, is added alone.
                If data1.qd_no = data2.qd_no And data1.value = data2.value And data1.floorfrom = data2.floorfrom _
                    And data1.Gj_name = data2.Gj_name And data1.remark = data2.remark And data1.TQD = data2.TQD _
                    And data1.pfid = data2.pfid Then
                    result += data2.result
                    ' The merged record takes the position of the last record in the run whose fid
                    ' equals its pfid; if there is no such record, data1's own position stays.
                    If data2.fid = data2.pfid Then
                        position = data2.position
                    End If
                    ' The second record of a run rebuilds fml so data1's formula also gets its
                    ' 【Gj_name(GetGirdMS text)】 prefix; later records only append their own
                    ' prefixed formula.
                    If reult = 1 Then
                        ms1 = GetGirdMS(data1.Gj_id)
                        ms2 = GetGirdMS(data2.Gj_id)
                        fml = "【" + data1.Gj_name + "(" + ms1 + ")】" + data1.formula + "+【" + data2.Gj_name + "(" + ms2 + ")】" + data2.formula
                    Else
                        ms3 = GetGirdMS(data2.Gj_id)

                        fml = fml + "+【" + data2.Gj_name + "(" + ms3 + ")】" + data2.formula
                    End If
                    reult += 1
                Else
                    ' A mismatch closes the current run. Its first record is added, carrying the
                    ' joined formula, summed result and chosen position only if something was
                    ' merged into it.
                    If reult = 1 Then
                        AddAllCol(data1)
                    Else
                        ' The merged values are written onto data1, the record taken from the
                        ' group, before it is added to allCol.
                        data1.formula = fml
                        data1.result = result
                        data1.position = position
                        AddAllCol(data1)
                    End If

                    data1 = data2
                    fml = data1.formula
                    result = data1.result
                    position = data1.position
                    reult = 1

                End If
                ' The last index must flush whatever run is open, whether a match just extended it
                ' or a mismatch just started it; without this the final run would never reach
                ' allCol.
                If j = row.Count - 1 Then
                    If reult = 1 Then
                        AddAllCol(data1)
                    Else
                        data1.formula = fml
                        data1.result = result
                        data1.position = position
                        AddAllCol(data1)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends a record to the ArrayList for its cptclass in allCol, creating the list and keying
    ''' it by cptclass on first use, so each class appears at most once as a key.
    ''' </summary>
    Private Sub AddAllCol(ByVal data As DataResluts)
        If allCol.Contains(data.cptclass) Then
            CType(allCol(data.cptclass), ArrayList).Add(data)
        Else
            Dim qdcol As New ArrayList
            qdcol.Add(data)
            allCol.Add(qdcol, data.cptclass)
        End If
    End Sub

    ''' <summary>
    ''' Renders allCol for the names in className, in that order, into Tree, and passes tzbn to
    ''' GetTz when building bill item names. Each class's records are flattened into xgcol. One
    ''' forward scan then emits a top-level row per bill item or quota, one child row per floor run,
    ''' and, through AddLayerData, component and location rows under each floor row.
    ''' </summary>
    Public Sub GetGoujianResult(ByVal className() As String, ByVal tzbn As Boolean)
        Tree.BeginUpdate()
        ' Existing rows are cleared before the early exits below, so an empty className or allCol
        ' leaves the tree blank; SortOrder None keeps rows in insertion order.
        Tree.Items.Clear()
        Tree.EndUpdate()
        Tree.Items.SortOrder = Windows.Forms.SortOrder.None
        Dim ih, scalenum As Integer, row As TreeListViewItem, row2 As TreeListViewItem

        ' Hjmp is the running total of the current top-level row and mp the quantity of the open
        ' floor row. mptemp is the last floor quantity that got a full breakdown, and Hjmp2 is the
        ' total of the last bill item row; -1 marks the last two as unset.
        Dim Hjmp, Hjmp2, mp, mptemp, mptemp2 As Double

        Dim data, temp, temp2 As DataResluts

        Dim col As Collection, xgdata As DataResluts

        Dim KDdekrow As ArrayList '一条定额的行

        Dim deorderno As Integer
        Dim qdNom As Integer
        Dim jssnum, j As Integer

        ' qdNom numbers top-level rows and is not reset between classes, so numbering runs on
        ' across all classes in one call; deorderno numbers quota rows as qdNom.deorderno.
        qdNom = 0
        deorderno = 0


        Dim msc As Integer

        Dim orderrowcol As ArrayList

        Dim gjdkcol As GJQddeReverserClass
        Dim index As Integer
        Dim nmhj, nhj, sgCaclstr, gjCaclstr As String
        Dim xgcol As ArrayList
        Dim treeItem As TreeListViewItem

        If className Is Nothing Then Exit Sub
        If className.Length = 0 Then Exit Sub
        If allCol Is Nothing Then Exit Sub
        If allCol.Count = 0 Then Exit Sub
        data = Nothing
        row = New TreeListViewItem
        row2 = New TreeListViewItem
        nmhj = ""
        mp = 0
        Hjmp2 = -1
        mptemp = -1
        col = New Collection
        gjCaclstr = ""
        sgCaclstr = ""

        For msc = 0 To className.Length - 1
            If allCol.Contains(className(msc)) Then
                KDdekrow = allCol(className(msc))

                If KDdekrow Is Nothing Then Continue For
                If KDdekrow.Count = 0 Then Continue For
                gjdkcol = New GJQddeReverserClass

                ' The sort comes before GetqdFZ, which is called with KDdekrow and index until it
                ' returns False, supplying one group at a time in orderrowcol. Each group is
                ' reordered by QDOrderArraylist and appended, so xgcol holds the class's records
                ' in display order.
                KDdekrow.Sort(gjdkcol)
                xgcol = New ArrayList
                index = 0

                Do While (GetqdFZ(KDdekrow, index, orderrowcol))
                    ' Continue Do goes back to the GetqdFZ test, so an empty group is skipped
                    ' without ending the loop.
                    If orderrowcol Is Nothing Then Continue Do
                    If orderrowcol.Count = 0 Then Continue Do
                    QDOrderArraylist(orderrowcol)
                    For ih = 0 To orderrowcol.Count - 1
                        xgdata = orderrowcol(ih)
                        xgcol.Add(xgdata)
                    Next
                Loop


                ' col gathers this class's top-level rows in display order and ih restarts at
                ' xgcol's first record.
                col = New Collection
                ih = 0
                ' This loop handles the first record. Its body ends in Exit Do whether or not ih
                ' is the last index, so it builds the first top-level row and floor row and leaves
                ' ih where the second loop picks up.
                Do While (ih <= xgcol.Count - 1)
                    data = xgcol(ih)
                    Hjmp = data.result
                    mp = data.result
                    Hjmp2 = -1
                    mptemp = -1
                    sgCaclstr = ""
                    gjCaclstr = ""
                    ' Contains rather than equality, so any pro value containing 清单 starts a bill
                    ' item row. Its name text comes from GetTz, and row2, the first floor row
                    ' under it, holds floorfrom as placeholder text until the floor run closes.
                    If data.pro.Contains("清单") Then
                        qdNom += 1
                        row = New TreeListViewItem(qdNom)
                        row.Items.SortOrder = Windows.Forms.SortOrder.None
                        col.Add(row)
                        nmhj = data.qd_no
                        nhj = data.qd_na
                        GetTz(data.qd_no, data, nhj, data.TQD, data.remark, tzbn, addfloorcol)
                        row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                        row.SubItems.Add(data.dw)
                        For Each row2s As Object In row.SubItems
                            row2s.BackColor = bkCol
                        Next
                        row2 = New TreeListViewItem("")
                        row.Items.Add(row2)
                        row2.SubItems.Add(data.floorfrom)

                    ElseIf data.pro.Contains("定额") Then

                        qdNom += 1
                        deorderno = 1
                        row = New TreeListViewItem(qdNom)
                        row.SubItems.Add(data.parent_no + vbCrLf + data.Parent_name)
                        row.SubItems.Add(data.dw)
                        col.Add(row)
                        row = New TreeListViewItem(qdNom & "." & deorderno)
                        col.Add(row)
                        nmhj = data.parent_no
                        ' The quota's display name is its qd_na followed by the text GetReMark
                        ' returns for it.
                        Dim remark As String = GetReMark(data, addfloorcol)
                        nhj = data.qd_na + "" + remark
                        GetDeNamedqmode(nhj, remark, addfloorcol)
                        row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                        row.SubItems.Add(data.dw)
                        row2 = New TreeListViewItem("")
                        row.Items.Add(row2)
                        row2.SubItems.Add(data.floorfrom)
                    ElseIf data.pro = "措施清单" Then  '当前内容是清单时,所以下一行不能完全的对比清单编号
                        If ih = xgcol.Count - 1 Then Exit Do
                        temp2 = xgcol(ih + 1)
                        If temp2.parent_no = data.qd_no And temp2.pro = "措施定额" Then
                            qdNom += 1
                            nmhj = data.qd_no
                            nhj = data.qd_na
                            row = New TreeListViewItem(qdNom)
                            row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                            row.SubItems.Add(data.dw)
                            col.Add(row)
                            For Each row2s As Object In row.SubItems
                                row2s.BackColor = bkCol
                            Next
                        Else
                            ih = ih + 1
                            Continue Do '继续下一行
                        End If
                    End If

                    ' If this is the class's only record, its floor row and the item total are
                    ' finished here, because the second loop will not run.
                    If xgcol.Count - 1 = ih Then
                        ' For a floor range the quantity is multiplied by the floor count.
                        ' scalenum is the distance between the two ends or, when either end is
                        ' -100, the distance from floorto to PaperClass.GetMinLay plus one.
                        ' Example: floors 2 to 5 with result 10 give scalenum 3, Hjmp 10 + 30 =
                        ' 40, the text "10×4 层" (+ is evaluated before &) and mp 40.
                        If (CInt(data.floorfrom) <> CInt(data.floorto)) Then
                            If CInt(data.floorfrom) = -100 Or CInt(data.floorto) = -100 Then
                                scalenum = Math.Abs(CInt(data.floorto) - PaperClass.GetMinLay + 1)
                            Else
                                scalenum = Math.Abs(CInt(data.floorto) - CInt(data.floorfrom))
                            End If
                            Hjmp += mp * scalenum
                            gjCaclstr = CTDbl(mp) & "×" & scalenum + 1 & " 层"
                            mp = mp * (scalenum + 1)
                            ' The floor row's second column is overwritten with the range label,
                            ' replacing the floorfrom text it was created with.
                            row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                            row2.SubItems.Add("")
                            row2.SubItems.Add(CTDbl(mp))
                            row2.SubItems.Add(gjCaclstr)
                        Else
                            ' Floor SgFloornum is labelled ShouG; any other single floor is
                            ' formatted by GetFloorStr from the floorfrom text already in the row.
                            If data.floorfrom = SgFloornum Then
                                row2.SubItems(1).Text = ShouG
                            Else
                                row2.SubItems(1).Text = GetFloorStr(row2.SubItems(1).Text) & "层"
                            End If

                            row2.SubItems.Add("")
                            row2.SubItems.Add(CTDbl(mp))
                        End If

                        ' The range 0 to 0 adds component and location rows for xgcol's first
                        ' record only.
                        Call AddLayerData(xgcol, 0, 0, row2)

                        ' The top-level row gets its total and calculation text only after its
                        ' floor rows exist; bill item rows are also coloured with bkCol.
                        row.SubItems.Add(CTDbl(Hjmp))
                        row.SubItems.Add(sgCaclstr)
                        If data.pro.Contains("清单") Then
                            row.BackColor = bkCol
                            For Each rowXG As Object In row.SubItems
                                rowXG.BackColor = bkCol
                            Next
                        End If
                        Exit Do
                    End If
                    Exit Do
                Loop

                ' jssnum marks the first xgcol index of the open floor run, so AddLayerData can be
                ' given the run's index range when it closes.
                jssnum = ih
                ih = ih + 1
                Do While ih <= xgcol.Count - 1
                    temp = xgcol(ih)
                    j = ih

                    ' Three cases for the next record temp. A different qd_no or remark closes the
                    ' whole item and starts a new one. A different floorfrom closes the floor run
                    ' and opens another under the same item. Anything else adds temp's result to
                    ' the open floor run and the item total.
                    If data.qd_no <> temp.qd_no OrElse data.remark <> temp.remark Then
                        '位置发生第一次改变的时候为一个结束,则直接需要计算。因为可以确保位置的行数不变.如果
                        '不是单位的工程量累加，则，需要累加总和并且终止循环，不然则是一个单位的工程量相加
                        If CInt(data.floorfrom) <> CInt(data.floorto) Then
                            If data.floorfrom = -100 Or data.floorto = -100 Then
                                scalenum = Math.Abs(CInt(data.floorto) - PaperClass.GetMinLay + 1)
                            Else
                                scalenum = Math.Abs(CInt(data.floorto) - CInt(data.floorfrom))
                            End If '计算比例系数

                            Hjmp += mp * scalenum
                            gjCaclstr = CTDbl(mp) & "×" & scalenum + 1 & " 层"
                            ' When the closing floor's quantity differs from mptemp by more than
                            ' 0.001, the full component breakdown is added; otherwise the floor
                            ' row only gets the note 同上楼层计算式 and no component rows.
                            If Math.Abs(mp - mptemp) > 0.001 Then
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr)
                                Call AddLayerData(xgcol, jssnum, ih - 1, row2)

                            Else
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr & "同上楼层计算式")
                            End If
                        Else
                            If data.floorfrom = SgFloornum Then
                                row2.SubItems(1).Text = ShouG
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))

                                Call AddLayerData(xgcol, jssnum, ih - 1, row2)
                            Else
                                If Math.Abs(mp - mptemp) > 0.001 Then
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))

                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    Call AddLayerData(xgcol, jssnum, ih - 1, row2)

                                Else
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))
                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    row2.SubItems.Add("同上楼层计算式")
                                End If

                            End If
                        End If

                            ' Bill item rows show Hjmp and store it in Hjmp2. A quota row whose
                            ' total matches Hjmp2 within 0.001 shows that value with the note
                            ' 同上清单计算式子 and drops its floor rows through Items.Clear.
                            If data.pro.Contains("清单") Then
                                row.SubItems.Add(CTDbl(Hjmp))
                                row.SubItems.Add(sgCaclstr)

                                Hjmp2 = Hjmp

                                row.BackColor = bkCol
                                For Each rowXG As Object In row.SubItems
                                    rowXG.BackColor = bkCol
                                Next
                            Else
                                If Math.Abs(Hjmp - Hjmp2) <= 0.001 Then
                                    row.SubItems.Add(CTDbl(Hjmp2))
                                    row.SubItems.Add("同上清单计算式子")
                                    row.Items.Clear()
                                Else
                                    row.SubItems.Add(CTDbl(Hjmp))
                                    row.SubItems.Add(sgCaclstr)
                                End If
                            End If

                        ' Starts the next item from xgcol(j), creating its top-level row and first
                        ' floor row and resetting the per-item state; the body ends in Exit Do.
                        Do While j <= xgcol.Count - 1
                            data = xgcol(j)
                            If data.pro.Contains("清单") Then
                                qdNom += 1
                                deorderno = 0
                                row = New TreeListViewItem(qdNom)
                                row.Items.SortOrder = Windows.Forms.SortOrder.None
                                col.Add(row)
                                nmhj = data.qd_no
                                nhj = data.qd_na
                                GetTz(data.qd_no, data, nhj, data.TQD, data.remark, tzbn, addfloorcol)
                                row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                                row.SubItems.Add(data.dw)
                                For Each row2s As Object In row.SubItems
                                    row2s.BackColor = bkCol
                                Next
                                row2 = New TreeListViewItem("")
                                row.Items.Add(row2)
                                row2.SubItems.Add(data.floorfrom)
                                Hjmp2 = -1
                                sgCaclstr = ""
                                gjCaclstr = ""
                                mptemp = -1
                            ElseIf data.pro.Contains("定额") Then

                                ' A new parent row is created only when the quota's parent_no
                                ' differs from nmhj, the code of the item opened last. Consecutive
                                ' quotas of one parent share that row and are numbered qdNom.1,
                                ' qdNom.2 and so on.
                                If data.parent_no <> nmhj Then

                                    qdNom += 1
                                    deorderno = 0
                                    row = New TreeListViewItem(qdNom)
                                    row.SubItems.Add(data.parent_no & vbCrLf & data.Parent_name)
                                    row.SubItems.Add(data.dw)
                                    col.Add(row)
                                    Hjmp2 = -1
                                End If
                                deorderno = deorderno + 1
                                row = New TreeListViewItem(qdNom & "." & deorderno)
                                row.Items.SortOrder = Windows.Forms.SortOrder.None
                                col.Add(row)
                                nmhj = data.parent_no
                                Dim remark As String = GetReMark(data, addfloorcol)
                                nhj = data.qd_na + "" + remark
                                row.SubItems.Add(data.qd_no & vbCrLf & nhj)
                                row.SubItems.Add(data.dw)
                                row2 = New TreeListViewItem("")
                                row.Items.Add(row2)
                                row2.SubItems.Add(data.floorfrom)
                                gjCaclstr = ""
                                sgCaclstr = ""
                                mptemp = -1
                            ElseIf data.pro = "措施清单" Then
                                If j = xgcol.Count - 1 Then
                                    j = j + 1
                                    Exit Do
                                End If
                                temp2 = xgcol(j + 1)
                                If temp2.parent_no = data.qd_no And temp2.pro = "措施定额" Then
                                    qdNom += 1
                                    deorderno = 0
                                    row = New TreeListViewItem(qdNom)
                                    nmhj = data.qd_no
                                    nhj = data.qd_na
                                    row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                                    row.SubItems.Add(data.dw)
                                    col.Add(row)
                                    For Each row2s As Object In row.SubItems
                                        row2s.BackColor = bkCol
                                    Next
                                    Hjmp2 = -1
                                    sgCaclstr = ""
                                    gjCaclstr = ""
                                    mptemp = -1
                                Else
                                    j = j + 1
                                    Continue Do
                                End If

                            ElseIf data.pro = "措施定额" Then
                                deorderno = deorderno + 1

                                row = New TreeListViewItem(qdNom & "." & deorderno)
                                row.Items.SortOrder = Windows.Forms.SortOrder.None
                                col.Add(row)
                                nmhj = data.parent_no
                                Dim remark As String = GetReMark(data, addfloorcol)
                                nhj = data.qd_na + "" + remark
                                GetDeNamedqmode(nhj, remark, addfloorcol)
                                row.SubItems.Add(data.qd_no + vbCrLf + nhj)
                                row.SubItems.Add(data.dw)
                                row2 = New TreeListViewItem("")
                                row.Items.Add(row2)
                                row2.SubItems.Add(data.floorfrom)
                                Hjmp2 = -1
                                sgCaclstr = ""
                                gjCaclstr = ""
                                mptemp = -1
                            End If
                            Exit Do
                        Loop
                        ' The new item's first record opens a fresh floor run at j, with its
                        ' result as both the floor quantity and the item total.
                        jssnum = j
                        Hjmp = data.result
                        mp = data.result
                    ElseIf (data.floorfrom <> temp.floorfrom) Then ' '如果是同一行

                        ' Same floor-multiplier rule as above. Here mptemp is set before mp is
                        ' scaled, so the next floor is compared against this floor's unscaled
                        ' quantity.
                        If (CInt(data.floorfrom) <> CInt(data.floorto)) Then
                            If data.floorfrom = -100 Or data.floorto = -100 Then
                                scalenum = Math.Abs(CInt(data.floorto) - PaperClass.GetMinLay + 1)
                            Else
                                scalenum = Math.Abs(CInt(data.floorto) - CInt(data.floorfrom))
                            End If '计算比例系数

                            Hjmp += mp * scalenum
                            gjCaclstr = CTDbl(mp) & "×" & scalenum + 1 & " 层"
                            If Math.Abs(mp - mptemp) > 0.001 Then
                                mptemp = mp
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr)
                                Call AddLayerData(xgcol, jssnum, ih - 1, row2)
                            Else
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr & "同上楼层计算式")
                            End If
                        Else
                            If data.floorfrom = SgFloornum Then
                                row2.SubItems(1).Text = ShouG
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                '施工层
                                Call AddLayerData(xgcol, jssnum, ih - 1, row2)
                            Else
                                If Math.Abs(mp - mptemp) > 0.001 Then

                                    mptemp = mp
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))
                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    Call AddLayerData(xgcol, jssnum, ih - 1, row2)
                                Else
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))
                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    row2.SubItems.Add("同上楼层计算式")
                                End If
                            End If
                        End If

                        ' temp opens a new floor row under the same top-level row; its result is
                        ' added to Hjmp directly because Hjmp already holds the earlier floors.
                        data = temp
                        row2 = New TreeListViewItem("")
                        row2.SubItems.Add(data.floorfrom)
                        row.Items.Add(row2)
                        gjCaclstr = ""
                        jssnum = ih

                        mp = data.result
                        Hjmp += data.result
                    Else
                        ' Same item and floor: the record joins the open run, raising both the
                        ' floor quantity and the item total. Example: results 3 and 4 on one floor
                        ' give mp 7 and add 4 to Hjmp.
                        data = temp
                        mptemp2 = data.result
                        Hjmp += mptemp2
                        mp += mptemp2
                    End If

                    ' On xgcol's last record the open floor run and the current item are closed
                    ' here by the same rules, with j passed as the run's last index.
                    If j = xgcol.Count - 1 Then
                        If (CInt(data.floorfrom) <> CInt(data.floorto)) Then
                            If data.floorfrom = -100 Or data.floorto = -100 Then
                                scalenum = Math.Abs(CInt(data.floorto) - PaperClass.GetMinLay + 1)
                            Else
                                scalenum = Math.Abs(CInt(data.floorto) - CInt(data.floorfrom))
                            End If '计算比例系数

                            Hjmp += mp * scalenum
                            gjCaclstr = CTDbl(mp) & "×" & scalenum + 1 & " 层"
                            If Math.Abs(mp - mptemp) > 0.001 Then
                                mptemp = mp
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr)
                                Call AddLayerData(xgcol, jssnum, j, row2)
                            Else
                                mp = mp * (scalenum + 1)
                                row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "-" & GetFloorStr(data.floorto) & " 层"
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                row2.SubItems.Add(gjCaclstr & "同上楼层计算式")
                            End If
                        Else
                            If data.floorfrom = SgFloornum Then
                                row2.SubItems(1).Text = ShouG
                                row2.SubItems.Add("")
                                row2.SubItems.Add(CTDbl(mp))
                                Call AddLayerData(xgcol, jssnum, j, row2)

                            Else
                                If Math.Abs(mp - mptemp) > 0.001 Then
                                    mptemp = mp
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))
                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    Call AddLayerData(xgcol, jssnum, j, row2)
                                Else
                                    row2.SubItems.Add("")
                                    row2.SubItems.Add(CTDbl(mp))
                                    row2.SubItems(1).Text = GetFloorStr(data.floorfrom) & "层"
                                    row2.SubItems.Add("同上楼层计算式")
                                End If

                            End If
                        End If

                        If data.pro.Contains("清单") Then
                            row.SubItems.Add(CTDbl(Hjmp))
                            row.SubItems.Add(sgCaclstr)
                            Hjmp2 = Hjmp
                            row.BackColor = bkCol
                            For Each rowXG As Object In row.SubItems
                                rowXG.BackColor = bkCol
                            Next
                        Else
                            If Math.Abs(Hjmp - Hjmp2) <= 0.001 Then
                                row.SubItems.Add(CTDbl(Hjmp2))
                                row.SubItems.Add("同上清单计算式子")
                                row.Items.Clear()
                            Else
                                row.SubItems.Add(CTDbl(Hjmp))
                                row.SubItems.Add(sgCaclstr)
                            End If
                        End If

                    End If

                    ' ih moves past the record just handled.
                    ih = j + 1
                Loop
                ' Rows reach Tree only after the whole class is built, inside
                ' BeginUpdate/EndUpdate, so the control redraws once; col is then cleared for the
                ' next class.
                Tree.BeginUpdate()
                For Each treeItem In col
                    Tree.Items.Add(treeItem)
                Next
                Tree.EndUpdate()
                col.Clear()
                deorderno = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds rows for records begIdx to endIdx of l under a floor row. Each run of consecutive
    ''' records with the same Gj_name gets one group row, with one child per record holding
    ''' position, result, formula, fno and fid. The group row's last column is the run's result sum.
    ''' Example: names A, A, B with results 2, 3, 4 give group A with subtotal 5 and group B with
    ''' subtotal 4. Only adjacent names are grouped, so a name split by another name produces two
    ''' group rows.
    ''' </summary>
    Private Sub AddLayerData(ByRef l As ArrayList, ByVal begIdx As Integer, ByVal endIdx As Integer, ByRef item As Windows.Forms.TreeListViewItem)
        Dim ui As Integer
        Dim rsum As Double = 0
        Dim onedt As DataResluts = l(begIdx)
        Dim e As DataResluts
        Dim pItem, cItem As TreeListViewItem


        pItem = New TreeListViewItem("")
        pItem.SubItems.Add(onedt.Gj_name)
        pItem.SubItems.Add("")
        item.Items.Add(pItem)

        cItem = New TreeListViewItem("")
        cItem.SubItems.Add(onedt.position)
        pItem.Items.Add(cItem)
        cItem.SubItems.Add("")
        cItem.SubItems.Add(CTDbl(onedt.result))
        cItem.SubItems.Add(onedt.formula)

        cItem.SubItems.Add(onedt.fno)
        cItem.SubItems.Add(onedt.fid)

        ' rsum collects the current group's results; it is written out when the name changes and
        ' once more after the loop for the last group.
        rsum += onedt.result
        For ui = begIdx + 1 To endIdx
            e = l(ui)
            If onedt.Gj_name <> e.Gj_name Then
                pItem.SubItems.Add(CTDbl(rsum)) : rsum = 0
                onedt = e
                pItem = New TreeListViewItem("")
                pItem.SubItems.Add(onedt.Gj_name)
                pItem.SubItems.Add("")
                item.Items.Add(pItem)

                cItem = New TreeListViewItem("")
                cItem.SubItems.Add(onedt.position)
                pItem.Items.Add(cItem)
                cItem.SubItems.Add("")
                cItem.SubItems.Add(CTDbl(onedt.result))
                cItem.SubItems.Add(onedt.formula)

                cItem.SubItems.Add(onedt.fno)
                cItem.SubItems.Add(onedt.fid)
                rsum += onedt.result
            Else
                onedt = e
                cItem = New TreeListViewItem("")
                cItem.SubItems.Add(onedt.position)
                pItem.Items.Add(cItem)
                cItem.SubItems.Add("")
                cItem.SubItems.Add(CTDbl(onedt.result))
                cItem.SubItems.Add(onedt.formula)

                cItem.SubItems.Add(onedt.fno)
                cItem.SubItems.Add(onedt.fid)
                rsum += onedt.result
            End If
            onedt = e
        Next
        pItem.SubItems.Add(CTDbl(rsum))
    End Sub

End Class
