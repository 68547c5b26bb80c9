' Builds a per-room quantity summary. DataInsert reads three things from g_db: the room catalogue,
' the mapping from instance items to catalogue items, and the computation results of four cptclass
' values. It resolves each result to a room through the CAD record that cadobj returns, and groups
' ZsHzDs records in col by the room's catalogue id. TreeAdd turns the chosen groups into a
' four-level TreeListView of room, component, bill item and floor run, and multiplies quantities
' that span several floors. Callers bind the tree with init and assign cadobj before DataInsert.
' DataInsert must run before TreeAdd, which takes catalogue ids as string keys.
Imports CadLib
Imports Func
Public Class FjZsView
    Inherits ViewClass

    ''' <summary>
    ''' Groups of ZsHzDs records, one ArrayList per room, keyed by the room's catalogue item id as a
    ''' string. DataInsert fills it and TreeAdd reads it. DataInsert never clears it, so each call
    ''' appends to the groups already present.
    ''' </summary>
    Public col As New Collection

    ''' <summary>
    ''' Must be assigned before DataInsert, which calls GetRecByfid on it for every result row.
    ''' </summary>
    Public cadobj As CadCore

    ''' <summary>
    ''' Binds the tree view and list inherited from ViewClass. Only the ArrayList reference is
    ''' stored, so later changes to the caller's list are seen through Me.list.
    ''' </summary>
    Public Sub init(ByVal treelist As TreeListView, ByRef list As ArrayList)

        Tree = treelist
        Me.list = list
    End Sub

    ''' <summary>
    ''' Fills col from three queries run in order, each needing the collections built by the one
    ''' before. A failed or empty query ends the method, so nothing is added to col.
    ''' </summary>
    Public Overrides Sub DataInsert(ByVal nebn As Boolean, ByVal zerobn As Boolean, ByVal floorbn As Boolean, ByVal iscombine As Boolean)


        Dim flds As DataSet = Nothing
        Dim namecol As New Collection
        Dim fjcol As New Collection
        Dim sql As String
        Dim al As ArrayList

        ' namecol maps a catalogue item id to "name(descript)" for items whose class typename is
        ' '房间'. Rows are read in orderid order, and an id already present is skipped, so the first
        ' row for an id wins.
        sql = "select a.id,a.name,a.descript from pub_cpt_item a, pub_cpt_class b where a. pid =b.id and b. typename='房间' order by a.orderid "
        If Not g_db.QueryInterfacePara(sql, flds, "查询计算结果表的清单号不成功！") Then
            Return
        End If
        If Not IsNothing(flds) Then
            If flds.Tables(0).Rows.Count = 0 Then
                Return
            End If
            For i As Integer = 0 To flds.Tables(0).Rows.Count - 1
                If namecol.Contains(flds.Tables(0).Rows(i)(0)) Then
                    Continue For
                End If

                namecol.Add(flds.Tables(0).Rows(i)(1) & "(" & flds.Tables(0).Rows(i)(2) & ")", flds.Tables(0).Rows(i)(0))
            Next

            ' fjcol maps each instance item id (a.id) to its catalogue item id (b.id) within the
            ' same class. For a repeated instance id the first mapping is kept.
            sql = "select a.id,b.id from ins_cpt_item a, pub_cpt_item b , pub_cpt_class  c where a.pub_id=b.id and b.pid=c.id and c.typename='房间' "
            If Not g_db.QueryInterfacePara(sql, flds, "查询计算结果表的清单号不成功！") Then
                Return
            End If
            If Not IsNothing(flds) Then
                If flds.Tables(0).Rows.Count = 0 Then
                    Return
                End If
                For i As Integer = 0 To flds.Tables(0).Rows.Count - 1
                    If fjcol.Contains(flds.Tables(0).Rows(i)(0)) Then
                        Continue For
                    End If

                    fjcol.Add(flds.Tables(0).Rows(i)(1), flds.Tables(0).Rows(i)(0))
                Next

                ' Rows are ordered by pfid, then class id. Columns used below: 0 pfid, 1 fno, 3
                ' detail id, 4 parent_id, 5 to 7 bill number, name and unit, 8 property, 9 and 10
                ' floor range, 11 name, 12 position, 13 result, 14 formula, 15 orderid, 16
                ' cptclass, 17 item id, 18 class id.
                sql = "select b.pfid,b.fno,a.pid,a.id ,a.parent_id,a.qd_no,a.qd_name,a.qd_dw,a.property,b.floorfrom,b.floorto,b.name, b.position,b.result,b.formula, b.orderid, b.cptclass,c.id,  d.id from pub_cpt_item_detail a,ins_compute_result b,pub_cpt_item c ,pub_cpt_class d where b.pid=a.id and pfid<>0 and  (b.cptclass='楼地面' or b.cptclass='踢脚线'or b.cptclass='内墙面' or b.cptclass='天棚')and a.pid=c.id  and b.cptclass=d.typename order by b.pfid,d.id "

                If Not g_db.QueryInterfacePara(sql, flds, "查询计算结果表的清单号不成功！") Then
                    Return
                End If
                If Not IsNothing(flds) Then
                    If flds.Tables(0).Rows.Count = 0 Then
                        Return
                    End If


                    Dim zs As ZsHzDs

                    Dim fj_id As Integer
                    Dim bz_id As Integer
                    ' One GraphyRec is reused for every row and handed to GetRecByfid each time.
                    Dim r As New GraphyRec
                    For i As Integer = 0 To flds.Tables(0).Rows.Count - 1
                        fj_id = flds.Tables(0).Rows(i)(0)
                        bz_id = flds.Tables(0).Rows(i)(1)
                        ' GetRecByfid takes fno first and pfid second. The absolute value of the
                        ' record's type is then looked up as an instance item id in fjcol.
                        cadobj.GetRecByfid(bz_id, fj_id, r)
                        Dim [type] As Integer = Math.Abs(r.type)
                        If fjcol.Contains([type]) = False Then
                            Continue For
                        End If
                        Dim fj_pub As Integer
                        ' Resolution chain: record type, then catalogue id through fjcol, then
                        ' display name through namecol. A row is kept only if both lookups
                        ' succeed. Example: type -17 becomes 17; if fjcol("17") is 4, the name is
                        ' namecol("4").
                        fj_pub = fjcol(CStr([type]))
                        If namecol.Contains(fj_pub) = False Then
                            Continue For
                        End If
                        zs = New ZsHzDs
                        zs.fj_id = fj_pub
                        zs.fj_name = namecol(CStr(fj_pub))

                        ' A bill row ('清单') uses its own detail id as parent number, and every
                        ' other row uses its parent_id. Rows then share the number of the bill
                        ' item they belong to.
                        If flds.Tables(0).Rows(i)(8) = "清单" Then
                            zs.parent_no = flds.Tables(0).Rows(i)(3)
                        Else
                            zs.parent_no = flds.Tables(0).Rows(i)(4)
                        End If
                        zs.qd_no = flds.Tables(0).Rows(i)(5)
                        zs.qd_na = flds.Tables(0).Rows(i)(6)
                        zs.qd_dw = flds.Tables(0).Rows(i)(7)
                        zs.pro = flds.Tables(0).Rows(i)(8)
                        zs.floorfrom = flds.Tables(0).Rows(i)(9)
                        zs.floorto = flds.Tables(0).Rows(i)(10)
                        ' Gjname is built as "cptclass:name" and becomes the text of the component
                        ' node in TreeAdd.
                        zs.Gjname = flds.Tables(0).Rows(i)(16) & ":" & flds.Tables(0).Rows(i)(11)
                        zs.position = flds.Tables(0).Rows(i)(12)
                        zs.result = flds.Tables(0).Rows(i)(13)
                        zs.formula = flds.Tables(0).Rows(i)(14)
                        ' '定额' rows get order 2 and all other properties get 1, so they sort after
                        ' the bill rows.
                        If flds.Tables(0).Rows(i)(8) = "定额" Then
                            zs.qdde_orderid = 2
                        Else
                            zs.qdde_orderid = 1
                        End If

                        zs.ps_orderid = flds.Tables(0).Rows(i)(15)
                        ' gj_id is the catalogue item id from the result's detail. TreeAdd opens a
                        ' new component node whenever it changes.
                        zs.gj_id = CInt(flds.Tables(0).Rows(i)(17))
                        zs.cpt_orderid = flds.Tables(0).Rows(i)(18)
                        zs.count_id = flds.Tables(0).Rows(i)(3)

                        ' Appends to the room's group, creating its ArrayList on first use.
                        If col.Contains(CStr(zs.fj_id)) Then
                            al = col.Item(CStr(zs.fj_id))
                            al.Add(zs)


                        Else
                            al = New ArrayList
                            col.Add(al, CStr(zs.fj_id))
                            al.Add(zs)
                        End If
                    Next


                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the tree and rebuilds it from the groups in col named by className, in the order
    ''' given. Keys missing from col are skipped and use no room number, and sn_orderid runs on
    ''' across rooms. Nodes are room (number, name), component ("room.n", Gjname), bill item
    ''' (number, name, then unit and total once closed) and floor run (floor range, two blanks,
    ''' quantity).
    ''' </summary>
    Public Sub TreeAdd(ByVal className() As String)

        Tree.BeginUpdate()
        Tree.Items.Clear()
        Tree.EndUpdate()
        ' Sorting is turned off here and on every child collection, so nodes stay in the order
        ' that FjZsComparerClass produced.
        Tree.Items.SortOrder = Windows.Forms.SortOrder.None

        If IsNothing(className) Then
            Return
        ElseIf className.Length = 0 Then
            Return
        End If

        Dim i, j, qd_id As Integer
        Dim qd_no, qd_na As String
        Dim room_orderid As Integer = 0
        Dim gj_orderid As Integer = 0
        Dim sn_orderid As Integer

        Dim col_tem As Collection
        Dim room_name As String
        Dim room_total As Double
        Dim gj_name As String
        Dim gj_id As Integer
        Dim name_ft As String
        Dim qd_id_ft As Integer
        ' qd_num is the quantity of the open floor run and room_total the total of the open bill
        ' item. Both are finished by the floor multiplication when a run, bill item or component
        ' closes.
        Dim qd_num As Double
        Dim room_qd_id As Double
        Dim different_floor As Integer
        Dim qd_dw As String

        Dim item_room, item_qd_no, item_gj_no, item_qd_de As TreeListViewItem
        Dim al As ArrayList

        If col Is Nothing Then
            Return
        ElseIf col.Count = 0 Then
            Return
        End If
        sn_orderid = 0


        For k As Integer = 0 To className.Length - 1
            col_tem = New Collection
            If Not col.Contains(className(k)) Then
                Continue For
            End If
            al = col.Item(className(k))
            ' A Nothing group stops all remaining keys. An empty group ends the method, so the
            ' rooms after it are not added either.
            If al Is Nothing Then
                Exit For
            ElseIf al.Count = 0 Then
                Return
            End If

            Dim comp As New FjZsComparerClass
            ' The loop opens a new node only when gj_id, qd_no or floorfrom differs from the
            ' previous record. Records with equal values must therefore sit next to each other
            ' after this sort.
            al.Sort(comp)

            qd_id_ft = CType(al.Item(0), ZsHzDs).fj_id
            room_name = CType(al.Item(0), ZsHzDs).fj_name
            sn_orderid = sn_orderid + 1
            item_room = New TreeListViewItem(sn_orderid)
            item_room.Items.SortOrder = Windows.Forms.SortOrder.None
            col_tem.Add(item_room)

            item_room.SubItems.Add(room_name)
            ' The first record opens one node at each level. The loop from index 1 compares each
            ' later record with these open nodes.
            qd_id = 1
            gj_id = CType(al.Item(0), ZsHzDs).gj_id
            gj_name = CType(al.Item(0), ZsHzDs).Gjname

            item_qd_no = New TreeListViewItem(sn_orderid & "." & qd_id)
            item_qd_no.Items.SortOrder = Windows.Forms.SortOrder.None
            item_room.Items.Add(item_qd_no)
            item_qd_no.SubItems.Add(gj_name)


            qd_no = CType(al.Item(0), ZsHzDs).qd_no
            qd_na = CType(al.Item(0), ZsHzDs).qd_na
            qd_dw = CType(al.Item(0), ZsHzDs).qd_dw
            room_total = CType(al.Item(0), ZsHzDs).result


            item_gj_no = New TreeListViewItem("")
            item_gj_no.Items.SortOrder = Windows.Forms.SortOrder.None
            item_qd_no.Items.Add(item_gj_no)

            item_gj_no.SubItems.Add(qd_no)
            item_gj_no.SubItems.Add(qd_na)
            name_ft = CType(al.Item(0), ZsHzDs).floorfrom
            qd_num = CType(al.Item(0), ZsHzDs).result
            item_qd_de = New TreeListViewItem("")
            item_gj_no.Items.Add(item_qd_de)
            ' Marks bill rows by colouring the subitems that exist on the bill item node at this
            ' moment.
            If CType(al.Item(0), ZsHzDs).pro = "清单" Then
                For Each item As Object In item_gj_no.SubItems
                    item.BackColor = PubJssClass.bkCol
                Next
            End If


            ' With one record the loop below does not run, so its only run is closed here.
            ' Example: floorfrom 2, floorto 5, result 10 gives different_floor 3, room_total 10 +
            ' 10*3 = 40 and qd_num 10*4 = 40. If either end is -100, the span is instead |floorto
            ' - PaperClass.GetMinLay() + 1|.
            If al.Count = 1 Then
                If CInt(CType(al.Item(0), ZsHzDs).floorfrom) <> CInt(CType(al.Item(0), ZsHzDs).floorto) Then
                    If CType(al.Item(0), ZsHzDs).floorfrom = -100 Or CType(al.Item(0), ZsHzDs).floorto = -100 Then
                        different_floor = Math.Abs(CInt(CType(al.Item(0), ZsHzDs).floorto) - PaperClass.GetMinLay() + 1)
                    Else
                        different_floor = Math.Abs(CInt(CType(al.Item(0), ZsHzDs).floorto) - CInt(CType(al.Item(0), ZsHzDs).floorfrom))
                    End If
                    room_total = room_total + qd_num * different_floor
                    qd_num = qd_num * (different_floor + 1)
                End If

                item_gj_no.SubItems.Add(qd_dw)
                ' The unit and total columns are written only when a bill item closes, after its
                ' floor multiplication.
                item_gj_no.SubItems.Add(PubJssClass.CTDbl(room_total))
                item_qd_de.SubItems.Add(GetFloorStr(CType(al.Item(0), ZsHzDs).floorfrom) & "-" & GetFloorStr(CType(al.Item(0), ZsHzDs).floorto) & "层")
                item_qd_de.SubItems.Add("")
                item_qd_de.SubItems.Add("")
                item_qd_de.SubItems.Add(PubJssClass.CTDbl(qd_num))
            End If

            j = 0
            For i = 1 To al.Count - 1
                ' A new gj_id closes the open run, bill item and component using record i-1's
                ' floor range. It then opens new nodes at all three levels for record i.
                If gj_id <> CType(al.Item(i), ZsHzDs).gj_id Then
                    If CInt(CType(al.Item(i - 1), ZsHzDs).floorfrom) <> CInt(CType(al.Item(i - 1), ZsHzDs).floorto) Then
                        If CType(al.Item(i - 1), ZsHzDs).floorfrom = -100 Or CType(al.Item(i - 1), ZsHzDs).floorto = -100 Then
                            different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - PaperClass.GetMinLay() + 1)
                        Else
                            different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - CType(al.Item(i - 1), ZsHzDs).floorfrom)
                        End If
                        room_total = room_total + qd_num * different_floor
                        qd_num = qd_num * (different_floor + 1)
                    End If

                    item_gj_no.SubItems.Add(qd_dw)
                    item_gj_no.SubItems.Add(PubJssClass.CTDbl(room_total))
                    item_qd_de.SubItems.Add(GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorfrom) & "-" & GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorto) & "层")
                    item_qd_de.SubItems.Add("")
                    item_qd_de.SubItems.Add("")
                    item_qd_de.SubItems.Add(PubJssClass.CTDbl(qd_num))

                    gj_id = CType(al.Item(i), ZsHzDs).gj_id
                    gj_name = CType(al.Item(i), ZsHzDs).Gjname

                    qd_id = qd_id + 1
                    item_qd_no = New TreeListViewItem(sn_orderid & "." & qd_id)
                    item_qd_no.Items.SortOrder = Windows.Forms.SortOrder.None
                    item_room.Items.Add(item_qd_no)
                    item_qd_no.SubItems.Add(gj_name)

                    qd_no = CType(al.Item(i), ZsHzDs).qd_no
                    qd_na = CType(al.Item(i), ZsHzDs).qd_na
                    qd_dw = CType(al.Item(i), ZsHzDs).qd_dw
                    room_total = CType(al.Item(i), ZsHzDs).result

                    item_gj_no = New TreeListViewItem("")
                    item_gj_no.Items.SortOrder = Windows.Forms.SortOrder.None
                    item_qd_no.Items.Add(item_gj_no)
                    item_gj_no.SubItems.Add(qd_no)
                    item_gj_no.SubItems.Add(qd_na)

                    item_qd_de = New TreeListViewItem("")
                    item_gj_no.Items.Add(item_qd_de)
                    name_ft = CType(al.Item(i), ZsHzDs).floorfrom

                    qd_num = CType(al.Item(i), ZsHzDs).result

                    If CType(al.Item(i), ZsHzDs).pro = "清单" Then
                        For Each item As Object In item_gj_no.SubItems
                            item.BackColor = PubJssClass.bkCol
                        Next
                    End If
                Else
                    ' Same component but a different qd_no: the run and bill item are closed, and
                    ' a new bill item opens under the current component.
                    If qd_no <> CType(al.Item(i), ZsHzDs).qd_no Then
                        If CInt(CType(al.Item(i - 1), ZsHzDs).floorfrom) <> CInt(CType(al.Item(i - 1), ZsHzDs).floorto) Then
                            If CType(al.Item(i - 1), ZsHzDs).floorfrom = -100 Or CType(al.Item(i - 1), ZsHzDs).floorto = -100 Then
                                different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - PaperClass.GetMinLay() + 1)
                            Else
                                different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - CType(al.Item(i - 1), ZsHzDs).floorfrom)
                            End If
                            room_total = room_total + qd_num * different_floor
                            qd_num = qd_num * (different_floor + 1)

                        End If

                        item_gj_no.SubItems.Add(qd_dw)
                        item_gj_no.SubItems.Add(PubJssClass.CTDbl(room_total))
                        item_qd_de.SubItems.Add(GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorfrom) & "-" & GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorto) & "层")
                        item_qd_de.SubItems.Add("")
                        item_qd_de.SubItems.Add("")
                        item_qd_de.SubItems.Add(PubJssClass.CTDbl(qd_num))


                        qd_no = CType(al.Item(i), ZsHzDs).qd_no
                        qd_na = CType(al.Item(i), ZsHzDs).qd_na
                        qd_dw = CType(al.Item(i), ZsHzDs).qd_dw
                        room_total = CType(al.Item(i), ZsHzDs).result
                        item_gj_no = New TreeListViewItem("")
                        item_gj_no.Items.SortOrder = Windows.Forms.SortOrder.None
                        item_qd_no.Items.Add(item_gj_no)
                        item_gj_no.SubItems.Add(qd_no)
                        item_gj_no.SubItems.Add(qd_na)

                        item_qd_de = New TreeListViewItem("")
                        item_gj_no.Items.Add(item_qd_de)
                        name_ft = CType(al.Item(i), ZsHzDs).floorfrom
                        qd_num = CType(al.Item(i), ZsHzDs).result
                        If CType(al.Item(i), ZsHzDs).pro = "清单" Then
                            For Each item As Object In item_gj_no.SubItems
                                item.BackColor = PubJssClass.bkCol
                            Next
                        End If
                    Else
                        ' Same bill item but a new floorfrom: the run closes with record i-1's
                        ' range and a new run starts. room_total carries on across runs and adds
                        ' the new record's result.
                        If name_ft <> CType(al.Item(i), ZsHzDs).floorfrom Then
                            If CInt(CType(al.Item(i - 1), ZsHzDs).floorfrom) <> CInt(CType(al.Item(i - 1), ZsHzDs).floorto) Then
                                If CType(al.Item(i - 1), ZsHzDs).floorfrom = -100 Or CType(al.Item(i - 1), ZsHzDs).floorto = -100 Then
                                    different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - PaperClass.GetMinLay() + 1)
                                Else
                                    different_floor = Math.Abs(CInt(CType(al.Item(i - 1), ZsHzDs).floorto) - CType(al.Item(i - 1), ZsHzDs).floorfrom)
                                End If
                                room_total = room_total + qd_num * different_floor
                                qd_num = qd_num * (different_floor + 1)

                            End If
                            item_qd_de.SubItems.Add(GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorfrom) & "-" & GetFloorStr(CType(al.Item(i - 1), ZsHzDs).floorto) & "层")
                            item_qd_de.SubItems.Add("")
                            item_qd_de.SubItems.Add("")

                            item_qd_de.SubItems.Add(PubJssClass.CTDbl(qd_num))

                            item_qd_de = New TreeListViewItem("")
                            item_gj_no.Items.Add(item_qd_de)
                            name_ft = CType(al.Item(i), ZsHzDs).floorfrom
                            qd_num = CType(al.Item(i), ZsHzDs).result
                            j = i

                            room_total = room_total + CType(al.Item(i), ZsHzDs).result


                        Else
                            ' Same component, bill item and floorfrom: the result is added to both
                            ' the run and the bill total, whatever this record's floorto is.
                            room_qd_id = CType(al.Item(i), ZsHzDs).result
                            room_total = room_total + room_qd_id
                            qd_num = qd_num + room_qd_id

                        End If
                    End If

                End If
                ' The last record closes whatever is open, using its own floor range. This also
                ' happens right after new nodes were opened for it in the branches above.
                If i = al.Count - 1 Then

                    If CInt(CType(al.Item(i), ZsHzDs).floorfrom) <> CInt(CType(al.Item(i), ZsHzDs).floorto) Then
                        If CType(al.Item(i), ZsHzDs).floorfrom = -100 Or CType(al.Item(i), ZsHzDs).floorto = -100 Then
                            different_floor = Math.Abs(CInt(CType(al.Item(i), ZsHzDs).floorto) - PaperClass.GetMinLay() + 1)
                        Else
                            different_floor = Math.Abs(CInt(CType(al.Item(i), ZsHzDs).floorto) - CInt(CType(al.Item(i), ZsHzDs).floorfrom))
                        End If
                        room_total = room_total + qd_num * different_floor
                        qd_num = qd_num * (different_floor + 1)

                    End If

                    item_gj_no.SubItems.Add(qd_dw)
                    item_gj_no.SubItems.Add(PubJssClass.CTDbl(room_total))

                    item_qd_de.SubItems.Add(GetFloorStr(CType(al.Item(i), ZsHzDs).floorfrom) & "-" & GetFloorStr(CType(al.Item(i), ZsHzDs).floorto) & "层")
                    item_qd_de.SubItems.Add("")
                    item_qd_de.SubItems.Add("")


                    item_qd_de.SubItems.Add(PubJssClass.CTDbl(qd_num))
                    ' Colouring covers only subitems already present. For the final bill item it
                    ' is repeated here after the unit and total were added.
                    If CType(al.Item(i), ZsHzDs).pro = "清单" Then
                        For Each item As Object In item_gj_no.SubItems
                            item.BackColor = PubJssClass.bkCol
                        Next
                    End If

                End If
            Next
            ' col_tem holds only the room node, so adding it attaches its whole subtree in one
            ' update.
            Tree.BeginUpdate()

            For Each item As TreeListViewItem In col_tem
                Tree.Items.Add(item)
            Next
            Tree.EndUpdate()
            col_tem.Clear()

        Next

    End Sub

End Class
