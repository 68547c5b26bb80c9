' Writes the quantity results held in eight collections into four output tables in the database
' held by AccessDb: out_fb, out_qdk_result, out_qd_xmtz and out_dek_result. init hands over the
' database and the collections, and CreateTable then creates the tables. addQdDe and AddQdDeis_cs
' each fill the shared list with filtered rows, sort it with OutQdReverserClass and walk it once.
' During that walk, neighbouring rows with the same fb_name, qd_no and value become one output
' row, whose result is the sum of each row's result times its floor count from GetFloors. fbcol
' lives on the instance, so the second pass reuses the out_fb ids created by the first, and each
' insert takes its id and orderid from a max()+1 query on its table.
Imports System.Data.OleDb
Imports RevitLib
Imports RevitLib.RevitFloorClass
Imports ReportCommonLib
Public Class OutResultsClass
    ''' <summary>
    ''' Target of every create, select and insert in this class; init replaces this default instance
    ''' with the caller's database.
    ''' </summary>
    Public AccessDb As New SqlDB.AccessDBClass
    Public Tree As New TreeListView
    ''' <summary>
    ''' Working buffer shared by both export passes; each pass clears it before filling it, so it
    ''' holds only one pass's rows at a time.
    ''' </summary>
    Public list As New ArrayList
    ''' <summary>
    ''' These four collections and the four sg collections below are the inputs; init swaps in the
    ''' caller's collections, which are only read here.
    ''' </summary>
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection

    ''' <summary>
    ''' The sg collections are never filtered for negative values: every AddCol call on them passes
    ''' True for nebn.
    ''' </summary>
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection

    ''' <summary>
    ''' Maps fb_name to its out_fb id; because it is an instance field, AddQdDeis_cs finds the ids
    ''' that addQdDe created.
    ''' </summary>
    Dim fbcol As New Collection

    ''' <summary>
    ''' Separator placed between a base code and its variant counter when rows share a code but
    ''' differ in value, so code 010501 with counter 2 is written as 010501, this separator, then 2.
    ''' </summary>
    Dim tqdStr As String = "￠"


    ''' <summary>
    ''' Keeps references to the caller's database and collections; CreateTable and both export
    ''' passes read these fields, so this must run first.
    ''' </summary>
    Sub init(dataDB As SqlDB.AccessDBClass, qdkResultcol As Collection, DekResultCol As Collection,
             csqdResultcol As Collection, csdeResultcol As Collection,
             ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection,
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
    ''' Creates the four output tables; every insert below passes its values by position, so it
    ''' relies on the column order declared in these creates.
    ''' </summary>
    Sub CreateTable()
        Createout_fb()
        Createout_qd_xmtz()
        Createout_qdk_result()
        Createout_dek_result()
    End Sub

    ''' <summary>
    ''' Appends the rows of col to list, skipping a row when its result is negative and nebn is
    ''' False, or when its absolute value is under 0.0005 and ZeroBn is False. With both flags
    ''' False, -2 and 0.0003 are dropped while 0.0005 is kept.
    ''' </summary>
    Private Sub AddCol(col As Collection, nebn As Boolean, ZeroBn As Boolean)
        Dim Ds As DataResluts
        For Each Ds In col
            If (Ds.result < 0 And nebn = False) Or (Math.Abs(Ds.result) < 0.0005 And ZeroBn = False) Then
            Else
                list.Add(Ds)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Exports 清单 and 定额 rows with is_cs 0. firstds is the group being built, and each new row
    ''' either adds to it or flushes it and opens a new group. A 清单 flush writes out_qdk_result plus
    ''' its features, and a 定额 flush writes out_dek_result under parent_no. nebn filters only
    ''' qdkResultCol and DekResultCol, while zerobn filters all four.
    ''' </summary>
    Public Sub addQdDe(ByVal nebn, ByVal zerobn)
        list.Clear()
        AddCol(qdkResultCol, nebn, zerobn)
        AddCol(DekResultCol, nebn, zerobn)
        AddCol(sgqdkResultCol, True, zerobn)
        AddCol(sgDekResultCol, True, zerobn)

        If list Is Nothing OrElse list.Count = 0 Then Exit Sub
        Dim sortTree As IComparer

        Dim f As New OutQdReverserClass
        sortTree = f
        ' The walk below merges only neighbouring rows, so rows that belong in one output row must
        ' sit together after this sort.
        list.Sort(sortTree)

        Dim qd_no As String
        Dim qd_na As String
        Dim ParentNo As String
        Dim parent_no As String

        Dim diznum As Integer

        Dim pid As Integer
        Dim pfbcol As New Collection
        Dim index As Integer = 0

        Dim IntCs As Integer

        '初始化所有在表中的数据
        Dim firstds As DataResluts
        ' Open the first group. pid is still 0 at this point, and insert_out_fb overwrites it
        ' through its ByRef argument with the new out_fb id.
        firstds = list.Item(0)
        insert_out_fb(pid, firstds.fb_name)
        fbcol.Add(pid, firstds.fb_name)

        index = 0

        ' ParentNo remembers the last parent code that got a row, and parent_no is the fx_no that
        ' 定额 rows are written under; for a 清单, both hold its own code.
        If firstds.pro = "清单" Then
            ParentNo = firstds.qd_no
            parent_no = firstds.qd_no
        Else
            ParentNo = firstds.parent_no
            parent_no = firstds.parent_no
            '只有定额插父级清单无特征
            insert_out_qdk_result(pid, firstds.parent_no, "", 0, "", "")
            ' Copies the parent code's stored features under that same code; an empty value leaves
            ' every feature content as stored.
            addtz(firstds.parent_no, "", firstds.parent_no)
        End If

        ' qd_no keeps the group's unsuffixed code, so later rows are compared against the base
        ' code even after firstds.qd_no gains a suffix.
        qd_no = firstds.qd_no
        qd_na = firstds.qd_na

        ' Fold value into the name: if the name contains C20, it is replaced, otherwise value is
        ' prefixed. With value C30, 'C20 slab' becomes 'C30 slab' and 'slab' becomes 'C30slab'.
        If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
            If qd_na.Contains("C20") Then
                qd_na = qd_na.Replace("C20", firstds.value)
            Else
                qd_na = firstds.value & qd_na
            End If
            firstds.qd_na = qd_na
        End If
        ' Only the row that opens a group is scaled here; duplicates add their own scaled results
        ' in the final Else of the loop.
        IntCs = GetFloors(firstds.floorfrom, firstds.floorto)

        firstds.result = IntCs * firstds.result

        ' A lone row is flushed immediately, because the loop below holds the only other flush and
        ' runs zero times when Count is 1.
        If list.Count = 1 Then
            If firstds.pro = "清单" Then
                addtz(qd_no, firstds.value, firstds.qd_no)
                insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 0,
                                      firstds.dw, PubJssClass.CTDbl(firstds.result))
            Else
                insert_out_dek_result(parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                      PubJssClass.CTDbl(firstds.result))
            End If
        Else
            ' Each row falls into one of four cases: a new fb_name, the same code with a different
            ' value, a different code, or a duplicate that gets summed. The first three flush
            ' firstds before replacing it.
            For i = 1 To list.Count - 1
                Dim ds As DataResluts
                ds = list.Item(i)
                If firstds.fb_name <> ds.fb_name Then
                    ' Flush the open group. A 清单 flush also raises pfbcol's count for its base
                    ' code; Collection items cannot be changed in place, hence the Remove followed
                    ' by Add.
                    If firstds.pro = "清单" Then
                        insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 0,
                                              firstds.dw, PubJssClass.CTDbl(firstds.result))
                        addtz(qd_no, firstds.value, firstds.qd_no)
                        If pfbcol.Contains(qd_no) Then
                            diznum = pfbcol(qd_no) + 1
                            pfbcol.Remove(qd_no)
                            pfbcol.Add(diznum, qd_no)
                        Else
                            pfbcol.Add(1, qd_no)
                        End If
                    Else
                        insert_out_dek_result(parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                              ReportCommonLib.PubJssClass.CTDbl(firstds.result))
                    End If

                    firstds = ds

                    ' Reuse the out_fb id if this fb_name already has one, otherwise insert a new
                    ' out_fb row.
                    If fbcol.Contains(firstds.fb_name) Then
                        pid = fbcol(firstds.fb_name)
                    Else
                        insert_out_fb(pid, firstds.fb_name)
                        fbcol.Add(pid, firstds.fb_name)
                    End If

                    ' Variant numbering starts again inside the new fb_name.
                    diznum = 0

                    If firstds.pro = "清单" Then
                        ParentNo = firstds.qd_no
                        parent_no = ParentNo
                    Else
                        ParentNo = firstds.parent_no
                        parent_no = ParentNo
                        ' A 定额 that opens a group first gets an empty row for its parent code in
                        ' out_qdk_result, whose qd_no matches the fx_no its own row is later
                        ' written under.
                        insert_out_qdk_result(pid, firstds.parent_no, "", 0,
                                              "", "")
                        addtz(firstds.parent_no, "", firstds.parent_no)
                    End If


                    qd_no = firstds.qd_no
                    qd_na = firstds.qd_na

                    If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                        If qd_na.Contains("C20") Then
                            qd_na = qd_na.Replace("C20", firstds.value)
                        Else
                            qd_na = firstds.value & qd_na
                        End If
                        firstds.qd_na = qd_na
                    End If
                    IntCs = GetFloors(firstds.floorfrom, firstds.floorto)
                    firstds.result = IntCs * firstds.result
                ElseIf qd_no = ds.qd_no And firstds.value <> ds.value Then

                    ' Same base code but a different value means the new row must become its own
                    ' output row, so the current group is flushed first.
                    If firstds.pro = "清单" Then
                        insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 0, firstds.dw,
                                              PubJssClass.CTDbl(firstds.result))
                        addtz(qd_no, firstds.value, firstds.qd_no)
                        If pfbcol.Contains(qd_no) Then
                            diznum = pfbcol(qd_no) + 1
                            pfbcol.Remove(qd_no)
                            pfbcol.Add(diznum, qd_no)
                        Else
                            pfbcol.Add(1, qd_no)
                        End If

                    Else
                        insert_out_dek_result(parent_no, firstds.qd_no, firstds.qd_na, firstds.dw, PubJssClass.CTDbl(firstds.result))
                    End If

                    firstds = ds
                    ' diznum counts value variants of the base code. With qd_no 010501 and diznum
                    ' 0 before this step, the new group's code becomes 010501, the separator, then
                    ' 1.
                    diznum += 1
                    '防止和清单的编码相同需再次额外处理
                    qd_no = firstds.qd_no
                    firstds.qd_no = firstds.qd_no + tqdStr & diznum
                    qd_na = firstds.qd_na
                    ' A 清单 variant's suffixed code becomes the parent of the 定额 rows that follow
                    ' it; a 定额 variant keeps the current parent_no.
                    If firstds.pro = "清单" Then
                        parent_no = firstds.qd_no
                    End If
                    If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                        If qd_na.Contains("C20") Then
                            qd_na = qd_na.Replace("C20", firstds.value)
                        Else
                            qd_na = firstds.value & qd_na
                        End If
                        firstds.qd_na = qd_na
                    End If

                    IntCs = GetFloors(firstds.floorfrom, firstds.floorto)
                    firstds.result = IntCs * firstds.result

                ElseIf qd_no <> ds.qd_no Then
                    ' A new base code within the same fb_name: flush the open group, then open a
                    ' fresh group that starts with diznum 0.
                    If firstds.pro = "清单" Then
                        insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 0,
                                              firstds.dw, PubJssClass.CTDbl(firstds.result))
                        addtz(qd_no, firstds.value, firstds.qd_no)
                        If pfbcol.Contains(qd_no) Then
                            diznum = pfbcol(qd_no) + 1
                            pfbcol.Remove(qd_no)
                            pfbcol.Add(diznum, qd_no)
                        Else
                            pfbcol.Add(1, qd_no)
                        End If

                    Else
                        insert_out_dek_result(parent_no, firstds.qd_no, firstds.qd_na,
                                              firstds.dw, PubJssClass.CTDbl(firstds.result))
                    End If

                    firstds = ds

                    diznum = 0
                    qd_no = firstds.qd_no
                    qd_na = firstds.qd_na
                    If firstds.pro = "清单" Then
                        ParentNo = firstds.qd_no
                        ' If this 清单 code was already flushed earlier, for example under another
                        ' fb_name, it takes that count as its suffix and diznum continues from
                        ' there. A count of 2 gives suffix 2, and a later value variant gets 3.
                        If pfbcol.Contains(firstds.qd_no) Then
                            diznum = pfbcol(firstds.qd_no)
                            firstds.qd_no = firstds.qd_no & tqdStr & diznum
                        End If
                        parent_no = firstds.qd_no
                    Else
                        ' A 定额 gets a new parent row only when its parent differs from the last
                        ' one written, so consecutive 定额 rows under one parent share a single row.
                        If ParentNo <> firstds.parent_no Then
                            ParentNo = firstds.parent_no
                            parent_no = ParentNo
                            insert_out_qdk_result(pid, firstds.parent_no, "", 0,
                                                  "", "")
                            addtz(firstds.parent_no, "", firstds.parent_no)
                        End If
                    End If

                    If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                        If qd_na.Contains("C20") Then
                            qd_na = qd_na.Replace("C20", firstds.value)
                        Else
                            qd_na = firstds.value & qd_na
                        End If
                        firstds.qd_na = qd_na
                    End If
                    IntCs = GetFloors(firstds.floorfrom, firstds.floorto)
                    firstds.result = IntCs * firstds.result
                Else
                    ' Same fb_name, code and value: add this row's result times its floor count to
                    ' the open group, and write nothing yet.
                    IntCs = GetFloors(ds.floorfrom, ds.floorto)
                    firstds.result += IntCs * ds.result

                End If

                ' On the last row, the group it merged into or opened is still unwritten, so it is
                ' flushed here; without this step the final group would be lost.
                If i = list.Count - 1 Then
                    If firstds.pro = "清单" Then
                        insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 0,
                                              firstds.dw, PubJssClass.CTDbl(firstds.result))
                        addtz(qd_no, firstds.value, firstds.qd_no)
                    Else
                        insert_out_dek_result(parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                              PubJssClass.CTDbl(firstds.result))
                    End If
                End If
            Next


        End If
    End Sub

    ''' <summary>
    ''' Exports 措施清单 and 措施定额 rows with is_cs 1. A 措施清单 goes to out_qdk_result with an empty result
    ''' as soon as its group opens and is never summed. 措施定额 groups are summed and then flushed to
    ''' out_dek_result under their own parent_no. Both 措施清单 collections are taken without filtering.
    ''' </summary>
    Sub AddQdDeis_cs(ByVal nebn, ByVal zerobn)
        list.Clear()
        AddCol(CsqdResultcol, True, True)
        AddCol(CsdeResultCol, nebn, zerobn)
        AddCol(sgCsqdResultcol, True, True)
        AddCol(sgCsdeResultCol, True, zerobn)

        If list Is Nothing OrElse list.Count = 0 Then Exit Sub

        Dim sortTree As IComparer
        Dim f As New OutQdReverserClass
        sortTree = f
        list.Sort(sortTree)

        Dim qd_no As String
        Dim qd_na As String

        Dim firstds As DataResluts
        Dim ds As DataResluts

        Dim IntCs As Integer

        Dim index As Integer = 0
        Dim pid As Integer
        Dim i As Integer

        firstds = list.Item(0)
        ' fbcol may already hold this fb_name from addQdDe, in which case that out_fb id is reused
        ' and no new out_fb row is written.
        If fbcol.Contains(firstds.fb_name) Then
            pid = fbcol(firstds.fb_name)
        Else
            insert_out_fb(pid, firstds.fb_name)
            fbcol.Add(pid, firstds.fb_name)
        End If


        index = 0
        qd_no = firstds.qd_no
        qd_na = firstds.qd_na

        If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
            If qd_na.Contains("C20") Then
                qd_na = qd_na.Replace("C20", firstds.value)
            Else
                qd_na = firstds.value & qd_na
            End If
            firstds.qd_na = qd_na
        End If
        insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 1, firstds.dw, "")

        For i = 1 To list.Count - 1
            ds = list(i)
            If firstds.fb_name <> ds.fb_name Then
                ' A 措施清单 row was already written when its group opened, so only a 措施定额 group is
                ' flushed here.
                If firstds.pro = "措施清单" Then
                Else
                    insert_out_dek_result(firstds.parent_no, firstds.qd_no, firstds.qd_na, firstds.dw, PubJssClass.CTDbl(firstds.result))
                End If

                firstds = ds
                ' index counts value variants of a code; it starts again at each new fb_name and
                ' each new code.
                index = 0
                If fbcol.Contains(firstds.fb_name) Then
                    pid = fbcol(firstds.fb_name)
                Else
                    insert_out_fb(pid, firstds.fb_name)
                    fbcol.Add(pid, firstds.fb_name)
                End If
                qd_no = firstds.qd_no
                qd_na = firstds.qd_na
                If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                    If qd_na.Contains("C20") Then
                        qd_na = qd_na.Replace("C20", firstds.value)
                    Else
                        qd_na = firstds.value & qd_na
                    End If
                    firstds.qd_na = qd_na
                End If

                insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 1, firstds.dw, "")
            ElseIf qd_no = ds.qd_no And firstds.value <> ds.value Then
                '措施清单
                If firstds.pro = "措施清单" Then
                Else
                    insert_out_dek_result(firstds.parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                          PubJssClass.CTDbl(firstds.result))
                End If

                index = index + 1
                firstds = ds
                qd_no = firstds.qd_no
                ' Each variant gets the base code, the separator and index, so the second variant
                ' of code 011701 becomes 011701, the separator, then 2.
                firstds.qd_no = firstds.qd_no & tqdStr & index

                qd_na = firstds.qd_na
                If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                    If qd_na.Contains("C20") Then
                        qd_na = qd_na.Replace("C20", firstds.value)
                    Else
                        qd_na = firstds.value & qd_na
                    End If
                    firstds.qd_na = qd_na
                End If
                If firstds.pro = "措施清单" Then
                    insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 1, firstds.dw, "")
                Else
                    ' A 措施定额 that opens a group is scaled by its floor count here; matching rows
                    ' add to it in the final Else.
                    IntCs = GetFloors(firstds.floorfrom, firstds.floorto)
                    firstds.result = IntCs * firstds.result
                End If

            ElseIf qd_no <> ds.qd_no Then
                '措施清单
                If firstds.pro = "措施清单" Then
                Else
                    insert_out_dek_result(firstds.parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                          PubJssClass.CTDbl(firstds.result))
                End If

                index = 0
                firstds = ds
                qd_no = firstds.qd_no
                qd_na = firstds.qd_na
                If firstds.value IsNot Nothing AndAlso firstds.value <> "" Then
                    If qd_na.Contains("C20") Then
                        qd_na = qd_na.Replace("C20", firstds.value)
                    Else
                        qd_na = firstds.value & qd_na
                    End If
                    firstds.qd_na = qd_na
                End If
                If firstds.pro = "措施清单" Then
                    insert_out_qdk_result(pid, firstds.qd_no, firstds.qd_na, 1, firstds.dw, "")
                Else
                    IntCs = GetFloors(firstds.floorfrom, firstds.floorto)
                    firstds.result = IntCs * firstds.result
                End If
            Else
                ' Duplicates are summed only into a 措施定额 group; a repeated 措施清单 row adds nothing,
                ' because its output row is already written.
                If firstds.pro = "措施定额" Then
                    IntCs = GetFloors(ds.floorfrom, ds.floorto)
                    firstds.result += IntCs * ds.result
                End If
            End If

            ' Flush the last open 措施定额 group; a 措施清单 group needs nothing more.
            If i = list.Count - 1 Then


                If firstds.pro = "措施清单" Then
                Else
                    insert_out_dek_result(firstds.parent_no, firstds.qd_no, firstds.qd_na, firstds.dw,
                                          PubJssClass.CTDbl(firstds.result))
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Reads the feature rows for code qd_no from sys_qd_xmtz2 in PubModule.g_db and writes them to
    ''' out_qd_xmtz under nowQd_no. A suffixed variant therefore gets its own feature set, looked up
    ''' by the base code.
    ''' </summary>
    Private Sub addtz(ByVal qd_no As String, ByVal value As String, ByVal nowQd_no As String)
        If qd_no Is Nothing Then Exit Sub
        Dim tzna As String = ""
        Dim tznr As String = ""
        Dim ds As DataSet = Nothing

        Dim Sql As String
        Sql = " select tz_na,tz_nr from sys_qd_xmtz2 where fx_no=? order by orderid  "

        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(qd_no)

        ' If the query fails or finds no features, the code is left without feature rows.
        If PubModule.g_db.QueryInterfacePara(Sql, ds, "工程量清单表的清单号出错") = False Then
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Exit Sub
        End If

        Dim I As Integer

        For I = 0 To ds.Tables(0).Rows.Count - 1
            ' A DBNull name or content is written as an empty string.
            If IsDBNull(ds.Tables(0).Rows(I).Item(0)) Then
                tzna = ""
            Else
                tzna = CStr(ds.Tables(0).Rows(I).Item(0))
            End If

            If IsDBNull(ds.Tables(0).Rows(I).Item(1)) Then
                tznr = ""
            Else
                tznr = CStr(ds.Tables(0).Rows(I).Item(1))
            End If

            ' Only the feature named 混凝土强度等级 is overridden, and only by a non-blank value; with
            ' value C30, its stored content is replaced by C30.
            If tzna = "混凝土强度等级" And Trim(value) <> "" Then
                tznr = value
            End If

            Dim index As Integer = I + 1
            ' orderid follows the row position (1, 2, 3 and so on), taken from the query order
            ' rather than copied from the source rows.
            insert_out_qd_xmtz3(nowQd_no, tzna, tznr, I + 1)

        Next

        ds.Dispose()
        ds = Nothing

    End Sub

    ''' <summary>
    ''' Returns how many floors a row's result counts for. From 3 to 5 gives |5-3+1| = 3, and a
    ''' reversed 5 to 3 gives |3-5+1| = 1. When either end is -100, the lower end comes from
    ''' RevitFloorClass.GetMinLay(m_doc): a minimum of -1 with floorto 5 gives |5+1+2| = 8. Equal
    ''' ends, two -100s included, give 1 before the -100 test is reached.
    ''' </summary>
    Protected Function GetFloors(ByVal floorFrom As Integer, ByVal floorto As Integer) As Integer
        Dim IntCs As Integer
        If floorFrom <> floorto Then
            If (floorFrom = -100 Or floorto = -100) Then
                IntCs = Math.Abs(floorto - RevitFloorClass.GetMinLay(m_doc) + 2)
            Else
                IntCs = Math.Abs(floorto - floorFrom + 1)
            End If
        Else
            IntCs = 1 '默认 -110 到 -110则为1次
        End If
        Return IntCs
    End Function

#Region "sql"
    ''' <summary>
    ''' Writes one out_fb row and hands its new id back through id. Both id and orderid are max()+1
    ''' over the whole table, or 1 when it is empty, and values go in as id, name, orderid to match
    ''' Createout_fb.
    ''' </summary>
    Private Sub insert_out_fb(ByRef id As Integer, ByVal name As String)
        id = Get_out_fb_nextid()
        Dim orderid As Integer = Get_out_fb_Nextorderid()
        Dim sql As String = "insert into out_fb values(?,?,?)"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(id)
        Me.AccessDb.SqlParameters.Add(name)
        Me.AccessDb.SqlParameters.Add(orderid)
        Me.AccessDb.ExecSQLPara(sql, True, "插入导出分部出错", CommandType.Text)
    End Sub
    Private Function Get_out_fb_nextid() As Integer
        Dim SQL As String = "select max( id )  from out_fb"
        Dim ds As DataSet = Nothing
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！")

        ' max over an empty table returns one row holding DBNull, which becomes 1.
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If

    End Function
    Private Function Get_out_fb_Nextorderid() As Integer
        Dim ds As DataSet = Nothing
        Dim SQL As String = "select max(orderid) from out_fb "
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function

    Private Function Get_out_qd_xmtz_nextid() As Integer
        Dim SQL As String = "select max( tz_id )  from out_qd_xmtz"
        Dim ds As DataSet = Nothing
        Me.AccessDb.SqlParameters.Clear()
        ' Falls back to 1 when the query fails, returns no rows or yields DBNull.
        If Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！") = False Then Return 1

        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function
    ''' <summary>
    ''' Next orderid among the feature rows of one fx_no, or 1 when it has none.
    ''' </summary>
    Private Function Get_out_qd_xmtz_nextOrderid(ByVal qdno As Integer) As Integer
        Dim SQL As String = "select max( orderid )  from out_qd_xmtz where fx_no=?"
        Dim ds As DataSet = Nothing
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(qdno)
        Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If

    End Function
    ''' <summary>
    ''' tz_id is unique across the whole table, while orderid comes from addtz. The parameter order
    ''' fx_no, tz_id, tz_na, tz_nr, orderid matches Createout_qd_xmtz.
    ''' </summary>
    Private Sub insert_out_qd_xmtz3(ByVal qdno As String, ByVal tzna As String, ByVal tznr As String, ByVal orderid As Integer)
        Dim id As Integer = Get_out_qd_xmtz_nextid()
        Dim sql As String = "insert into out_qd_xmtz values(?,?,?,?,?) "
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(qdno)
        Me.AccessDb.SqlParameters.Add(id)
        Me.AccessDb.SqlParameters.Add(tzna)
        Me.AccessDb.SqlParameters.Add(tznr)
        Me.AccessDb.SqlParameters.Add(orderid)
        Me.AccessDb.ExecSQLPara(sql, True, "插入特征内容错误", CommandType.Text)
    End Sub
    ''' <summary>
    ''' orderid is numbered per pid, so rows under each out_fb id run 1, 2, 3. Parameters follow the
    ''' table's column order, which puts is_cs before qd_na although the signature lists it after.
    ''' results is stored as text, and parent rows and 措施清单 rows pass an empty string.
    ''' </summary>
    Private Sub insert_out_qdk_result(ByVal pid As Integer, ByVal qd_no As String, ByVal qd_na As String, ByVal is_cs As Integer, ByVal qd_dw As String, ByVal results As String)
        Dim orderid As Integer = Get_out_qdk_result_nextOrderid(pid)
        Dim sql As String = "insert into out_qdk_result values(?,?,?,?,?,?,?)"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(pid)
        Me.AccessDb.SqlParameters.Add(qd_no)
        Me.AccessDb.SqlParameters.Add(is_cs)
        Me.AccessDb.SqlParameters.Add(qd_na)
        Me.AccessDb.SqlParameters.Add(qd_dw)
        Me.AccessDb.SqlParameters.Add(results)
        Me.AccessDb.SqlParameters.Add(orderid)
        Me.AccessDb.ExecSQLPara(sql, True, "插入清单内容错误", CommandType.Text)
    End Sub
    Private Function Get_out_qdk_result_nextOrderid(ByVal pid As Integer) As Integer
        Dim SQL As String = "select max( orderid )  from out_qdk_result where pid=?"
        Dim ds As DataSet = Nothing
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(pid)
        Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function
    Private Sub insert_out_dek_result( _
                                      ByVal fx_no As String, ByVal de_no As String, ByVal de_na As String, ByVal de_dw As String, ByVal results As String)
        ' orderid is numbered per fx_no, so the rows under each parent code run 1, 2, 3; fx_no is
        ' the parent's qd_no as written to out_qdk_result.
        Dim orderid As Integer = Get_out_dek_result_nextOrderid(fx_no)
        Dim sql As String = "insert into out_dek_result values(?,?,?,?,?,?)"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(fx_no)
        Me.AccessDb.SqlParameters.Add(de_no)
        Me.AccessDb.SqlParameters.Add(de_na)
        Me.AccessDb.SqlParameters.Add(de_dw)
        Me.AccessDb.SqlParameters.Add(results)
        Me.AccessDb.SqlParameters.Add(orderid)
        Me.AccessDb.ExecSQLPara(sql, True, "插入定额库错误", CommandType.Text)
    End Sub
    Private Function Get_out_dek_result_nextOrderid(ByVal fx_no As String) As Integer
        Dim SQL As String = "select max( orderid )  from out_dek_result where fx_no=?"
        Dim ds As DataSet = Nothing
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.SqlParameters.Add(fx_no)
        Me.AccessDb.QueryInterfacePara(SQL, ds, "查询自定义清单类型表不成功！")

        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function

    Private Sub Createout_fb()
        Dim sql As String = "create table out_fb (  id   int  not null,name nvarchar(50)  not null,orderid  int  null )"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub

    Private Sub Createout_qd_xmtz()
        Dim sql As String = "create table out_qd_xmtz ( fx_no                nvarchar(50)         null,tz_id                int                  null,tz_na                nvarchar(100)        null,tz_nr                nvarchar(100)        null,orderid              int                  null)  "
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub
    '''''增加orderid
    Private Sub Createout_qdk_result()
        ' result is nvarchar(20), so totals are stored as text; qd_na allows 50 characters, while
        ' de_na in out_dek_result allows 100.
        Dim sql As String = "create table out_qdk_result ( pid                  int                  null,qd_no                nvarchar(50)         null, is_cs                int                  null, qd_na                nvarchar(50)         null, dw                   nvarchar(10)         null, result               nvarchar(20)         null, orderid              int                  null )"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub
    Private Sub Createout_dek_result()
        Dim sql As String = "create table out_dek_result ( fx_no                nvarchar(50)         null,de_no                nvarchar(20)         null,de_na                nvarchar(100)        null, de_dw                nvarchar(10)         null, result               nvarchar(20)         null, orderid              int                  null) "
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "创建数据库出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' These four deletes empty the output tables but keep their structure, so the inserts can run
    ''' again without CreateTable.
    ''' </summary>
    Private Sub Del_out_fb()
        Dim sql As String = "delete  from out_fb"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub
    Private Sub Del_out_qd_xmtz()
        Dim sql As String = "delete  from out_qd_xmtz"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub
    Private Sub Del_out_qdk_result()
        Dim sql As String = "delete  from out_qdk_result"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub
    Private Sub Del_out_dek_result()
        Dim sql As String = "delete  from out_dek_result"
        Me.AccessDb.SqlParameters.Clear()
        Me.AccessDb.ExecSQLPara(sql, True, "删除导出分部表出错", CommandType.Text)
    End Sub

#End Region
End Class
