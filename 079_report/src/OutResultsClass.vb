' Turns collections of DataResluts items into four export tables in an Access database: out_fb for
' fb_name sections, out_qdk_result for list rows, out_dek_result for child rows and out_qd_xmtz
' for feature rows. A caller hands the database and eight collections to init, runs CreateTable,
' then addQdDe and AddQdDeis_cs. Each builder filters its collections into list, sorts it, and
' walks it once, merging neighbouring items that share section, code and value and writing a row
' whenever that key changes. The fbcol field keeps section ids between the two builders, so a
' section written by addQdDe is reused by AddQdDeis_cs. Every insert first reads the table's
' current maximum id or orderid, so numbering starts at 1 and rises per table or per parent key.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports SqlDB
Imports CadLib.CadFunc
Imports CadLib.RwTextFile
Imports Func
Public Class OutResultsClass
    Public AccessDb As New AccessDBClass
    Public Tree As New TreeListView
    ''' <summary>
    ''' Working buffer that both builders clear and refill from the collections before sorting and
    ''' walking it.
    ''' </summary>
    Public list As New ArrayList

    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection

    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection


    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection

    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection

    ''' <summary>
    ''' Maps each fb_name already written to out_fb to its id; it lives across builder calls and is
    ''' never cleared here.
    ''' </summary>
    Private fbcol As New Collection
    ''' <summary>
    ''' Separator placed between a repeated code and its counter, so a second variant of code "010"
    ''' is written under a key like "010" &amp; tqdStr &amp; "1".
    ''' </summary>
    Private tqdStr As String = "￠"
    Sub New()

    End Sub

    ''' <summary>
    ''' Replaces every collection field with the caller's object, so the builders read the caller's
    ''' live collections rather than the empty ones created with the class.
    ''' </summary>
    Sub init(ByVal dataDB As AccessDBClass, qdkResultcol As Collection, DekResultCol As Collection, _
             csqdResultcol As Collection, csdeResultcol As Collection, _
             ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, _
             ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection)
        Me.AccessDb = dataDB

        Me.qdkResultCol = qdkResultcol
        Me.DekResultCol = DekResultCol

        Me.CsqdResultcol = csqdResultcol
        Me.CsdeResultCol = csdeResultcol

        Me.sgqdkResultCol = sgQdkResultcol
        Me.sgDekResultCol = sgDekResultCol

        Me.sgCsqdResultcol = sgCsqdResultcol
        Me.sgCsdeResultCol = sgCsdeResultcol


    End Sub

    ''' <summary>
    ''' Creates the four output tables; the insert methods write to them by position, so this must
    ''' run before either builder.
    ''' </summary>
    Public Sub CreateTable()

        Createout_fb()
        Createout_qd_xmtz()
        Createout_qdk_result()
        Createout_dek_result()

    End Sub
    ''' <summary>
    ''' Appends items from col to list, skipping negatives unless nebn is True and near-zero values
    ''' (absolute value under 0.0005) unless ZeroBn is True. Example: -0.0003 with nebn True and
    ''' ZeroBn False is dropped by the second test; -2 with nebn False is dropped by the first.
    ''' </summary>
    Private Sub AddCol(col As Collection, nebn As Boolean, ZeroBn As Boolean)

        Dim d As DataResluts

        For Each d In col
            If (d.result < 0.0# And nebn = False) Or _
            (Math.Abs(d.result) < 0.0005 And ZeroBn = False) Then Continue For
            list.Add(d)
        Next


    End Sub
    ''' <summary>
    ''' Builds out_qdk_result, out_dek_result and out_qd_xmtz rows from the main and sg list and
    ''' child collections. The sg collections always keep negative values; only the zero filter from
    ''' the caller applies to them.
    ''' </summary>
    Public Sub addQdDe(nebn, zerobn)
        list.Clear()
        AddCol(qdkResultCol, nebn, zerobn)
        AddCol(DekResultCol, nebn, zerobn)

        AddCol(sgqdkResultCol, True, zerobn)
        AddCol(sgDekResultCol, True, zerobn)

        If Me.list Is Nothing Then Exit Sub
        If Me.list.Count = 0 Then Exit Sub

        Dim ReverserObj As New OutQdReverserClass
        ' The loop below only compares each item with the one held before it, so merging depends
        ' on the sort placing items with equal section, code and value next to each other.
        Me.list.Sort(ReverserObj)
        Dim nowfbid As Integer, no As Integer, nowqd_no As String
        Dim i As Integer, qd_no As String
        Dim qd_na As String, de_no As String
        Dim d1 As DataResluts = Nothing
        Dim nextd As DataResluts
        Dim qdColl As New Collection
        Dim a As Integer
        no = 0
        '第一个元素保存变量
        d1 = Me.list(0)
        ' The first item's section is added to fbcol with no lookup, so fbcol must not already
        ' hold that fb_name when this method runs.
        insert_out_fb(nowfbid, d1.fb_name)
        fbcol.Add(nowfbid, d1.fb_name)
        no = 0
        ' A "清单" item is its own parent key; any other item hangs under parent_no, which gets an
        ' empty placeholder row in out_qdk_result plus its feature rows, so child rows have a
        ' parent to point to.
        If d1.pro = "清单" Then
            nowqd_no = (d1.qd_no)
            de_no = (d1.qd_no)
        Else
            nowqd_no = (d1.parent_no)
            de_no = (d1.parent_no)
            insert_out_qdk_result(nowfbid, d1.parent_no, "", 0, "", "")
            Addtz(d1.parent_no, "", d1.parent_no)
        End If



        ' qd_no keeps the unsuffixed code used to look up features and counters, while d1.qd_no
        ' may later carry a suffix.
        qd_no = d1.qd_no
        qd_na = d1.qd_na
        ' Folds value into the displayed name: "C20" in the name is replaced by it, otherwise it
        ' is prefixed. Example: name "C20 beam" with value "C30" becomes "C30 beam"; name "beam"
        ' becomes "C30beam".
        If Not d1.value Is Nothing Then
            If d1.value <> "" Then
                If qd_na.Contains("C20") Then
                    qd_na = qd_na.Replace("C20", d1.value)
                Else
                    qd_na = d1.value & qd_na
                End If
                d1.qd_na = qd_na
            End If
        End If
        ' Scales the quantity by the number of floors it spans, so an item on floors 3 to 5 counts
        ' three times.
        a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
        d1.result = (a * d1.result)

        ' With one item the loop never runs, so that item is written directly.
        If list.Count = 1 Then
            If d1.pro = "清单" Then
                addtz(qd_no, d1.value, d1.qd_no)
                insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 0, d1.dw, _
                                PubJssClass.CTDbl(d1.result))
            Else
                insert_out_dek_result(de_no, d1.qd_no, d1.qd_na, d1.dw, _
                                      PubJssClass.CTDbl(d1.result))
            End If
            Exit Sub
        End If

        ' d1 is the running total for the current key; each branch either flushes d1 and starts a
        ' new total from nextd, or adds nextd into d1.
        For i = 1 To list.Count - 1
            nextd = Me.list(i)
            ' Section changed: flush d1, then move to nextd's section, reusing its id from fbcol
            ' or inserting a new out_fb row.
            If d1.fb_name <> nextd.fb_name Then
                '不等于，则循环单元是不同的分部，则将将最后结果插入表,并改变循环单元

                If d1.pro = "清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 0, d1.dw, _
                                          PubJssClass.CTDbl(d1.result))
                    addtz(qd_no, d1.value, d1.qd_no)
                    ' qdColl counts how many times each base code has been flushed, so later items
                    ' with the same code can be given distinct suffixed keys.
                    If qdColl.Contains(qd_no) Then
                        no = CInt(qdColl(qd_no)) + 1
                        qdColl.Remove(qd_no)
                        qdColl.Add(no, qd_no)
                    Else
                        qdColl.Add(1, qd_no)
                    End If
                Else
                    ' Child rows are written under de_no, which is the parent's key (suffixed if
                    ' the parent was) set when the current parent was chosen.
                    insert_out_dek_result(de_no, d1.qd_no, d1.qd_na, d1.dw, _
                                          PubJssClass.CTDbl(d1.result))
                End If

                d1 = nextd
                If fbcol.Contains(d1.fb_name) Then
                    nowfbid = CInt(fbcol(d1.fb_name))
                Else
                    insert_out_fb(nowfbid, d1.fb_name)
                    fbcol.Add(nowfbid, d1.fb_name)
                End If
                ' A new section restarts the per-code variant counter.
                no = 0
                If d1.pro = "清单" Then
                    nowqd_no = (d1.qd_no)
                    de_no = nowqd_no
                Else
                    nowqd_no = (d1.parent_no)
                    de_no = nowqd_no
                    insert_out_qdk_result(nowfbid, d1.parent_no, "", 0, "", "")
                    Addtz(d1.parent_no, "", d1.parent_no)
                End If

                qd_no = d1.qd_no
                qd_na = d1.qd_na
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then
                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na
                        End If
                        d1.qd_na = qd_na
                    End If
                End If
                a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
                d1.result = (a * d1.result)
            ElseIf qd_no = nextd.qd_no And d1.value <> nextd.value Then
                '清单号相同，混凝土标号不同
                If d1.pro = "清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 0, d1.dw, _
                                  PubJssClass.CTDbl(d1.result))
                    addtz(qd_no, d1.value, d1.qd_no)
                    If qdColl.Contains(qd_no) Then
                        no = CInt(qdColl(qd_no)) + 1
                        qdColl.Remove(qd_no)
                        qdColl.Add(no, qd_no)
                    Else
                        qdColl.Add(1, qd_no)
                    End If
                Else
                    insert_out_dek_result(de_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If
                d1 = nextd
                no = no + 1
                qd_no = d1.qd_no
                d1.qd_no = d1.qd_no & tqdStr & CStr(no)
                qd_na = d1.qd_na
                ' Only a list item moves the child parent key; a child item keeps the parent it
                ' already had.
                If d1.pro = "清单" Then de_no = d1.qd_no
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then

                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na

                        End If
                        d1.qd_na = qd_na
                    End If
                End If
                a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
                d1.result = (a * d1.result)

            ElseIf qd_no <> nextd.qd_no Then
                '清单号不相同，则将最后的结果插入表中
                If d1.pro = "清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 0, d1.dw, _
                                          PubJssClass.CTDbl(d1.result))
                    addtz(qd_no, d1.value, d1.qd_no)
                    If qdColl.Contains(qd_no) Then
                        no = CInt(qdColl(qd_no)) + 1
                        qdColl.Remove(qd_no)
                        qdColl.Add(no, qd_no)
                    Else
                        qdColl.Add(1, qd_no)
                    End If
                Else
                    insert_out_dek_result(de_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If
                '然后改变循环单元
                d1 = nextd
                no = 0
                qd_no = d1.qd_no
                qd_na = d1.qd_na
                If d1.pro = "清单" Then
                    nowqd_no = d1.qd_no
                    ' A list code already flushed earlier (for example in another section) gets
                    ' its count as suffix, so its key and features do not collide with the earlier
                    ' row. Example: "010" flushed once gives qdColl("010") = 1, so the next "010"
                    ' is keyed "010" & tqdStr & "1".
                    If qdColl.Contains(d1.qd_no) Then
                        no = CInt(qdColl(d1.qd_no))
                        d1.qd_no = d1.qd_no & tqdStr & CStr(no)
                    End If
                    de_no = d1.qd_no
                ElseIf nowqd_no <> d1.parent_no Then
                    nowqd_no = d1.parent_no
                    de_no = nowqd_no
                    insert_out_qdk_result(nowfbid, d1.parent_no, "", 0, "", "")
                    Addtz(d1.parent_no, "", d1.parent_no)
                End If
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then

                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na
                        End If
                        d1.qd_na = qd_na
                    End If
                End If
                a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
                d1.result = (a * d1.result)

            Else
                '都相同，将结果相加

                a = GetFloors(CInt(nextd.floorfrom), CInt(nextd.floorto))

                d1.result = d1.result + (a * nextd.result)

            End If
            ' The last item has no successor to trigger a flush, so it is written here. qdColl is
            ' not updated because no item follows.
            If i = Me.list.Count - 1 Then
                '如果是最后一个，则将结果插入表中
                If d1.pro = "清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 0, d1.dw, _
                                          PubJssClass.CTDbl(d1.result))
                    addtz(qd_no, d1.value, d1.qd_no)
                Else
                    insert_out_dek_result(de_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builder for the "措施" collections. List collections keep every value; child collections use
    ''' the caller's filters, except that sg child rows always keep negatives. List rows are written
    ''' with is_cs = 1 and an empty result as soon as they become current, while child rows get
    ''' totals and are flushed on key change under parent_no.
    ''' </summary>
    Public Sub AddQdDeis_cs(nebn, zerobn)
        Me.list.Clear()
        Me.AddCol(CsqdResultcol, True, True)
        AddCol(CsdeResultCol, nebn, zerobn)

        AddCol(sgCsqdResultcol, True, True)
        AddCol(sgCsdeResultCol, True, zerobn)


        If Me.list Is Nothing Then Exit Sub
        If Me.list.Count = 0 Then Exit Sub

        Dim ReverserObj As New OutQdReverserClass
        Me.list.Sort(ReverserObj)
        Dim no As Integer, i As Integer
        Dim nowfbid As Integer
        Dim qd_no As String
        Dim qd_na As String

        Dim d1 As DataResluts = Nothing
        Dim nextd As DataResluts

        Dim a As Integer
        no = 0

        d1 = Me.list(0)
        ' Unlike addQdDe, the first section is looked up in fbcol first, so a section already
        ' written by addQdDe keeps its id.
        If fbcol.Contains(d1.fb_name) Then
            nowfbid = CInt(fbcol(d1.fb_name))
        Else
            insert_out_fb(nowfbid, d1.fb_name)
            fbcol.Add(nowfbid, d1.fb_name)
        End If
        no = 0

        qd_no = d1.qd_no
        qd_na = d1.qd_na
        If Not d1.value Is Nothing Then
            If d1.value <> "" Then
                If qd_na.Contains("C20") Then

                    qd_na = qd_na.Replace("C20", d1.value)
                Else
                    qd_na = d1.value & qd_na
                End If
                d1.qd_na = qd_na
            End If
        End If

        ' The first item is written as a list row whatever its pro value, with no quantity.
        insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 1, d1.dw, "")

        For i = 1 To Me.list.Count - 1

            nextd = Me.list(i)

            If d1.fb_name <> nextd.fb_name Then
                '不等于，则循环单元是不同的分部，则将将最后结果插入表,并改变循环单元

                If d1.pro = "措施清单" Then
                Else
                    insert_out_dek_result(d1.parent_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If
                d1 = nextd
                If fbcol.Contains(d1.fb_name) Then
                    nowfbid = CInt(fbcol(d1.fb_name))
                Else
                    insert_out_fb(nowfbid, d1.fb_name)
                    fbcol.Add(nowfbid, d1.fb_name)
                End If
                no = 0
                qd_no = d1.qd_no
                qd_na = d1.qd_na
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then

                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na
                        End If
                        d1.qd_na = qd_na
                    End If
                End If

                ' On a section change the new current item is written as a list row regardless of
                ' pro.
                insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 1, d1.dw, "")
            ElseIf qd_no = nextd.qd_no And d1.value <> nextd.value Then
                '清单号相同，混凝土标号不同


                If d1.pro = "措施清单" Then
                Else
                    insert_out_dek_result(d1.parent_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If
                ' The counter rises before the suffix is added, so the first repeat of a code
                ' within a section gets suffix 1.
                no = no + 1
                d1 = nextd
                qd_no = d1.qd_no
                d1.qd_no = d1.qd_no & tqdStr & CStr(no)
                qd_na = d1.qd_na
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then

                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na
                        End If
                        d1.qd_na = qd_na
                    End If
                End If
                ' A new list item is written immediately; a child item only gets its quantity
                ' scaled by floors, to be written on flush.
                If d1.pro = "措施清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 1, d1.dw, "")
                Else
                    a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
                    d1.result = (a * d1.result)
                End If


            ElseIf qd_no <> nextd.qd_no Then
                '清单号不相同，则将最后的结果插入表中

                If d1.pro = "措施清单" Then
                Else
                    insert_out_dek_result(d1.parent_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If

                no = 0
                d1 = nextd
                qd_no = d1.qd_no
                qd_na = d1.qd_na
                If Not d1.value Is Nothing Then
                    If d1.value <> "" Then
                        If qd_na.Contains("C20") Then
                            qd_na = qd_na.Replace("C20", d1.value)
                        Else
                            qd_na = d1.value & qd_na
                        End If
                        d1.qd_na = qd_na
                    End If
                End If
                If d1.pro = "措施清单" Then
                    insert_out_qdk_result(nowfbid, d1.qd_no, d1.qd_na, 1, d1.dw, "")
                Else
                    '然后改变循环单元
                    a = GetFloors(CInt(d1.floorfrom), CInt(d1.floorto))
                    d1.result = (a * d1.result)
                End If

            Else
                '都相同，将结果相加
                If d1.pro = "措施定额" Then

                    a = GetFloors(CInt(nextd.floorfrom), CInt(nextd.floorto))
                    d1.result = d1.result + (a * nextd.result)
                End If

            End If
            ' Writes the last child total, since no later item will flush it; a list item was
            ' already written.
            If i = Me.list.Count - 1 Then
                '如果是最后一个，则将结果插入表中
                If d1.pro = "措施清单" Then
                    Continue For
                Else
                    insert_out_dek_result(d1.parent_no, d1.qd_no, d1.qd_na, d1.dw, PubJssClass.CTDbl(d1.result))
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Copies the feature rows stored for qd_no in sys_qd_xmtz2 (read through g_db, not AccessDb)
    ''' into out_qd_xmtz under nowQd_no, which may be a suffixed key. A null name or content becomes
    ''' an empty string. The row named "混凝土强度等级" takes value as its content when value is not blank.
    ''' Rows keep their source order and are numbered from 1, so three source rows get orderid 1, 2
    ''' and 3. Nothing is written if the query fails or finds no rows.
    ''' </summary>
    Private Sub addtz(ByVal qd_no As String, value As String, nowQd_no As String)
        If qd_no Is Nothing Then Exit Sub
        Dim ds As DataSet
        Dim i As Integer
        Dim sql As String
        Dim tzna As String = "", tznr As String = ""
        tznr = ""
        ds = Nothing
        sql = " select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=? order by orderid  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If g_db.QueryInterfacePara(sql, ds, "工程量清单表的清单号出错") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If

        For i = 0 To ds.Tables(0).Rows.Count - 1
            If IsDBNull(ds.Tables(0).Rows(i)(0)) Then
                tzna = ""
            Else
                tzna = CStr(ds.Tables(0).Rows(i)(0))
            End If
            If IsDBNull(ds.Tables(0).Rows(i)(1)) Then
                tznr = ""
            Else
                tznr = CStr(ds.Tables(0).Rows(i)(1))
            End If
            If tzna = "混凝土强度等级" And Trim(value) <> "" Then
                tznr = value
            End If
            insert_out_qd_xmtz3(nowQd_no, tzna, tznr, i + 1)
        Next

        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Counts floors between two floor numbers, inclusive. Equal floors give 1; floors 3 and 5 give
    ''' |5 - 3 + 1| = 3. When either value is -100 the lower bound comes from PaperClass.GetMinLay
    ''' instead of floorFrom.
    ''' </summary>
    Protected Function GetFloors(floorFrom As Integer, floorto As Integer) As Integer
        Dim a1 As Integer

        If floorFrom <> floorto Then
            If floorFrom = -100 Or floorto = -100 Then
                a1 = Math.Abs(floorto - PaperClass.GetMinLay() + 2)
            Else
                a1 = Math.Abs(floorto - floorFrom + 1)
            End If
        Else
            a1 = 1
        End If
        Return a1
    End Function
#Region "分部表"
    ''' <summary>
    ''' Adds a section row with the next id and orderid and returns the id through the ByRef
    ''' parameter so the caller can store it in fbcol.
    ''' </summary>
    Private Sub insert_out_fb(ByRef id As Integer, ByVal name As String)
        id = Get_out_fb_nextid()
        Dim norderid As Integer
        Dim sql As String

        norderid = Get_out_fb_Nextorderid()
        sql = "insert into out_fb values(?,?,?)"
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(id)
        AccessDb.SqlParameters.Add(name)
        AccessDb.SqlParameters.Add(norderid)
        AccessDb.ExecSQLPara(sql, True, "插入导出分部出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Next id is the table maximum plus one, or 1 when the table is empty and MAX returns null.
    ''' </summary>
    Private Function Get_out_fb_nextid() As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max( id )  from out_fb"
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    Private Function Get_out_fb_Nextorderid() As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max(orderid) from out_fb "
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
#End Region

#Region "清单特征"
    ''' <summary>
    ''' Returns 1 when the query fails, returns no rows or gives a null maximum, so an empty table
    ''' starts at tz_id 1.
    ''' </summary>
    Private Function Get_out_qd_xmtz_nextid() As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max( tz_id )  from out_qd_xmtz"
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        If AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！") = False Then
            Return 1
        End If

        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' Next orderid among feature rows for one fx_no, or 1 when that fx_no has none.
    ''' </summary>
    Private Function Get_out_qd_xmtz_nextOrderid(qdno As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max( orderid )  from out_qd_xmtz where fx_no=?"
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(qdno)
        AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' tz_id is numbered across the whole table, while orderid is supplied by the caller per list
    ''' code. Parameters are added in the column order of out_qd_xmtz.
    ''' </summary>
    Private Sub insert_out_qd_xmtz3(qdno As String, tzna As String, tznr As String, orderid As Integer)
        Dim tzid As Integer
        Dim sql As String
        tzid = Get_out_qd_xmtz_nextid()
        sql = "insert into out_qd_xmtz values(?,?,?,?,?) "
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(qdno)
        AccessDb.SqlParameters.Add(tzid)
        AccessDb.SqlParameters.Add(tzna)
        AccessDb.SqlParameters.Add(tznr)
        AccessDb.SqlParameters.Add(orderid)
        AccessDb.ExecSQLPara(sql, True, "插入特征内容错误", CommandType.Text)
    End Sub
#End Region

#Region "清单库"
    ''' <summary>
    ''' Parameters are positional and follow the column order of out_qdk_result (pid, qd_no, is_cs,
    ''' qd_na, dw, result, orderid), which differs from this method's argument order; keep them
    ''' aligned with Createout_qdk_result. orderid counts from 1 within each pid.
    ''' </summary>
    Private Sub insert_out_qdk_result(pid As Integer, qd_no As String, qd_na As String, _
                                     is_cs As Integer, qd_dw As String, results As String)
        Dim no As Integer
        Dim sql As String

        no = Get_out_qdk_result_nextOrderid(pid)
        sql = "insert into out_qdk_result values(?,?,?,?,?,?,?)"
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(pid)
        AccessDb.SqlParameters.Add(qd_no)
        AccessDb.SqlParameters.Add(is_cs)
        AccessDb.SqlParameters.Add(qd_na)
        AccessDb.SqlParameters.Add(qd_dw)
        AccessDb.SqlParameters.Add(results)
        AccessDb.SqlParameters.Add(no)
        AccessDb.ExecSQLPara(sql, True, "插入清单内容错误", CommandType.Text)
    End Sub
    Private Function Get_out_qdk_result_nextOrderid(pid As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max( orderid )  from out_qdk_result where pid=?"
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(pid)
        AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
#End Region

#Region "定额库"
    ''' <summary>
    ''' orderid counts from 1 within each parent key fx_no. Parameters follow the column order of
    ''' out_dek_result.
    ''' </summary>
    Private Sub insert_out_dek_result(fx_no As String, de_no As String, de_na As String, _
                                     de_dw As String, results As String)
        Dim no As Integer
        Dim sql As String

        no = Get_out_dek_result_nextOrderid(fx_no)
        sql = "insert into out_dek_result values(?,?,?,?,?,?)"
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(fx_no)
        AccessDb.SqlParameters.Add(de_no)

        AccessDb.SqlParameters.Add(de_na)
        AccessDb.SqlParameters.Add(de_dw)
        AccessDb.SqlParameters.Add(results)
        AccessDb.SqlParameters.Add(no)
        AccessDb.ExecSQLPara(sql, True, "插入定额库错误", CommandType.Text)
    End Sub
    Private Function Get_out_dek_result_nextOrderid(fx_no As String) As Integer
        Dim sql As String
        Dim ds As DataSet
        sql = "select max( orderid )  from out_dek_result where fx_no=?"
        ds = Nothing
        AccessDb.SqlParameters.Clear()
        AccessDb.SqlParameters.Add(fx_no)
        AccessDb.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
#End Region

#Region "表结构"
    ''' <summary>
    ''' The id column is required; the other output tables allow nulls in every column.
    ''' </summary>
    Private Sub Createout_fb()

        Dim sqlstr As String
        sqlstr = "create table out_fb (  " & _
                "id   int  not null," & _
                "name nvarchar(50)  not null," & _
                "orderid  int  null )"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sqlstr, True, "创建数据库出错", CommandType.Text)
    End Sub
    Private Sub Createout_qd_xmtz()
        Dim sql As String

        sql = "create table out_qd_xmtz ( " & _
"fx_no                nvarchar(50)         null," & _
"tz_id                int                  null," & _
"tz_na                nvarchar(100)        null," & _
"tz_nr                nvarchar(100)        null," & _
"orderid              int                  null)  "
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub

    Private Sub Createout_qdk_result()

        Dim sql As String

        ' result is stored as text up to 20 characters, so the totals passed in are strings, and
        ' placeholder parents store an empty string.
        sql = "create table out_qdk_result ( " & _
"pid                  int                  null," & _
"qd_no                nvarchar(50)         null, " & _
"is_cs                int                  null, " & _
"qd_na                nvarchar(50)         null, " & _
"dw                   nvarchar(10)         null, " & _
"result               nvarchar(20)         null, " & _
"orderid              int                  null )"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub
    Private Sub Createout_dek_result()

        Dim sql As String

        sql = "create table out_dek_result ( " & _
"fx_no                nvarchar(50)         null," & _
"de_no                nvarchar(20)         null," & _
"de_na                nvarchar(100)        null, " & _
"de_dw                nvarchar(10)         null, " & _
"result               nvarchar(20)         null, " & _
"orderid              int                  null) "
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub
#End Region

    ''' <summary>
    ''' Removes every row but keeps the table, unlike the create methods, which add the table
    ''' itself.
    ''' </summary>
    Private Sub Del_out_fb()
        Dim sql As String
        sql = "delete  from out_fb"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub

    Private Sub Del_out_qd_xmtz()
        Dim sql As String
        sql = "delete  from out_qd_xmtz"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub

    Private Sub Del_out_qdk_result()
        Dim sql As String
        sql = "delete  from out_qdk_result"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub

    Private Sub Del_out_dek_result()
        Dim sql As String
        sql = "delete  from out_dek_result"
        AccessDb.SqlParameters.Clear()
        AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub

End Class
