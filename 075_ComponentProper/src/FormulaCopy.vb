' Copies checked nodes (pub_cpt_gj rows) and their formula rows (pub_cpt_formula) from another
' .sdf project file into the current project. Choise_Click opens the source file through g_dbOut
' and rejects it when its prj_project mode differs from the current one; otherwise it lists the
' source nodes. Copy_Click then runs DeModeInsert when the current mode is 1 and QdModeInsert for
' any other mode, asks the owner form to reload its nodes, and closes. QdModeInsert also checks
' each 清单 code against the current pub_qdk and pub_dek libraries. When a code is missing or
' conflicts, it copies the library rows from the source, renumbers the code if it is taken, and
' records the settled code in qdChanglecol so later rows reuse it. DeModeInsert copies formula
' rows as they are and only renumbers their ids.
Imports Func

Public Class FormulaCopy

    ''' <summary>
    ''' Full name of the .sdf file picked in Choise_Click; g_dbOut logs into it and the node list is
    ''' filled from it.
    ''' </summary>
    Public OutPath As String = Nothing
    ''' <summary>
    ''' OutPath cut just after its last ".sdf"; it is shown in TextBox1, and Copy_Click only runs
    ''' when that text is not empty.
    ''' </summary>
    Dim path As String
    ''' <summary>
    ''' Connection to the source file; data being imported is read through it, while rows are
    ''' written to the current project.
    ''' </summary>
    Dim g_dbOut As New SqlDB.DbClass
    ''' <summary>
    ''' Current project connection, taken from g_db when the form is created;
    ''' insert_pub_cpt_formula_qd and insert_pub_cpt_formula_de write through g_db directly.
    ''' </summary>
    Dim g_dbCur As SqlDB.DbClass = g_db
    ''' <summary>
    ''' Owner form; Copy_Click asks it to reload its node list after the import.
    ''' </summary>
    Public FForm As FormulaForm
    ''' <summary>
    ''' Read after the rename dialog closes (the dialog is given this form as FCopy): when isChangle
    ''' is False the conflicting node is skipped, otherwise the node is added under reName.
    ''' </summary>
    Public reName As String
    Public isChangle As Boolean
    ''' <summary>
    ''' Mode read from the current project by Choise_Click; Copy_Click sends 1 to DeModeInsert and
    ''' any other value to QdModeInsert.
    ''' </summary>
    Dim CurModeFlag As Integer
    ''' <summary>
    ''' Keys are source 清单 codes, each holding the code used for it in this project, or "parent
    ''' code,code" pairs for other rows, each holding the code. It is never cleared, so a code
    ''' settled for one node is reused by every later node in the same import.
    ''' </summary>
    Dim qdChanglecol As New Collection
    ''' <summary>
    ''' Source node name mapped to source node id, filled alongside the check list so that checked
    ''' names can be turned back into ids.
    ''' </summary>
    Dim OutGjCol As New Collection

#Region "退出"

    Private Sub Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Quit.Click
        Me.Close()
    End Sub

#End Region

#Region "导入"

    ''' <summary>
    ''' Lets the user pick the source file, logs g_dbOut into it and compares the two project modes.
    ''' Only when they match are the source nodes listed, each checked by default; TextBox1 then
    ''' keeps the path so that Copy_Click will run.
    ''' </summary>
    Private Sub Choise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Choise.Click
        Dim ofdlg As New OpenFileDialog

        ofdlg.Filter = "导入文件(*.sdf)|*.sdf"
        ofdlg.DefaultExt = "sdf"
        ofdlg.Title = "导入手工计算式"
        ' Cancelling leaves the earlier file, list and TextBox1 as they were.
        If ofdlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        OutPath = ofdlg.FileName
        If OutPath Is Nothing Then
            MsgBox("请选择导入文件！")
        Else
            ' Example: D:\x.sdf has ".sdf" at index 4, so Substring(0, 8) returns the whole name.
            path = OutPath.Substring(0, OutPath.LastIndexOf(".sdf") + 4)
            g_dbOut.DbLogin(OutPath, "YOUR_DB_PASSWORD")
            TextBox1.Text = path
        End If
        Dim ProModeFlag As Integer
        ' GetProInfoCaleMode returns -1 when the mode cannot be read.
        CurModeFlag = GetProInfoCaleMode(g_dbCur)
        ProModeFlag = GetProInfoCaleMode(g_dbOut)
        ' A mismatch empties the list, OutGjCol and TextBox1, so Copy_Click refuses to run until a
        ' file with the same mode is chosen.
        If CurModeFlag <> ProModeFlag Then
            MsgBox("导入的文件跟现有工程的模式不同，请选择相同模式的文件。")
            CheckedAimCpt.Items.Clear()
            OutGjCol.Clear()
            TextBox1.Text = ""
            Exit Sub
        Else

            Dim outputid As Integer
            Dim outputName As String
            ' The list is cleared before the query, so a failed query or a file with no nodes
            ' leaves nothing to select.
            CheckedAimCpt.Items.Clear()
            OutGjCol.Clear()
            Dim ds As DataSet = Nothing
            Dim sql As String = "select id, name from pub_cpt_gj order by orderid"
            If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then
                MsgBox("该工程没有节点大样！")
                Exit Sub
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                outputid = ds.Tables(0).Rows(i).Item(0)
                outputName = ds.Tables(0).Rows(i).Item(1)
                CheckedAimCpt.Items.Add(outputName, True)
                ' The name is the key, so the name shown in the list maps back to the source id at
                ' import time.
                OutGjCol.Add(outputid, outputName)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Needs a matched source file and at least one checked node; after the import for the current
    ''' mode it asks FForm to reload its nodes and closes this dialog.
    ''' </summary>
    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy.Click
        If TextBox1.Text = "" Then
            MsgBox("请先选择导入文件！")
            Exit Sub
        End If
        If CheckedAimCpt.CheckedItems.Count = 0 Then
            MsgBox("请先选择需要导入的节点！")
            Exit Sub
        End If
        '导入,清单、定额库、计算式表和公共文件夹清单表
        ''0为单位工程级，1为定额级
        If CurModeFlag = 1 Then
            DeModeInsert()
        Else
            QdModeInsert()
        End If
        FForm.loadpub_cpt_gj()
        Me.Close()

    End Sub

    '清单定额模式导入
    Private Sub QdModeInsert()
        '当前数据库节点col 《节点名称,节点id》
        Dim outnamecol As New Collection
        ' Id of the node just created in this project, set through ByRef by Insert_pub_cpt_gj and
        ' used as pid for that node's formula rows.
        Dim curgjid As Integer
        ' Set through ByRef by insert_pub_cpt_formula_qd to the id of the row it just wrote, then
        ' passed as parent_id to that row's 定额 children.
        Dim curfid As Integer
        '清单col
        Dim qdnocol As New Collection
        '定额col 《清单id，定额Col》
        Dim decol As New Collection
        '其他col
        Dim othercol As New Collection
        ' curqdcol maps the current pub_qdk codes to their rows; curdecol maps each current
        ' pub_dek fx_no to a collection of its 定额 rows keyed by de_no.
        Dim curqdcol As New Collection, curdecol As New Collection
        ' These lookups are read once before the loop and are not refreshed, so library rows added
        ' during this import are tracked through qdChanglecol instead.
        Get_pub_Cpt_gj(outnamecol)
        Get_pub_qdk(curqdcol)
        Get_Pub_dek(curdecol)
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            ' The per-node groupings are emptied for every list item, checked or not, before the
            ' check test.
            qdnocol.Clear()
            decol.Clear()
            othercol.Clear()
            If Not CheckedAimCpt.GetItemChecked(i) Then Continue For
            Dim outgjname As String = CheckedAimCpt.Items.Item(i)
            Dim outgjid As Integer = OutGjCol.Item(outgjname)
            ' A name already used in this project goes through the rename dialog; isChangle and
            ' reName are read once it closes.
            If outnamecol.Contains(outgjname) Then
                Dim AddForm As New rename
                AddForm.FCopy = Me
                AddForm.NStr = outgjname
                AddForm.col = outnamecol
                AddForm.ShowDialog()
                If isChangle = False Then Continue For
                '添加节点大样
                Insert_pub_cpt_gj(reName, curgjid)
            Else
                ' The node row is written before its formulas are read, so a source node with no
                ' formula rows is still copied, empty.
                Insert_pub_cpt_gj(outgjname, curgjid)
            End If
            '添加计算式

            Dim outrs As DataSet = Nothing
            Dim sql As String = "select * from pub_cpt_formula where pid=?"
            g_dbOut.SqlParameters.Clear()
            g_dbOut.SqlParameters.Add(outgjid)
            ' A failed read ends the whole import; nodes and rows already written stay in the
            ' project.
            If Not g_dbOut.QueryInterfacePara(sql, outrs, "读取计算项目失败！") Then Exit Sub
            '导入，
            If outrs.Tables(0).Rows.Count = 0 Then Continue For

            For i1 As Integer = 0 To outrs.Tables(0).Rows.Count - 1
                Dim sg As New SGData
                sg.id = outrs.Tables(0).Rows(i1).Item("id")
                sg.pid = outrs.Tables(0).Rows(i1).Item("pid")
                sg.qd_no = outrs.Tables(0).Rows(i1).Item("qd_no")
                sg.qd_name = outrs.Tables(0).Rows(i1).Item("qd_name")
                sg.qd_dw = outrs.Tables(0).Rows(i1).Item("qd_dw")
                sg.Pro = outrs.Tables(0).Rows(i1).Item("property")
                sg.result = outrs.Tables(0).Rows(i1).Item("result")
                sg.formula = outrs.Tables(0).Rows(i1).Item("formula")
                sg.is_cs = outrs.Tables(0).Rows(i1).Item("is_cs")
                sg.parent_id = outrs.Tables(0).Rows(i1).Item("parent_id")
                sg.parent_qd_no = outrs.Tables(0).Rows(i1).Item("parent_qd_no")
                sg.orderid = outrs.Tables(0).Rows(i1).Item("orderid")

                ' Rows are split three ways: 清单 rows in read order, 定额 rows grouped by parent_id
                ' (the source id of their 清单 row), and rows with any other property.
                If sg.Pro = "清单" Then
                    qdnocol.Add(sg)
                ElseIf sg.Pro = "定额" Then
                    If decol.Contains(sg.parent_id) Then
                        Dim decol1 As Collection
                        decol1 = decol.Item(sg.parent_id)
                        decol1.Add(sg)
                    Else
                        Dim decol1 As New Collection
                        decol1.Add(sg)
                        decol.Add(decol1, sg.parent_id)
                    End If

                Else
                    othercol.Add(sg)
                End If
            Next

            ' Each 清单 row is written in one of three ways: under a code already settled earlier in
            ' this import, unchanged when this project's library already holds an identical entry,
            ' or under a library entry copied from the source.
            For i1 As Integer = 1 To qdnocol.Count
                Dim sg As SGData
                sg = qdnocol.Item(i1)
                ' Code already settled in this import: the row and its 定额 children are written
                ' under the recorded code, and the libraries are not touched again.
                If IsExistNoByCol(sg.qd_no) Then
                    Dim qdno As String = qdChanglecol.Item(sg.qd_no)
                    sg.qd_no = qdno
                    ' curfid comes back as the new id of this row, so the children below point
                    ' their parent_id at it.
                    insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                    If decol.Contains(sg.id) Then
                        Dim decol1 As Collection
                        decol1 = decol.Item(sg.id)
                        Dim de As SGData
                        For i2 As Integer = 1 To decol1.Count
                            de = decol1.Item(i2)
                            de.parent_qd_no = qdno
                            insert_pub_cpt_formula_de(de, curgjid, curfid)
                        Next
                    End If
                Else
                    '查看该清单编号是否在公共清单库是否存在，
                    If curqdcol.Contains(sg.qd_no) Then
                        Dim othersg As QdDeData = curqdcol.Item(sg.qd_no)
                        ' Identical means the same name, is_cs flag and unit as this project's
                        ' entry with that code.
                        If sg.qd_name = othersg.qd_na And sg.is_cs = othersg.is_cs And sg.qd_dw = othersg.dw Then
                            If Not decol.Contains(sg.id) Then
                                insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                                Continue For
                            Else
                                '对比定额有没有相同的
                                If curdecol.Contains(sg.qd_no) Then
                                    Dim decol1, curdecol1 As Collection
                                    curdecol1 = curdecol.Item(sg.qd_no)
                                    decol1 = decol.Item(sg.id)
                                    Dim de As SGData
                                    Dim de1 As QdDeData
                                    Dim is_all As Boolean = True
                                    For i2 As Integer = 1 To decol1.Count
                                        de = decol1.Item(i2)
                                        If curdecol1.Contains(de.qd_no) Then
                                            de1 = curdecol1.Item(de.qd_no)
                                            If de.qd_name = de1.qd_na And de.qd_dw = de1.dw Then
                                                Continue For
                                            Else
                                                is_all = False
                                                Exit For
                                            End If
                                        Else
                                            '曾该的定额对应需要生成新的清单
                                            is_all = False
                                            Exit For
                                        End If
                                    Next
                                    ' Every child matched, so the row and its children are written
                                    ' under their source codes and nothing is recorded in
                                    ' qdChanglecol.
                                    If is_all = True Then
                                        insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                                        For i2 As Integer = 1 To decol1.Count
                                            de = decol1.Item(i2)
                                            insert_pub_cpt_formula_de(de, curgjid, curfid)
                                        Next
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                    End If
                    '对清单编号进行修改,生成不重复的清单号
                    Dim qdno As String
                    ' Reached when the code is new to this project, or its entry or children
                    ' differ. A code already present gets a new one from GetPub_qdkqdnoByqdno; a
                    ' new code is kept as it is.
                    If curqdcol.Contains(sg.qd_no) Then
                        qdno = GetPub_qdkqdnoByqdno(sg.qd_no)
                    Else
                        qdno = sg.qd_no
                    End If
                    '公共清单库插入一个记录
                    Insertpub_qdk_QD(sg.qd_no, qdno)
                    ' The source library entry and every source pub_dek row under the old code are
                    ' copied under qdno, so the 清单 row and its children find their library rows.
                    InsertPub_dek_QD(sg.qd_no, qdno)
                    ' Recording old to new lets a later 清单 row with the same source code, in this
                    ' node or a later one, take the branch above instead of adding another library
                    ' entry.
                    qdChanglecol.Add(qdno, sg.qd_no)
                    sg.qd_no = qdno
                    insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                    If decol.Contains(sg.id) Then
                        Dim decol1 As Collection
                        decol1 = decol.Item(sg.id)
                        Dim de As SGData
                        For i2 As Integer = 1 To decol1.Count
                            de = decol1.Item(i2)
                            de.parent_qd_no = qdno
                            insert_pub_cpt_formula_de(de, curgjid, curfid)
                        Next
                    End If

                End If

            Next
            ' Other rows are keyed by "parent code,code". Each is written once its parent's
            ' library entry and its pub_dek row exist in this project; missing ones are copied
            ' from the source first.
            For i1 As Integer = 1 To othercol.Count
                Dim sg As SGData = othercol.Item(i1)
                ' This pair was already handled earlier in this import, so only the row is
                ' written.
                If IsExistNoByCol(sg.parent_qd_no & "," & sg.qd_no) Then
                    insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                    Continue For
                End If
                ' Parent code is in this project's pub_qdk: the pub_dek row is copied from the
                ' source unless this project already lists that code under that parent.
                If curqdcol.Contains(sg.parent_qd_no) Then
                    '是否存在定额库中
                    If curdecol.Contains(sg.parent_qd_no) Then
                        Dim xdecol As Collection
                        xdecol = curdecol.Item(sg.parent_qd_no)
                        '查找是否存在定额
                        If xdecol.Contains(sg.qd_no) Then
                            insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                        Else

                            ' InsertPub_dek_CS copies only the first source pub_dek row for the
                            ' pair and keeps the parent code as fx_no; nothing is added when the
                            ' source has no such row.
                            InsertPub_dek_CS(sg.parent_qd_no, sg.qd_no, sg.parent_qd_no)
                            '不存在的话，在公共定额表中插入一条记录并插入一条到工程的相关定额表中
                            insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                        End If
                    Else
                        InsertPub_dek_CS(sg.parent_qd_no, sg.qd_no, sg.parent_qd_no)
                        insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                    End If
                Else
                    ' Parent code is unknown to this project and not yet settled: its source
                    ' pub_qdk entry is copied under the same code and recorded as mapping to
                    ' itself.
                    If Not IsExistNoByCol(sg.parent_qd_no) Then
                        Insertpub_qdk_QD(sg.parent_qd_no, sg.parent_qd_no)
                        qdChanglecol.Add(sg.parent_qd_no, sg.parent_qd_no)
                    End If
                    InsertPub_dek_CS(sg.parent_qd_no, sg.qd_no, sg.parent_qd_no)
                    insert_pub_cpt_formula_qd(sg, curgjid, curfid)
                End If
                ' Marks the pair as handled, so a repeat of it skips the library checks.
                qdChanglecol.Add(sg.qd_no, sg.parent_qd_no & "," & sg.qd_no)

            Next


        Next
    End Sub

    ''' <summary>
    ''' Copies one source pub_dek row, found by fx_no and de_no, into this project with fx_no
    ''' replaced by newqdno. The values are inserted by position, so their order must match the
    ''' table's 14 columns.
    ''' </summary>
    Private Sub InsertPub_dek_CS(ByVal srcqdno As String, ByVal srcdeno As String, ByVal newqdno As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select * from pub_dek where fx_no=? and de_no=?"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        g_dbOut.SqlParameters.Add(srcdeno)
        If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then Exit Sub
        ' When no source row exists, nothing is inserted and no message is shown.
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        sql = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(newqdno)
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("chapter_no"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("chapter"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("sector_no"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("sector"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item_no"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item_id"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_id"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_no"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_na"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_dw"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_sx"))
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("orderid"))
        If Not g_dbCur.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text) Then
            Exit Sub
        End If
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Writes one row under node pid with a fresh id. Its orderid is one past the highest 清单 or 措施
    ''' row of that node, so rows are appended in the order they are written and the source orderid
    ''' is dropped. parent_id is set to the row's own id, and the id is handed back to the caller
    ''' through ByRef.
    ''' </summary>
    Private Sub insert_pub_cpt_formula_qd(ByVal sg As SGData, ByVal pid As Integer, ByRef id As Integer)
        id = GetNextFormalid()
        Dim orderid As Integer = GetNextFormal_orderid(pid)
        ' This is a positional insert, so the order of the parameters below must match the table's
        ' column order.
        Dim sql As String = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id) 'id
        g_db.SqlParameters.Add(pid) 'pid
        g_db.SqlParameters.Add(sg.qd_no) 'qd_no
        g_db.SqlParameters.Add(sg.qd_name) 'qd_name
        g_db.SqlParameters.Add(sg.qd_dw) 'qd_dw
        g_db.SqlParameters.Add(sg.result) 'result
        g_db.SqlParameters.Add(sg.formula) 'formula
        g_db.SqlParameters.Add(sg.Pro) 'property
        g_db.SqlParameters.Add(sg.is_cs) 'is_cs
        g_db.SqlParameters.Add(id) 'parent_id清单分opt开才有的
        g_db.SqlParameters.Add(sg.parent_qd_no) 'parent_qd_no 是定额才有父节点
        g_db.SqlParameters.Add(orderid) 'orderid
        If Not g_db.ExecSQLPara(sql, True, "插入手工计算式表不成功！", CommandType.Text) Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Writes a 定额 row with a fresh id under node pid, and parent_id links it to the new 清单 row.
    ''' Unlike the 清单 insert, it keeps the source orderid, so the children stay in the same order
    ''' relative to each other.
    ''' </summary>
    Private Sub insert_pub_cpt_formula_de(ByVal sg As SGData, ByVal pid As Integer, ByVal parent_id As Integer)

        Dim id As Integer = GetNextFormalid()

        Dim sql As String = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id) 'id
        g_db.SqlParameters.Add(pid) 'pid
        g_db.SqlParameters.Add(sg.qd_no) 'qd_no
        g_db.SqlParameters.Add(sg.qd_name) 'qd_name
        g_db.SqlParameters.Add(sg.qd_dw) 'qd_dw
        g_db.SqlParameters.Add(sg.result) 'result
        g_db.SqlParameters.Add(sg.formula) 'formula
        g_db.SqlParameters.Add(sg.Pro) 'property
        g_db.SqlParameters.Add(sg.is_cs) 'is_cs
        g_db.SqlParameters.Add(parent_id) 'parent_id清单分opt开才有的
        g_db.SqlParameters.Add(sg.parent_qd_no) 'parent_qd_no
        g_db.SqlParameters.Add(sg.orderid) 'orderid
        If Not g_db.ExecSQLPara(sql, True, "插入手工计算式表不成功！", CommandType.Text) Then
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' The next id is max(id) + 1 read at call time, or 1 for an empty table, where max returns
    ''' DBNull. Example: max 41 gives 42. The id is not reserved, so each call must be followed by
    ''' its insert before the next call.
    ''' </summary>
    Private Function GetNextFormalid() As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(id) from pub_cpt_formula "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "查询构件实例计算项目失败！")
        ' An empty or missing result also yields 1.
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function

    ''' <summary>
    ''' Only 清单 and 措施 rows of node pid are counted, so 定额 rows, which keep their own orderid, do
    ''' not push the next 清单 row further down. Example: 清单 orderids 1 and 3 plus a 定额 row with 9
    ''' give 4.
    ''' </summary>
    Private Function GetNextFormal_orderid(ByVal pid As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(orderid) from pub_cpt_formula where pid=? and (property='清单'or property='措施') "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(sql, ds, "查询构件实例计算项目失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function

    Private Function GetNextFormalDE_orderid(ByVal pid As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(orderid) from pub_cpt_formula where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(sql, ds, "查询构件实例计算项目失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function

    '定额模式导入
    Private Sub DeModeInsert()
        '当前数据库节点col 《节点名称,节点id》
        Dim outnamecol As New Collection
        Dim curgjid As Integer
        '源数据   
        Dim outrs As DataSet = Nothing
        Dim sql As String
        Dim outgjname As String
        Dim outgjid As Integer
        Dim outqdcol As New Collection, outdecol As New Collection
        Get_pub_Cpt_gj(outnamecol)
        Get_pub_qdk(outqdcol)
        Get_Pub_dek(outdecol)
        ' Nodes are handled as in QdModeInsert, but the formula rows are copied as they are:
        ' codes, names and libraries are left alone, and only id, pid and parent_id change.
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            If Not CheckedAimCpt.GetItemChecked(i) Then Continue For
            outgjname = CheckedAimCpt.Items.Item(i)
            outgjid = OutGjCol.Item(outgjname)

            If outnamecol.Contains(outgjname) Then
                Dim AddForm As New rename
                AddForm.FCopy = Me
                AddForm.NStr = outgjname
                AddForm.col = outnamecol
                AddForm.ShowDialog()
                If isChangle = False Then Continue For
                '添加节点大样
                Insert_pub_cpt_gj(reName, curgjid)
            Else
                Insert_pub_cpt_gj(outgjname, curgjid)
            End If
            '添加计算式
            outrs = Nothing
            sql = "select * from pub_cpt_formula where pid=?"
            g_dbOut.SqlParameters.Clear()
            g_dbOut.SqlParameters.Add(outgjid)
            If Not g_dbOut.QueryInterfacePara(sql, outrs, "读取计算项目失败！") Then Exit Sub
            If outrs.Tables(0).Rows.Count = 0 Then Continue For
            ' The node's rows get a block of consecutive ids starting at baseid, in read order.
            ' This works only while nothing else inserts into pub_cpt_formula during the loop.
            Dim baseid As Integer = GetNextFormalid()
            Dim idmap As New System.Collections.Generic.Dictionary(Of String, Integer)
            For i1 As Integer = 0 To outrs.Tables(0).Rows.Count - 1
                ' Keys are the source ids as text. Example: baseid 50 and source ids 7, 9 and 12
                ' map to 50, 51 and 52.
                idmap(Convert.ToString(outrs.Tables(0).Rows(i1).Item(0))) = baseid + i1
            Next
            For i1 As Integer = 0 To outrs.Tables(0).Rows.Count - 1
                sql = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                ' Column positions 0 to 11 follow the source table; position 1, the source pid, is
                ' replaced by curgjid, and id and parent_id are given new ids in this project.
                g_db.SqlParameters.Add(baseid + i1) 'id
                g_db.SqlParameters.Add(curgjid) 'pid
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(2)) 'qd_no
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(3)) 'qd_name
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(4)) 'qd_dw
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(5)) 'result
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(6)) 'formula
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(7)) 'property
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(8)) 'is_cs
                Dim pkey As String = Convert.ToString(outrs.Tables(0).Rows(i1).Item(9))
                ' A parent_id that matches one of this node's source ids is translated, for
                ' example 9 becomes 51; any other value is copied unchanged.
                If idmap.ContainsKey(pkey) Then
                    g_db.SqlParameters.Add(idmap(pkey)) 'parent_id
                Else
                    g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(9)) 'parent_id
                End If
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(10)) 'parent_qd_no
                g_db.SqlParameters.Add(outrs.Tables(0).Rows(i1).Item(11)) 'orderid
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Fills col with the current project's node names as keys and their ids as values. A failed
    ''' query or an empty table leaves col empty, so no name counts as taken.
    ''' </summary>
    Private Sub Get_pub_Cpt_gj(ByRef col As Collection)
        '节点col
        Dim id As Integer, name As String
        col.Clear()
        Dim sql As String = "select id, name from pub_cpt_gj order by orderid"
        Dim ds As DataSet = Nothing
        If Not g_dbCur.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            id = ds.Tables(0).Rows(i).Item(0)
            name = ds.Tables(0).Rows(i).Item(1)
            col.Add(id, name)
        Next
    End Sub
    ''' <summary>
    ''' Keys the current pub_qdk rows by qd_no and keeps the name, unit and is_cs values that
    ''' QdModeInsert compares with the source 清单 rows.
    ''' </summary>
    Private Sub Get_pub_qdk(ByRef col As Collection)

        Dim qdData As QdDeData
        Dim sql As String = "select qd_no,qd_na,dw,is_cs from pub_qdk"
        Dim ds As DataSet = Nothing
        If Not g_dbCur.QueryInterfacePara(sql, ds, "查询清单表出错") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            qdData = New QdDeData
            qdData.qd_no = ds.Tables(0).Rows(i).Item(0)
            qdData.qd_na = ds.Tables(0).Rows(i).Item(1)
            qdData.dw = ds.Tables(0).Rows(i).Item(2)
            qdData.is_cs = ds.Tables(0).Rows(i).Item(3)
            col.Add(qdData, qdData.qd_no)

        Next
    End Sub

    ''' <summary>
    ''' Builds a two-level lookup from fx_no to a collection of that code's 定额 rows keyed by de_no.
    ''' Example: rows (A,d1), (A,d2) and (B,d1) give A with {d1, d2} and B with {d1}.
    ''' </summary>
    Private Sub Get_Pub_dek(ByRef col As Collection)
        col.Clear()
        Dim qdData As QdDeData
        Dim sql As String = "select fx_no,de_no,de_na,de_dw from pub_dek"
        Dim ds As DataSet = Nothing
        If Not g_dbCur.QueryInterfacePara(sql, ds, "查询清单表出错") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            qdData = New QdDeData
            qdData.parent_no = ds.Tables(0).Rows(i).Item(0)
            qdData.qd_no = ds.Tables(0).Rows(i).Item(1)
            qdData.qd_na = ds.Tables(0).Rows(i).Item(2)
            qdData.dw = ds.Tables(0).Rows(i).Item(3)
            If col.Contains(qdData.parent_no) Then
                Dim tmpcol As Collection
                tmpcol = col.Item(qdData.parent_no)
                tmpcol.Add(qdData, qdData.qd_no)
            Else
                Dim tmpcol1 As New Collection
                tmpcol1.Add(qdData, qdData.qd_no)
                col.Add(tmpcol1, qdData.parent_no)
            End If
        Next
    End Sub

#Region "节点大样"
    '插入节点大样，返回ID 
    Private Sub Insert_pub_cpt_gj(ByRef name As String, ByRef curid As Integer)
        ' The new id is handed back through curid, and the callers use it as pid for the node's
        ' formula rows; the orderid places the node after every existing one.
        curid = DBOperationClass.GetTableNextID("pub_cpt_gj")
        Dim orderid As Integer = GetPub_cpt_gjNextOrderid()
        Dim sql As String = "insert into pub_cpt_gj values(?,?,?)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(curid)
        g_dbCur.SqlParameters.Add(name)
        g_dbCur.SqlParameters.Add(orderid)
        If Not g_dbCur.ExecSQLPara(sql, True, "添加节点大样失败", CommandType.Text) Then
            Exit Sub
        End If
    End Sub

    Private Sub Insertpub_cpt_formula(ByVal id As Integer, ByVal pid As Integer, ByVal parentqdno As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal proname As String, ByVal parentid As String, ByVal orderid As Integer, ByVal is_cs As Integer)

        Dim sql As String = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id) 'id
        g_db.SqlParameters.Add(pid) 'pid
        g_db.SqlParameters.Add(no) 'qd_no
        g_db.SqlParameters.Add(na) 'qd_name
        g_db.SqlParameters.Add(dw) 'qd_dw
        g_db.SqlParameters.Add("") 'result
        g_db.SqlParameters.Add("") 'formula
        g_db.SqlParameters.Add(proname) 'property
        g_db.SqlParameters.Add(is_cs) 'is_cs
        g_db.SqlParameters.Add(parentid) 'parent_id清单分opt开才有的
        g_db.SqlParameters.Add(parentqdno) 'parent_qd_no
        g_db.SqlParameters.Add(orderid) 'orderid
        If Not g_db.ExecSQLPara(sql, True, "插入手工计算式表不成功！", CommandType.Text) Then
            Exit Sub
        End If
    End Sub

    '获取节点大样ID
    Private Function Get_pub_cpt_gj_id() As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(id) from pub_cpt_gj "
        g_dbCur.SqlParameters.Clear()
        g_dbCur.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function
    '获取节点大样排序号
    Private Function GetPub_cpt_gjNextOrderid() As Integer
        ' Returns max(orderid) + 1, or 1 when the table is empty and max returns DBNull.
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(orderid) from pub_cpt_gj "
        g_dbCur.SqlParameters.Clear()
        g_dbCur.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function


#End Region


#Region "清单"

    '插入公共清单库
    Private Sub Insertpub_qdk_QD(ByVal srcqdno As String, ByVal newqdno As String)
        ' Copies the source pub_qdk entry for srcqdno into this project under newqdno. Its pub_fb
        ' group is matched by name: the source group's name is looked up and reused when this
        ' project has a group with that name; otherwise a new group is added.
        Dim ds As DataSet = Nothing
        Dim sql As String = "select pid,qd_id,is_cs,zy_no,zy_na,fb_no,fb_na,qd_no,qd_na,dw,qd_sx from pub_qdk where qd_no=?"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then Exit Sub
        ' When the source has no entry, nothing is copied.
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim parentid As Integer = ds.Tables(0).Rows(0).Item("qd_id")
        Dim is_cs As Integer = ds.Tables(0).Rows(0).Item("is_cs")
        Dim zyno As String = ds.Tables(0).Rows(0).Item("zy_no")
        Dim zyna As String = ds.Tables(0).Rows(0).Item("zy_na")
        Dim fbno As String = ds.Tables(0).Rows(0).Item("fb_no")
        Dim fbna As String = ""
        ' fb_na and qd_sx may be DBNull in the source; they become empty strings.
        If Not Convert.IsDBNull(ds.Tables(0).Rows(0).Item("fb_na")) Then
            fbna = ds.Tables(0).Rows(0).Item("fb_na")
        End If
        Dim qdno As String = ds.Tables(0).Rows(0).Item("qd_no")
        Dim qdna As String = ds.Tables(0).Rows(0).Item("qd_na")
        Dim dw As String = ds.Tables(0).Rows(0).Item("dw")
        Dim sx As String = ""
        If Not Convert.IsDBNull(ds.Tables(0).Rows(0).Item("qd_sx")) Then
            sx = ds.Tables(0).Rows(0).Item("qd_sx")
        End If
        ' Only the code changes; every other field, qd_id included, is taken from the source
        ' entry.
        qdno = newqdno
        '在分部表查看是否存在，存在直接取ID  不存在先添加一条记录
        sql = "select name from pub_fb where id=? "
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(CInt(ds.Tables(0).Rows(0).Item("pid")))
        ' ds is reused: the lines below read the group name from this query's result before the
        ' next query replaces it.
        If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then
            Exit Sub
        End If
        Dim FBName As String = ds.Tables(0).Rows(0).Item("name")
        sql = "select id from pub_fb where name=? "
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(0).Item("name"))
        If Not g_dbCur.QueryInterfacePara(sql, ds, "") Then
            Exit Sub
        End If
        Dim fbid As Integer = 0
        If ds.Tables(0).Rows.Count = 0 Then
            fbid = DBOperationClass.GetTableNextID("pub_fb")
            Dim orderid As Integer = DBOperationClass.GetPub_fbNextOrderid()
            sql = "insert into pub_fb values(?,?,?)"
            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(fbid)
            g_dbCur.SqlParameters.Add(FBName)
            g_dbCur.SqlParameters.Add(orderid)
            g_dbCur.ExecSQLPara(sql, True, "新增自定义清单类型表不成功！", CommandType.Text)
        Else
            fbid = ds.Tables(0).Rows(0).Item("id")
        End If
        Dim orderid1 As Integer = 0
        ' orderid1 places the entry after the existing ones with the same group and is_cs value.
        orderid1 = GetPub_qdkNextOrderid(fbid, is_cs)
        '插清单的时候跟上一个orderid
        sql = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(fbid) 'pid
        g_dbCur.SqlParameters.Add(parentid) 'qd_id
        g_dbCur.SqlParameters.Add(is_cs)
        g_dbCur.SqlParameters.Add(zyno)
        g_dbCur.SqlParameters.Add(zyna)
        g_dbCur.SqlParameters.Add(fbno)
        g_dbCur.SqlParameters.Add(fbna)
        g_dbCur.SqlParameters.Add(qdno)
        g_dbCur.SqlParameters.Add(qdna)
        g_dbCur.SqlParameters.Add(dw)
        g_dbCur.SqlParameters.Add(sx)
        g_dbCur.SqlParameters.Add(orderid1)
        If Not g_dbCur.ExecSQLPara(sql, True, "", CommandType.Text) Then
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Copies every source pub_dek row under srcqdno into this project under newqdno, so a
    ''' renumbered 清单 code keeps its whole 定额 list. A failed insert stops the copy at that row.
    ''' </summary>
    Private Sub InsertPub_dek_QD(ByVal srcqdno As String, ByVal newqdno As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select * from pub_dek where fx_no=?"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(newqdno)
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("chapter_no"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("chapter"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("sector_no"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("sector"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("item_no"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("item"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("item_id"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("de_id"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("de_no"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("de_na"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("de_dw"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("de_sx"))
            g_dbCur.SqlParameters.Add(ds.Tables(0).Rows(i).Item("orderid"))
            If Not g_dbCur.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text) Then
                Exit Sub
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Returns max(orderid) + 1 within one group and is_cs value, or 1 when there are no such
    ''' entries.
    ''' </summary>
    Private Function GetPub_qdkNextOrderid(ByVal pid As Integer, ByVal iscs As Integer) As Integer

        Dim ds As DataSet = Nothing
        Dim sql As String = "select max(orderid) from pub_qdk " & _
                            " where pid=? and is_cs=?"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(pid)
        g_dbCur.SqlParameters.Add(iscs)
        g_dbCur.QueryInterfacePara(sql, ds, "查询公共清单库不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) = True Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function
#End Region


    ''' <summary>
    ''' Reads mode from the first prj_project row; returns -1 when the query fails or the table is
    ''' empty.
    ''' </summary>
    Private Function GetProInfoCaleMode(ByVal db As SqlDB.DbClass) As Integer
        Dim mode As Integer
        Dim ds As DataSet
        Dim sql As String = "select mode from prj_project"
        ds = New DataSet
        db.SqlParameters.Clear()
        If Not db.QueryInterfacePara(sql, ds, "查询当前工程算量模式出错！") Then Return -1
        If ds.Tables(0).Rows.Count = 0 Then Return -1
        mode = ds.Tables(0).Rows(0)(0)
        Return mode
    End Function

    Private Function GetPub_qdkqdnoByqdno_QD(ByVal srcqdno As String) As String
        Dim ds As DataSet = Nothing
        Dim sql As String = "select * from  pub_qdk where qd_no=?"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(srcqdno)
        If Not g_dbCur.QueryInterfacePara(sql, ds, "IsExistSameQDNo出错") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then
            Return srcqdno
        Else
            Return GetPub_qdkqdnoByqdno(srcqdno)
        End If
    End Function

    ''' <summary>
    ''' Finds the entry's qd_id in the source file, then asks GetPub_qdkNextqdno for a free code
    ''' based on the matching sys_qdk code in this project. Returns an empty string when the source
    ''' has no entry for qdno.
    ''' </summary>
    Private Function GetPub_qdkqdnoByqdno(ByVal qdno As String) As String
        Dim ds As DataSet = Nothing
        Dim sql As String = "select qd_id from pub_qdk where qd_no=?"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(qdno)
        If Not g_dbOut.QueryInterfacePara(sql, ds, "") Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        Return GetPub_qdkNextqdno(CInt(ds.Tables(0).Rows(0).Item("qd_id")))
    End Function


    ''' <summary>
    ''' Uses the sys_qdk code for qdid as the base and appends the next free three-digit suffix
    ''' among this project's pub_qdk codes that start with it. Example: base A1 with A1001 and A1002
    ''' present gives A1003; with none present it gives A1001.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal qdid As Integer) As String
        Dim no As String
        Dim sql As String = "select qd_no from sys_qdk where qd_id=?"
        Dim ds As DataSet = Nothing
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(qdid)
        g_dbCur.QueryInterfacePara(sql, ds, "查询系统清单库失败！")
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return ""
        Else
            no = ds.Tables(0).Rows(0)(0)
        End If
        ds = Nothing
        sql = "select qd_no from pub_qdk where qd_no like ?"
        g_dbCur.SqlParameters.Clear()
        ' The trailing % makes LIKE match every code that starts with the base.
        g_dbCur.SqlParameters.Add(no & "%")
        If Not g_dbCur.QueryInterfacePara(sql, ds, "查询公共清单库失败！") Then Return ""
        Dim strAL() As String = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then '没有子分部
            Return no & "001"
        Else
            ReDim strAL(0 To ds.Tables(0).Rows.Count - 1)
            Dim Suffix As String
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                strAL(i) = ds.Tables(0).Rows(i)(0)
            Next
            Suffix = GetsSuffix(no, strAL)
            Return no & Suffix
        End If
    End Function

    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String
        Dim ds As DataSet = Nothing
        Dim sql As String = "select qd_no from pub_qdk where qd_no like ?"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(pre & "%")
        If Not g_dbCur.QueryInterfacePara(sql, ds, "查询公共清单库失败！") Then Return ""
        Dim strAL() As String = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then '没有子分部
            Return pre & "001"
        Else
            ReDim strAL(0 To ds.Tables(0).Rows.Count - 1)
            Dim Suffix As String
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                strAL(i) = ds.Tables(0).Rows(i)(0)
            Next
            Suffix = GetsSuffix(pre, strAL)
            Return pre & Suffix
        End If
    End Function


    ''' <summary>
    ''' Counts only codes that are longer than pre, start with it and end in exactly three
    ''' characters that IsNumeric accepts. The result is their maximum plus 1, padded with zeros to
    ''' three digits. Example: pre A1 with A1, A1001, A1002 and A1X gives 2 + 1, so 003. No array or
    ''' no matching codes gives 001.
    ''' </summary>
    Private Function GetsSuffix(ByVal pre As String, ByVal Str() As String) As String
        Dim Suffix As Integer
        Dim tmpSuffix As Integer = 0
        Suffix = 0
        If Str Is Nothing Then
            Return "001"
        Else
            For i As Integer = 0 To Str.Length - 1
                If Str(i).Length > pre.Length Then  '开头
                    If Str(i).Substring(0, pre.Length) = pre Then
                        If IsNumeric(Str(i).Substring(pre.Length)) Then
                            If Str(i).Substring(pre.Length).Length = 3 Then
                                tmpSuffix = Str(i).Substring(pre.Length)
                                Suffix = Math.Max(tmpSuffix, Suffix)
                            End If
                        End If
                    End If
                End If
            Next
            ' From 100 up the number is returned without padding, so when 999 is present the
            ' result is 1000.
            Suffix = Suffix + 1
            If Suffix < 10 Then
                Return "00" & Suffix
            ElseIf Suffix < 100 Then
                Return "0" & Suffix
            Else
                Return Suffix
            End If
        End If
    End Function


#End Region

#Region "全选全不选"
    ''' <summary>
    ''' Unchecks every node; the import skips unchecked ones.
    ''' </summary>
    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Checks every node again, as Choise_Click does when it lists them.
    ''' </summary>
    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub
#End Region

#Region "是否存在该字符串(调rename窗体已经重命名了的编号）"
    ''' <summary>
    ''' Keys may be source 清单 codes or "parent code,code" pairs; True means the item was already
    ''' settled earlier in this import.
    ''' </summary>
    Private Function IsExistNoByCol(ByVal no As String) As Boolean
        If qdChanglecol Is Nothing Then Return False
        If qdChanglecol.Contains(no) Then Return True
        Return False
    End Function
#End Region
End Class
