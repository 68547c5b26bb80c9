' Builds a tree-list report of doors, windows, openings and bay windows, with counts and areas for
' each floor range. DataInsert queries computed results for the door, window and opening classes.
' It merges consecutive rows that share a component id and starting floor into one MCDtable and
' files each one in col under its class name. It then calls PcDataInsert, which does the same for
' bay and corner bay windows but sums areas and counts within a group. TreeAdd reads col for the
' requested class names and draws three levels: class, numbered component with subtotals, and one
' row per floor range scaled by the floors it spans.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports CadLib
Imports Func


Public Class MCDViewClass
    Inherits ViewClass
    ''' <summary>
    ''' Maps each class name to an ArrayList of MCDtable entries in query order. DataInsert and
    ''' PcDataInsert fill it, TreeAdd reads it, and neither loader clears it first, so entries from
    ''' earlier calls stay in place.
    ''' </summary>
    Public col As New Collection
    Public cadobj As CadLib.CadCore

    ''' <summary>
    ''' Hands the tree control and list to the base class; TreeAdd clears and fills this Tree, so
    ''' the control must be set before TreeAdd runs.
    ''' </summary>
    Public Sub init(ByVal treelist As TreeListView, ByRef list As ArrayList)
        MyBase.Tree = treelist
        MyBase.list = list
    End Sub

    ''' <summary>
    ''' Loads door, window and opening rows into col, then bay windows through PcDataInsert. If the
    ''' query fails, PcDataInsert is not called, so bay windows are not loaded
    ''' either.
    ''' </summary>
    Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)
        Dim Strsql As String
        Dim tab_Dset As DataSet
        Dim gjlgj_id, floorfrom, floorto As Integer
        Dim cptclass As String
        Dim ypsx As String
        Dim itemyy As String
        Dim ResultValue As Double
        ' Rows come sorted by class, component id, then starting floor, so rows of the same
        ' component and floor range arrive next to each other, and the grouping loop below depends
        ' on that order. Column 9 (countitem) is tested for area or quantity, column 11 is the
        ' formula text and column 12 the computed result.
        Strsql = "select c.id,c.name,c.descript,a.floorfrom,a.floorto,b.id,b.property,b.qd_no,b.parent_id,b.countitem,a.cptclass ,a.formula,a.result from ins_compute_result a,pub_cpt_item_detail b,pub_cpt_item c where ( a.cptclass='门' or  a.cptclass='窗' or a.cptclass='洞') and a.pid=b.id and b.pid=c.id order by a.cptclass ,c.id,a.floorfrom "

        tab_Dset = Nothing
        ' Clears any parameters left on g_db, since this query binds none.
        g_db.SqlParameters.Clear()
        If (g_db.QueryInterfacePara(Strsql, tab_Dset, "查询门窗洞出错") = False) Then
            Exit Sub
        End If

        ' With no door, window or opening rows there is nothing to group, but bay windows are
        ' still loaded.
        If tab_Dset Is Nothing OrElse tab_Dset.Tables(0).Rows.Count = 0 Then
            PcDataInsert()
            Exit Sub
        End If

        If Not tab_Dset Is Nothing Then
            If tab_Dset.Tables(0).Rows.Count <> 0 Then
                ' Per-group flags: the first area row fixes the group's area and the first formula
                ' that yields a numeric count fixes its count. Later rows of the same group cannot
                ' overwrite either value.
                Dim quantityTag As Boolean = False
                Dim measureTag As Boolean = False

                ' Seeds the open group from row 0; the loop starts at row 1 and compares each row
                ' against these keys.
                gjlgj_id = tab_Dset.Tables(0).Rows(0).Item(0)
                floorfrom = tab_Dset.Tables(0).Rows(0).Item(3)
                floorto = tab_Dset.Tables(0).Rows(0).Item(4)
                cptclass = tab_Dset.Tables(0).Rows(0).Item(10)
                ypsx = tab_Dset.Tables(0).Rows(0).Item(9)
                itemyy = tab_Dset.Tables(0).Rows(0).Item(11)
                ResultValue = tab_Dset.Tables(0).Rows(0).Item(12)


                Dim mcd As MCDtable
                mcd.id = gjlgj_id
                mcd.gj_name = tab_Dset.Tables(0).Rows(0).Item(1)
                mcd.descript = tab_Dset.Tables(0).Rows(0).Item(2)
                mcd.floorfrom = floorfrom
                mcd.floorto = floorto
                mcd.num = 0
                mcd.result = 0

                ' A countitem containing area sets the area and may also supply the count; one
                ' containing quantity supplies only the count.
                If ypsx.Contains("面积") Then
                    If (measureTag = False) Then
                        mcd.result = PubJssClass.CTDbl(ResultValue)
                        measureTag = True
                    End If
                    If (quantityTag = False) Then
                        '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                        Dim spValue As String
                        ' Takes the text after the last × and then drops its final character. For
                        ' example, a trimmed formula ending in "×4)" leaves "4", which becomes
                        ' num. With no × at all, LastIndexOf gives -1, so the whole trimmed
                        ' formula is used.
                        spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)

                        spValue = spValue.Substring(0, spValue.Length - 1)
                        ' A non-numeric tail leaves num at 0 and quantityTag false, so a later row
                        ' of the same group can still supply the count.
                        If IsNumeric(spValue) Then
                            mcd.num = spValue
                            quantityTag = True
                        End If
                    End If
                ElseIf ypsx.Contains("数量") Then
                    If (quantityTag = False) Then
                        '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                        Dim spValue As String
                        spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)

                        spValue = spValue.Substring(0, spValue.Length - 1)
                        If IsNumeric(spValue) Then
                            mcd.num = spValue
                            quantityTag = True
                        End If
                    End If
                End If

                ' A single row forms a single group, so it is stored directly and the loop is
                ' skipped.
                If tab_Dset.Tables(0).Rows.Count = 1 Then
                    Dim arraylist As New ArrayList
                    arraylist.Add(mcd)
                    col.Add(arraylist, cptclass)
                    PcDataInsert()
                    Exit Sub
                End If

                ' Each row either extends the open group (same component id and same starting
                ' floor) or closes it and opens a new one. floorto is not part of the key.
                For i As Integer = 1 To tab_Dset.Tables(0).Rows.Count - 1
                    If (gjlgj_id = tab_Dset.Tables(0).Rows(i).Item(0) And floorfrom = tab_Dset.Tables(0).Rows(i).Item(3)) Then
                        ypsx = tab_Dset.Tables(0).Rows(i).Item(9)
                        itemyy = tab_Dset.Tables(0).Rows(i).Item(11)
                        ResultValue = tab_Dset.Tables(0).Rows(i).Item(12)

                        If ypsx.Contains("面积") Then
                            If (measureTag = False) Then
                                mcd.result = ResultValue
                                measureTag = True
                            End If
                            If (quantityTag = False) Then
                                '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                                Dim spValue As String
                                spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)
                                spValue = spValue.Substring(0, spValue.Length - 1)
                                If IsNumeric(spValue) Then
                                    mcd.num = spValue
                                    quantityTag = True
                                End If
                            End If
                        ElseIf ypsx.Contains("数量") Then
                            If (quantityTag = False) Then
                                '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                                Dim spValue As String
                                spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)
                                spValue = spValue.Substring(0, spValue.Length - 1)
                                If IsNumeric(spValue) Then
                                    mcd.num = spValue
                                    quantityTag = True
                                End If
                            End If
                        End If
                    Else
                        ' Closes the finished group by appending it to its class's list, creating
                        ' the list on first use. cptclass still holds the finished group's class
                        ' here because it is reassigned only further down.
                        If col.Contains(cptclass) Then
                            Dim arraylist As ArrayList = col.Item(cptclass)
                            arraylist.Add(mcd)
                        Else
                            Dim arraylist As New ArrayList
                            arraylist.Add(mcd)
                            col.Add(arraylist, cptclass)
                        End If

                        ' Flags reset so the new group takes its own first area and count.
                        quantityTag = False
                        measureTag = False

                        gjlgj_id = tab_Dset.Tables(0).Rows(i).Item(0)
                        floorfrom = tab_Dset.Tables(0).Rows(i).Item(3)
                        floorto = tab_Dset.Tables(0).Rows(i).Item(4)
                        cptclass = tab_Dset.Tables(0).Rows(i).Item(10)
                        ypsx = tab_Dset.Tables(0).Rows(i).Item(9)
                        itemyy = tab_Dset.Tables(0).Rows(i).Item(11)
                        ResultValue = tab_Dset.Tables(0).Rows(i).Item(12)
                        ' Resets every field of the structure before the new group's values are
                        ' written.
                        mcd = Nothing
                        mcd.id = gjlgj_id
                        mcd.gj_name = tab_Dset.Tables(0).Rows(i).Item(1)
                        mcd.descript = tab_Dset.Tables(0).Rows(i).Item(2)
                        mcd.floorfrom = floorfrom
                        mcd.floorto = floorto
                        mcd.num = 0
                        mcd.result = 0
                        If ypsx.Contains("面积") Then
                            If (measureTag = False) Then
                                mcd.result = PubJssClass.CTDbl(ResultValue)
                                measureTag = True
                            End If
                            If (quantityTag = False) Then
                                '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                                Dim spValue As String
                                spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)
                                spValue = spValue.Substring(0, spValue.Length - 1)
                                If IsNumeric(spValue) Then
                                    mcd.num = spValue
                                    quantityTag = True
                                End If
                            End If
                        ElseIf ypsx.Contains("数量") Then
                            If (quantityTag = False) Then
                                '尺寸标注可能是ＸＸ×ＸＸ形式也有可能是Ｘ×Ｘ×Ｘ这种形式
                                Dim spValue As String
                                spValue = Trim(itemyy).Substring(Trim(itemyy).LastIndexOf("×") + 1)
                                spValue = spValue.Substring(0, spValue.Length - 1)
                                If IsNumeric(spValue) Then
                                    mcd.num = spValue
                                    quantityTag = True
                                End If
                            End If
                        End If
                    End If

                    ' The last row never reaches the Else branch for its own group, so the open
                    ' group is stored here. If the last row started a new group, the previous
                    ' group was already stored in the Else branch.
                    If i = tab_Dset.Tables(0).Rows.Count - 1 Then
                        If col.Contains(cptclass) Then
                            Dim arraylist As ArrayList = col.Item(cptclass)
                            arraylist.Add(mcd)
                        Else
                            Dim arraylist As New ArrayList
                            arraylist.Add(mcd)
                            col.Add(arraylist, cptclass)
                        End If
                    End If
                Next



                '插入飘窗
                PcDataInsert()
            End If
        End If

    End Sub

    '飘窗  转角飘窗数据插入
    Private Sub PcDataInsert()
        ' Loads bay and corner bay window rows into col with the same columns, ordering and
        ' id/starting-floor grouping as DataInsert. Within a group, however, it adds up
        ' window-area results and unit counts instead of keeping the first ones. A count is taken
        ' only when the whole formula text is numeric, without splitting on ×. If the query fails
        ' or returns no rows, col is left unchanged.
        Dim Strsql As String
        Dim tab_Dset As DataSet
        Dim gjlgj_id, floorfrom, floorto As Integer
        Dim cptclass As String
        Dim ypsx As String
        Dim itemyy As String
        Dim ResultValue As Double
        Strsql = "select c.id,c.name,c.descript,a.floorfrom,a.floorto,b.id,b.property,b.qd_no,b.parent_id,b.countitem,a.cptclass ,a.formula,a.result from ins_compute_result a,pub_cpt_item_detail b,pub_cpt_item c where ( a.cptclass='飘窗' or a.cptclass='转角飘窗') and a.pid=b.id and b.pid=c.id order by a.cptclass ,c.id,a.floorfrom "
        tab_Dset = Nothing
        g_db.SqlParameters.Clear()
        If (g_db.QueryInterfacePara(Strsql, tab_Dset, "查询门窗洞出错") = False) Then
            Exit Sub
        End If
        If Not tab_Dset Is Nothing Then
            If tab_Dset.Tables(0).Rows.Count <> 0 Then
                gjlgj_id = tab_Dset.Tables(0).Rows(0).Item(0)
                floorfrom = tab_Dset.Tables(0).Rows(0).Item(3)
                floorto = tab_Dset.Tables(0).Rows(0).Item(4)
                cptclass = tab_Dset.Tables(0).Rows(0).Item(10)
                ypsx = tab_Dset.Tables(0).Rows(0).Item(9)
                itemyy = tab_Dset.Tables(0).Rows(0).Item(11)
                ResultValue = tab_Dset.Tables(0).Rows(0).Item(12)

                '装入结构
                Dim imcd As MCDtable
                imcd.id = gjlgj_id
                imcd.gj_name = tab_Dset.Tables(0).Rows(0).Item(1)
                imcd.descript = tab_Dset.Tables(0).Rows(0).Item(2)
                imcd.floorfrom = floorfrom
                imcd.floorto = floorto
                imcd.num = 0
                imcd.result = 0
                ' A group's first row sets either area or count; a row whose countitem matches
                ' neither leaves both at 0.
                If ypsx.Contains("窗面积") Then
                    imcd.result = ResultValue
                ElseIf ypsx.Contains("樘数") Then
                    If IsNumeric(itemyy) Then
                        imcd.num = itemyy
                    End If
                End If
                ' One row means one group; it is stored without entering the loop.
                If tab_Dset.Tables(0).Rows.Count = 1 Then
                    Dim arraylist As New ArrayList
                    arraylist.Add(imcd)
                    col.Add(arraylist, cptclass)
                    Exit Sub
                End If

                For i As Integer = 1 To tab_Dset.Tables(0).Rows.Count - 1
                    ' Same grouping key as DataInsert: component id and starting floor.
                    If (gjlgj_id = tab_Dset.Tables(0).Rows(i).Item(0) And floorfrom = tab_Dset.Tables(0).Rows(i).Item(3)) Then
                        ypsx = tab_Dset.Tables(0).Rows(i).Item(9)
                        itemyy = tab_Dset.Tables(0).Rows(i).Item(11)
                        ResultValue = tab_Dset.Tables(0).Rows(i).Item(12)
                        If ypsx.Contains("窗面积") Then
                            ' Accumulates within the group. For example, window-area rows of 1.2
                            ' and 0.8 give 2.0, and unit counts of 1 and 2 give 3.
                            imcd.result += ResultValue
                        ElseIf ypsx.Contains("樘数") Then
                            If IsNumeric(itemyy) Then
                                imcd.num += CInt(itemyy)
                            End If
                        End If
                    Else
                        ' Stores the finished group under its own class before the keys move on to
                        ' row i.
                        If col.Contains(cptclass) Then
                            Dim arraylist As ArrayList = col.Item(cptclass)
                            arraylist.Add(imcd)
                        Else
                            Dim arraylist As New ArrayList
                            arraylist.Add(imcd)
                            col.Add(arraylist, cptclass)
                        End If
                        gjlgj_id = tab_Dset.Tables(0).Rows(i).Item(0)
                        floorfrom = tab_Dset.Tables(0).Rows(i).Item(3)
                        floorto = tab_Dset.Tables(0).Rows(i).Item(4)
                        cptclass = tab_Dset.Tables(0).Rows(i).Item(10)
                        ypsx = tab_Dset.Tables(0).Rows(i).Item(9)
                        itemyy = tab_Dset.Tables(0).Rows(i).Item(11)
                        ResultValue = tab_Dset.Tables(0).Rows(i).Item(12)
                        ' Clears all fields so nothing from the previous group carries over.
                        imcd = Nothing
                        imcd.id = gjlgj_id
                        imcd.gj_name = tab_Dset.Tables(0).Rows(i).Item(1)
                        imcd.descript = tab_Dset.Tables(0).Rows(i).Item(2)
                        imcd.floorfrom = floorfrom
                        imcd.floorto = floorto
                        imcd.num = 0
                        imcd.result = 0
                        If ypsx.Contains("窗面积") Then
                            imcd.result = ResultValue
                        ElseIf ypsx.Contains("樘数") Then
                            If IsNumeric(itemyy) Then
                                imcd.num = itemyy
                            End If
                        End If
                    End If
                    ' Stores the group still open after the last row, whichever branch that row
                    ' took.
                    If i = tab_Dset.Tables(0).Rows.Count - 1 Then
                        If col.Contains(cptclass) Then
                            Dim arraylist As ArrayList = col.Item(cptclass)
                            arraylist.Add(imcd)
                        Else
                            Dim arraylist As New ArrayList
                            arraylist.Add(imcd)
                            col.Add(arraylist, cptclass)
                        End If
                    End If
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from col for the given class names, in the order given. Each class becomes
    ''' a root showing its name in the second column. Each run of consecutive entries sharing an id
    ''' becomes a numbered component row with name, description, count subtotal and area subtotal.
    ''' Each entry becomes a child row with floor range, count and area scaled by the number of
    ''' floors.
    ''' </summary>
    Public Sub TreeAdd(ByVal className() As String)
        Dim b As Integer = 0
        Dim arlist As ArrayList
        Dim newItem, newItem1, newItem2 As System.Windows.Forms.TreeListViewItem

        Dim treeItem As TreeListViewItem
        Dim itemID, floorfrom, floorto, num As Integer
        Dim cpt_name As String
        Dim tmp_Name As String
        Dim mearesult As Double
        Dim rootItems As Collection
        Dim subtotalResult As Double
        Dim m, n As Integer
        Dim subtotalNum As Integer

        ' The tree is emptied before any early exit, so a call with no class names or an empty col
        ' leaves it blank.
        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()

        ' Turns off sorting so rows keep insertion order, matching the query's component and floor
        ' order.
        Tree.Items.SortOrder = SortOrder.None

        If (className Is Nothing) Then
            Exit Sub
        End If
        If (className.Length = 0) Then
            Exit Sub
        End If
        If Me.col Is Nothing Then
            Exit Sub
        End If
        If Me.col.Count = 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To className.Length - 1
            rootItems = New Collection
            ' Class names absent from col are skipped, so unknown names are harmless.
            If (Not col.Contains(className(i))) Then
                Continue For
            End If
            arlist = col.Item(className(i))
            ' A null list stops processing of the remaining classes. An empty list ends the method
            ' before its own root is added, so later classes are not shown either.
            If (arlist Is Nothing) Then
                Exit For
            Else
                If arlist.Count = 0 Then
                    Exit Sub
                End If
            End If

            ' Root row: a blank first column and the class name in the second.
            newItem = New System.Windows.Forms.TreeListViewItem("")
            rootItems.Add(newItem)
            newItem.SubItems.Add(className(i))

            itemID = CType(arlist.Item(0), MCDtable).id
            cpt_name = CType(arlist.Item(0), MCDtable).gj_name
            tmp_Name = CType(arlist.Item(0), MCDtable).descript
            num = CType(arlist.Item(0), MCDtable).num
            mearesult = CType(arlist.Item(0), MCDtable).result
            ' b numbers components in display order and is not reset per class, so the second
            ' class continues from the last number of the first.
            b += 1
            newItem1 = New System.Windows.Forms.TreeListViewItem(CStr(b))

            newItem.Items.Add(newItem1)
            newItem1.Items.SortOrder = SortOrder.None
            newItem1.SubItems.Add(cpt_name)
            newItem1.SubItems.Add(tmp_Name)
            '增加层数
            floorfrom = CType(arlist.Item(0), MCDtable).floorfrom
            floorto = CType(arlist.Item(0), MCDtable).floorto
            ' Floor rows put their label under the name column, leave the description column
            ' blank, then show count and area so they line up under the component's subtotals.
            newItem2 = New System.Windows.Forms.TreeListViewItem("")
            newItem2.Items.SortOrder = SortOrder.None
            newItem1.Items.Add(newItem2)

            newItem2.SubItems.Add(GetFloorStr(floorfrom) & "-" & GetFloorStr(floorto) & "层")
            newItem2.SubItems.Add("")
            ' A range spanning several floors multiplies count and area by m. For example, floors
            ' 2 to 5 give m = 4, so a count of 3 becomes 12 and an area of 1.5 becomes 6. When
            ' either end is -100, m is measured from PaperClass.GetMinLay() to floorto with 2
            ' added instead of 1. Equal ends leave the values unscaled.
            If floorfrom <> floorto Then
                If floorfrom = -100 Or floorto = -100 Then
                    m = Math.Abs(floorto - PaperClass.GetMinLay()) + 2
                Else
                    m = Math.Abs(floorto - floorfrom) + 1
                End If
                num = num * m
                mearesult *= m
            End If
            newItem2.SubItems.Add(CStr(num))
            newItem2.SubItems.Add(PubJssClass.CTDbl(mearesult))
            ' subtotalNum and subtotalResult hold the running subtotal of the current component's floor rows.
            subtotalNum = num
            subtotalResult = mearesult


            ' With only one entry, no later entry triggers the subtotal columns, so they are
            ' written here.
            If arlist.Count = 1 Then

                newItem1.SubItems.Add(CStr(subtotalNum))
                newItem1.SubItems.Add(PubJssClass.CTDbl(subtotalResult))
            End If


            ' An entry with the same id as the open component adds another floor row and grows its
            ' subtotals. A new id first writes the finished component's subtotals, then opens a
            ' new numbered component.
            For j As Integer = 1 To arlist.Count - 1
                If itemID = CType(arlist.Item(j), MCDtable).id Then
                    num = CType(arlist.Item(j), MCDtable).num
                    mearesult = CType(arlist.Item(j), MCDtable).result

                    floorfrom = CType(arlist.Item(j), MCDtable).floorfrom
                    floorto = CType(arlist.Item(j), MCDtable).floorto
                    newItem2 = New System.Windows.Forms.TreeListViewItem("")
                    newItem2.Items.SortOrder = SortOrder.None
                    newItem1.Items.Add(newItem2)

                    newItem2.SubItems.Add(GetFloorStr(floorfrom) & "-" & GetFloorStr(floorto) & "层")
                    newItem2.SubItems.Add("")
                    If floorfrom <> floorto Then
                        If floorfrom = -100 Or floorto = -100 Then
                            n = Math.Abs(floorto - PaperClass.GetMinLay()) + 2
                        Else
                            n = Math.Abs(floorto - floorfrom) + 1
                        End If
                        num = num * n
                        mearesult *= n
                    End If
                    newItem2.SubItems.Add(CStr(num))
                    newItem2.SubItems.Add(PubJssClass.CTDbl(mearesult))

                    ' Subtotals add the scaled values, so they reflect every floor in each range.
                    subtotalNum = subtotalNum + num
                    subtotalResult = subtotalResult + mearesult


                Else

                    ' Subtotal columns are appended only once the component is complete, since
                    ' SubItems are positional and must follow name and description.
                    newItem1.SubItems.Add(CStr(subtotalNum))
                    newItem1.SubItems.Add(PubJssClass.CTDbl(subtotalResult))
                    itemID = CType(arlist.Item(j), MCDtable).id

                    cpt_name = CType(arlist.Item(j), MCDtable).gj_name
                    tmp_Name = CType(arlist.Item(j), MCDtable).descript
                    num = CType(arlist.Item(j), MCDtable).num
                    mearesult = CType(arlist.Item(j), MCDtable).result
                    b = b + 1
                    newItem1 = New System.Windows.Forms.TreeListViewItem(CStr(b))
                    newItem.Items.Add(newItem1)
                    newItem1.Items.SortOrder = SortOrder.None
                    newItem1.SubItems.Add(cpt_name)
                    newItem1.SubItems.Add(tmp_Name)
                    '增加层数
                    floorfrom = CType(arlist.Item(j), MCDtable).floorfrom
                    floorto = CType(arlist.Item(j), MCDtable).floorto
                    newItem2 = New System.Windows.Forms.TreeListViewItem("")
                    newItem2.Items.SortOrder = SortOrder.None
                    newItem1.Items.Add(newItem2)

                    newItem2.SubItems.Add(GetFloorStr(floorfrom) & "-" & GetFloorStr(floorto) & "层")
                    newItem2.SubItems.Add("")
                    If floorfrom <> floorto Then
                        If floorfrom = -100 Or floorto = -100 Then
                            n = Math.Abs(floorto - PaperClass.GetMinLay()) + 2
                        Else
                            n = Math.Abs(floorto - floorfrom) + 1
                        End If
                        num = num * n
                        mearesult *= n
                    End If
                    newItem2.SubItems.Add(CStr(num))
                    newItem2.SubItems.Add(PubJssClass.CTDbl(mearesult))

                    ' Subtotals restart from the new component's first scaled row.
                    subtotalNum = num
                    subtotalResult = mearesult
                End If
                ' The final entry closes whichever component is open, so its subtotals are written
                ' even when no id change follows.
                If j = arlist.Count - 1 Then
                    newItem1.SubItems.Add(CStr(subtotalNum))
                    newItem1.SubItems.Add(PubJssClass.CTDbl(subtotalResult))
                End If

            Next
            ' Adds this class's root inside BeginUpdate/EndUpdate so the control redraws once per
            ' class.
            Tree.BeginUpdate()

            For Each treeItem In rootItems
                Tree.Items.Add(treeItem)
            Next
            Tree.EndUpdate()
            rootItems.Clear()
        Next

    End Sub


End Class
