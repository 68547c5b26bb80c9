' Copies checked pub_cpt_gj entries and their formula rows from an external database chosen by the
' user into the current working database. Choise_Click opens the source through g_dbOut and
' refuses a source whose Calc_mode differs from the target's. It then fills the checklist and
' OutGjCol with the source names and ids. Copy_Click picks DeModeInsert or QdModeInsert from
' CurModeFlag, then refreshes FForm and closes. QdModeInsert snapshots the target's pub_cpt_gj,
' pub_qdk and pub_dek tables, groups each item's source formula rows by Pro_gj, and copies any
' missing pub_qdk or pub_dek entries before writing formula rows. qdChanglecol carries
' source-to-target number mappings across all items of one run, so Choise_Click must run before
' Copy_Click.
Imports SqlDbOperating
Public Class FormulaCopy
    ''' <summary>
    ''' Set from the file dialog in Choise_Click; the same value is also stored in path and shown in
    ''' TextBox1.
    ''' </summary>
    Public OutPath As String = Nothing '<外部路径
    Private path As String '源文件路径
    ''' <summary>
    ''' Logged into the chosen file in Choise_Click; every read of source tables in this form goes
    ''' through this object.
    ''' </summary>
    Private g_dbOut As New SqlDB.DbClass '<外部数据库
    ''' <summary>
    ''' Captured from g_db when the form is built. The formula-row helpers below write through g_db
    ''' directly, while the pub_cpt_gj, pub_qdk, pub_dek and pub_fb writes use this field.
    ''' </summary>
    Private g_dbCur As SqlDB.DbClass = g_db  '<当前工作数据库
    ''' <summary>
    ''' Must be assigned by the caller before Copy is pressed, because Copy_Click calls
    ''' FForm.loadpub_cpt_gj() unconditionally at the end.
    ''' </summary>
    Public FForm As FormulaForm
    ''' <summary>
    ''' Filled by the rename dialog, which receives this form as FCopy; it is used as the target
    ''' name when the source name already exists.
    ''' </summary>
    Public reName As String
    ''' <summary>
    ''' Read right after the rename dialog closes. When it is False, the conflicting item is skipped
    ''' entirely.
    ''' </summary>
    Public isChangle As Boolean
    ''' <summary>
    ''' Target Calc_mode read in Choise_Click; -1 when the query fails or pub_prj_info is empty. A
    ''' value of 1 selects DeModeInsert, and every other value selects QdModeInsert.
    ''' </summary>
    Private CurModeFlag As Integer '<当前pub_Pro的模式flag
    ''' <summary>
    ''' Keys are source qd numbers, or parent_qd_no &amp; "_" &amp; qd_no for rows that are neither
    ''' qd nor de; values are the target numbers. Only Add and Contains are used on it, so mappings
    ''' accumulate for the whole lifetime of the form.
    ''' </summary>
    Private qdChanglecol As New Collection  '<当前钢筋应用库编号是否改变路径，用于源和目标库编号相同要改变的情况
    ''' <summary>
    ''' Maps each source pub_cpt_gj name to its id. Because the name is the key, two source rows
    ''' with the same name make Collection.Add throw while the list is being loaded.
    ''' </summary>
    Private OutGjCol As New Collection  '源工程id
    Private Sub Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Quit.Click
        Close()
    End Sub

    Private Sub Choise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Choise.Click
        Dim Dig As New OpenFileDialog  '实例化打开文件对话框
        Dim sg As Integer '返回选择号
        Dim id As Integer
        Dim tmpGJStr As String
        Dig.Filter = "源数据库 (*.mdb;*.DB)|*.mdb;*.DB"    '设置文件类型，注意：分隔符使用“|”，不是“┊”
        Dig.DefaultExt = "mdb;db"
        Dig.Title = "源数据库路径"
        ' A Cancel leaves OutPath, the list and the connection exactly as they were.
        sg = Dig.ShowDialog()
        If sg = DialogResult.Cancel Then Exit Sub '选择取消时，退出
        OutPath = Dig.FileName
        If OutPath Is Nothing Then
            MsgBox("请选择正确的路径")
        Else
            path = OutPath
            ' Opens the chosen source file; the mode check and list loading below depend on this
            ' login.
            g_dbOut.DbLogin(OutPath, "<DB_PASSWORD>")
            TextBox1.Text = path
        End If
        ' Both modes are read from the first pub_prj_info row. On a mismatch the method exits
        ' before the list is cleared, so a previously loaded list stays in place. For example,
        ' target 1 and source 2 show the message and keep the old items.
        CurModeFlag = GetProInfoCaleMode()
        Dim OutModeFlag As Integer = GetOutInfoCaleMode()
        If CurModeFlag <> OutModeFlag Then
            MsgBox("源工程模式与目标工程模式不同")
            Exit Sub
        End If
        ' Cleared together so that the list items and the OutGjCol keys always describe the same
        ' source.
        CheckedAimCpt.Items.Clear()
        OutGjCol.Clear()
        Dim tmpdsOut As DataSet = Nothing
        Dim tmpquerystr As String = "select * from pub_cpt_gj"

        ' A failed query exits silently and leaves the list empty.
        If Not g_dbOut.QueryInterfacePara(tmpquerystr, tmpdsOut) Then Exit Sub
        If tmpdsOut.Tables(0).Rows.Count = 0 Then
            MsgBox("源工程库为空")
            Exit Sub
        End If
        ' Column 0 is the id and column 1 the name. Each item is added already checked, and the
        ' displayed text doubles as the OutGjCol key, so Copy can recover the source id from the
        ' list text.
        For i As Integer = 0 To tmpdsOut.Tables(0).Rows.Count - 1
            id = tmpdsOut.Tables(0).Rows(i).Item(0)
            tmpGJStr = tmpdsOut.Tables(0).Rows(i).Item(1)
            CheckedAimCpt.Items.Add(tmpGJStr, True)
            OutGjCol.Add(id, tmpGJStr)
        Next
    End Sub

    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy.Click
        ' TextBox1 is filled only after a file has been chosen, so this stops Copy from running
        ' against an unopened source.
        If TextBox1.Text = "" Then
            MsgBox("数据库为空，请选择数据库")
            Exit Sub
        End If
        If CheckedAimCpt.CheckedItems.Count = 0 Then
            MsgBox("请选择要复制的工程")
            Exit Sub
        End If

        ' Any mode other than 1, including -1 from a failed read, takes the qd path.
        If CurModeFlag = 1 Then
            DeModeInsert()
        Else
            QdModeInsert()
        End If



        ' Runs even when the insert method returned early, so the owner list always shows whatever
        ' was written.
        FForm.loadpub_cpt_gj()
        Close()

    End Sub
    ''' <summary>
    ''' 清单模式插入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub QdModeInsert()
        Dim tmpStr As String
        Dim tmpgjcolCur As New Collection
        Dim tmpqdkcolCur As New Collection
        Dim tmpdekcolCur As New Collection

        Dim tmpformulaqdcol As New Collection
        Dim tmpformulaDecol As New Collection
        Dim tmpformuladeCScol As New Collection

        ' Target tables are read once here and not refreshed while inserting. Numbers copied
        ' during this run are therefore tracked through qdChanglecol rather than through these
        ' snapshots.
        Get_pub_Cpt_gj(tmpgjcolCur)
        Get_pub_qdk(tmpqdkcolCur)
        Get_Pub_dek(tmpdekcolCur)
        Dim tmpcollection As Collection
        Dim curid As Integer
        Dim tmpid As Integer
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            ' The three grouping collections hold the rows of one source item only, so they are
            ' reset for every list entry.
            tmpformulaqdcol.Clear()
            tmpformulaDecol.Clear()
            tmpformuladeCScol.Clear()
            If CheckedAimCpt.GetItemChecked(i) Then
                Dim gjname As String = CheckedAimCpt.Items(i)
                ' Looks up the source id by the displayed name; this id selects the source formula
                ' rows below.
                Dim gjid As Integer = OutGjCol(gjname)
                '工程名
                If tmpgjcolCur.Contains(gjname) Then
                    Dim tmpdlg As New rename
                    tmpdlg.FCopy = Me
                    tmpdlg.NStr = gjname
                    tmpdlg.col = tmpgjcolCur
                    tmpdlg.ShowDialog()
                    If Not isChangle Then Continue For
                    ' Insert_pub_cpt_gj returns the new target id through curid. Every formula row
                    ' of this item uses that id as its pid.
                    Call Insert_pub_cpt_gj(reName, curid)
                Else
                    Call Insert_pub_cpt_gj(gjname, curid)
                End If
                '工程公式库
                '先插入qd 在插入de
                Dim ds As DataSet = Nothing
                ' Joins through pub_prj_formula_info to take only formula rows assigned to this
                ' source item (relation_object pub_cpt_formula, assign_object_type cpt). Each @ is
                ' bound, in order, to SqlParameters.
                tmpStr = "select a.* from pub_cpt_formula a,pub_prj_formula_info b where a.id=b.formula_info_object_id and b.relation_object='pub_cpt_formula' and b.assign_object_type='cpt' and b.assign_object_id=@"
                g_dbOut.SqlParameters.Clear()
                g_dbOut.SqlParameters.Add(gjid)
                ' A failed query ends the whole method. Items handled earlier stay copied, and
                ' this item's pub_cpt_gj row has already been written.
                If Not g_dbOut.QueryInterfacePara(tmpStr, ds, "selectcptformula") Then Exit Sub
                If ds.Tables(0).Rows.Count <> 0 Then
                    Dim tmpsg As SGData
                    For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        tmpsg = New SGData
                        tmpsg.id = ds.Tables(0).Rows(j).Item("id")
                        tmpsg.pid = ds.Tables(0).Rows(j).Item("pid")
                        tmpsg.qd_no = ds.Tables(0).Rows(j).Item("qd_no")
                        tmpsg.qd_name = ds.Tables(0).Rows(j).Item("qd_name")
                        tmpsg.qd_dw = ds.Tables(0).Rows(j).Item("qd_dw")

                        tmpsg.Pro = ds.Tables(0).Rows(j).Item("Pro_gj")
                        tmpsg.result = ds.Tables(0).Rows(j).Item("result")
                        tmpsg.formula = ds.Tables(0).Rows(j).Item("formula")
                        tmpsg.is_cs = ds.Tables(0).Rows(j).Item("is_cs")
                        tmpsg.parent_id = ds.Tables(0).Rows(j).Item("parent_id")
                        tmpsg.parent_qd_no = ds.Tables(0).Rows(j).Item("parent_qd_no")
                        tmpsg.orderid = ds.Tables(0).Rows(j).Item("orderid")
                        '分组
                        If tmpsg.Pro = "qd" Then
                            tmpformulaqdcol.Add(tmpsg)
                        ElseIf tmpsg.Pro = "de" Then
                            If tmpformulaDecol.Contains(tmpsg.parent_id) Then
                                tmpcollection = tmpformulaDecol(tmpsg.parent_id)
                                tmpcollection.Add(tmpsg)
                            Else
                                tmpcollection = New Collection
                                tmpcollection.Add(tmpsg)
                                tmpformulaDecol.Add(tmpcollection, tmpsg.parent_id)
                            End If
                        Else
                            tmpformuladeCScol.Add(tmpsg)
                        End If

                    Next
                    Dim tmpsg2 As SGData
                    ' Collection indexes start at 1.
                    For j As Integer = 1 To tmpformulaqdcol.Count
                        tmpsg = tmpformulaqdcol(j)
                        ' First branch: this source number was already copied earlier in the run.
                        ' The mapped target number is reused, and the de children get it as their
                        ' parent_qd_no.
                        If IsExistNoByCol(tmpsg.qd_no) Then
                            Dim tmpqdno As String = qdChanglecol(tmpsg.qd_no)
                            tmpsg.qd_no = tmpqdno
                            ' tmpid returns the new qd row's id through ByRef; it becomes
                            ' parent_id for each de row inserted under it.
                            Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                            If tmpformulaDecol.Contains(tmpsg.id) Then
                                tmpcollection = tmpformulaDecol(tmpsg.id)
                                For l As Integer = 1 To tmpcollection.Count
                                    tmpsg2 = tmpcollection(l)
                                    tmpsg2.parent_qd_no = tmpqdno
                                    Call insert_pub_cpt_formula_de(tmpsg2, curid, tmpid)
                                Next
                            End If
                        Else
                            ' Second branch: the target already holds this number. It is reused
                            ' unchanged only if name, is_cs and unit all match. When there are de
                            ' children, the target pub_dek must also list every child under this
                            ' number with the same name and unit. Any mismatch falls through to
                            ' the copy block at the end.
                            If tmpqdkcolCur.Contains(tmpsg.qd_no) Then
                                Dim tmpqdkqd As QdDeData = tmpqdkcolCur(tmpsg.qd_no)
                                If tmpsg.qd_name = tmpqdkqd.qd_na And tmpsg.is_cs = tmpqdkqd.is_cs And tmpsg.qd_dw = tmpqdkqd.dw Then
                                    If tmpformulaDecol.Contains(tmpsg.id) Then
                                        If tmpdekcolCur.Contains(tmpsg.qd_no) Then '存在定额库
                                            Dim tmpdekCol As Collection = tmpdekcolCur(tmpsg.qd_no)
                                            Dim tmpdecol As Collection = tmpformulaDecol(tmpsg.id)
                                            Dim tmpbuoled As Boolean = True '默认可构建de
                                            ' Example: two de children where the target has the
                                            ' first but the second's unit differs. tmpbuoled
                                            ' becomes False, the loop stops, and the qd row is
                                            ' copied under a new number instead.
                                            For k As Integer = 1 To tmpdecol.Count
                                                tmpsg2 = tmpdecol(k)
                                                If tmpdekCol.Contains(tmpsg2.qd_no) Then
                                                    Dim tmpdeD As QdDeData = tmpdekCol(tmpsg2.qd_no)
                                                    If tmpsg2.qd_name = tmpdeD.qd_na And tmpsg2.qd_dw = tmpdeD.dw Then
                                                        Continue For
                                                    Else
                                                        tmpbuoled = False
                                                        Exit For
                                                    End If

                                                Else
                                                    tmpbuoled = False
                                                    Exit For
                                                End If
                                            Next
                                            If tmpbuoled Then
                                                Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                                                'tmpdecol为当前TMPSG.id
                                                For k As Integer = 1 To tmpdecol.Count
                                                    tmpsg2 = tmpdecol(k)
                                                    Call insert_pub_cpt_formula_de(tmpsg2, curid, tmpid)
                                                Next
                                                ' Continue For here and below skips the copy block,
                                                ' because the row was written against existing
                                                ' target entries.
                                                Continue For
                                            End If
                                        End If
                                    Else
                                        Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                                        Continue For
                                    End If
                                End If
                            End If
                            ' Copy block: a number that is taken in the target gets a fresh one
                            ' from GetPub_qdkqdnoByqdno; a free number is kept. The pub_qdk row
                            ' and all of its source pub_dek rows are then copied under that number
                            ' before the formula rows are written.
                            Dim qdnoStr As String
                            If tmpqdkcolCur.Contains(tmpsg.qd_no) Then
                                qdnoStr = GetPub_qdkqdnoByqdno(tmpsg.qd_no)
                            Else
                                qdnoStr = tmpsg.qd_no
                            End If
                            Insertpub_qdk_QD(tmpsg.qd_no, qdnoStr)
                            InsertPub_dek_QD(tmpsg.qd_no, qdnoStr)
                            ' Recorded after copying so that a later qd row with the same source
                            ' number takes the first branch. Because that branch catches every
                            ' mapped number, this Add runs at most once per source number.
                            qdChanglecol.Add(qdnoStr, tmpsg.qd_no)
                            tmpsg.qd_no = qdnoStr
                            Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                            If tmpformulaDecol.Contains(tmpsg.id) Then
                                tmpcollection = tmpformulaDecol(tmpsg.id)
                                For k As Integer = 1 To tmpcollection.Count
                                    tmpsg2 = tmpcollection(k)
                                    Call insert_pub_cpt_formula_de(tmpsg2, curid, tmpid)
                                Next
                            End If
                        End If
                    Next
                    ' Third group: rows that are neither qd nor de, identified by the pair of
                    ' parent_qd_no and qd_no. Once a pair has been handled, later occurrences only
                    ' insert the formula row.
                    For j As Integer = 1 To tmpformuladeCScol.Count
                        tmpsg = tmpformuladeCScol(j)
                        If IsExistNoByCol(tmpsg.parent_qd_no & "_" & tmpsg.qd_no) Then
                            Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                        Else
                            ' If the parent bill exists in the target, only the pub_dek pair is
                            ' copied, and only when the target does not already have it under that
                            ' parent. Numbers are kept as in the source.
                            If tmpqdkcolCur.Contains(tmpsg.parent_qd_no) Then '包含父清单
                                If tmpdekcolCur.Contains(tmpsg.parent_qd_no) Then
                                    Dim tmpdeCol As Collection = tmpdekcolCur(tmpsg.parent_qd_no)
                                    If tmpdeCol.Contains(tmpsg.qd_no) Then
                                        Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                                    Else
                                        ' Copies the single source pub_dek row for this pair under
                                        ' the unchanged parent number.
                                        InsertPub_dek_CS(tmpsg.parent_qd_no, tmpsg.qd_no, tmpsg.parent_qd_no)
                                        Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                                    End If
                                Else
                                    Call InsertPub_dek_CS(tmpsg.parent_qd_no, tmpsg.qd_no, tmpsg.parent_qd_no)
                                    Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)

                                End If
                            Else '不包含父项
                                ' The parent bill is missing in the target, so it is copied once under
                                ' its source number before its quota entry. The quota entry refers
                                ' to that bill through parent_no.
                                If Not IsExistNoByCol(tmpsg.parent_qd_no) Then
                                    Call Insertpub_qdk_QD(tmpsg.parent_qd_no, tmpsg.parent_qd_no)
                                    qdChanglecol.Add(tmpsg.parent_qd_no, tmpsg.parent_qd_no)
                                End If
                                Call InsertPub_dek_CS(tmpsg.parent_qd_no, tmpsg.qd_no, tmpsg.parent_qd_no)
                                Call insert_pub_cpt_formula_qd(tmpsg, curid, tmpid)
                            End If
                            ' Only the presence of the composite key matters to IsExistNoByCol;
                            ' the stored value is not read anywhere.
                            qdChanglecol.Add(tmpsg.qd_no, tmpsg.parent_qd_no & "_" & tmpsg.qd_no)
                        End If
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 插入定额词库
    ''' </summary>
    ''' <param name="srcqdno">原清单</param>
    ''' <param name="srcdeno">原定额</param>
    ''' <param name="newqdno">目标清单</param>
    ''' <remarks></remarks>
    Private Sub InsertPub_dek_CS(ByVal srcqdno As String, ByVal srcdeno As String, ByVal newqdno As String)
        ' Only the first source row matching the (parent_no, qd_no) pair is copied. If there is
        ' none, nothing is written. The new row is filed under newqdno, and every other column is
        ' taken from the source row.
        Dim tmpDs As DataSet = Nothing
        Dim querystr As String = "select * from  pub_dek where parent_no=@ and qd_no=@"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        g_dbOut.SqlParameters.Add(srcdeno)

        If Not g_dbOut.QueryInterfacePara(querystr, tmpDs) Then Exit Sub
        If tmpDs.Tables(0).Rows.Count = 0 Then Exit Sub
        querystr = "insert into pub_dek(parent_no,qd_no,qd_na,dw,is_dorletor,sl_sl,sl_rgf_jtrgf,sl_rgf_zybrgf,sl_clf,sl_jxf,sl_glf,sl_qtf,sl_zgf,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@,@,@)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(newqdno)
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("qd_no"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("qd_na"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("dw"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("is_dorletor"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_sl"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_rgf_jtrgf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_rgf_zybrgf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_clf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_jxf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_glf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_qtf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("sl_zgf"))
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("orderid"))
        If g_dbCur.ExecSQLPara(querystr, True, "insertpubdek") Then
            tmpDs.Dispose()
            tmpDs = Nothing
        End If

    End Sub


    ''' <summary>
    ''' 插入公式库中的qd
    ''' </summary>
    ''' <param name="sg">sg</param>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub insert_pub_cpt_formula_qd(ByVal sg As SGData, ByVal pid As Integer, ByRef id As Integer)
        ' New id is one past the current maximum in the target pub_cpt_formula, or 1 when the
        ' table is empty. For example, a maximum of 40 gives 41. The id is returned to the caller
        ' so that de rows can point at this row.
        id = GetNextFormalid()
        ' The order is one past the highest orderid among rows other than de rows under this pid,
        ' or 1 if there are none.
        Dim cur_id As Integer = GetNextFormal_orderid(pid)
        Dim tmpquerystr As String = "insert into pub_cpt_formula(id,pid,qd_no,qd_name,qd_dw,result,formula,Pro_gj,is_cs,parent_id,parent_qd_no,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(sg.qd_no)
        g_db.SqlParameters.Add(sg.qd_name)
        g_db.SqlParameters.Add(sg.qd_dw)
        g_db.SqlParameters.Add(sg.result)
        g_db.SqlParameters.Add(sg.formula)
        g_db.SqlParameters.Add(sg.Pro)
        g_db.SqlParameters.Add(sg.is_cs)
        ' The row's own id is stored as its parent_id. The de rows written by
        ' insert_pub_cpt_formula_de carry the same value in parent_id, and that shared value ties
        ' children to their qd row.
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(sg.parent_qd_no)
        g_db.SqlParameters.Add(cur_id)
        g_db.ExecSQLPara(tmpquerystr, True, "insertcptformula")
    End Sub
    ''' <summary>
    ''' Writes a de row linked to its qd row through the given parent_id. Unlike the qd insert, it
    ''' keeps the source orderid instead of computing a new one.
    ''' </summary>
    Private Sub insert_pub_cpt_formula_de(ByVal sg As SGData, ByVal pid As Integer, ByVal parent_id As Integer)
        Dim id As Integer
        id = GetNextFormalid()
        Dim tmpquerystr As String = "insert into pub_cpt_formula(id,pid,qd_no,qd_name,qd_dw,result,formula,Pro_gj,is_cs,parent_id,parent_qd_no,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(sg.qd_no)
        g_db.SqlParameters.Add(sg.qd_name)
        g_db.SqlParameters.Add(sg.qd_dw)
        g_db.SqlParameters.Add(sg.result)
        g_db.SqlParameters.Add(sg.formula)
        g_db.SqlParameters.Add(sg.Pro)
        g_db.SqlParameters.Add(sg.is_cs)
        g_db.SqlParameters.Add(parent_id)
        g_db.SqlParameters.Add(sg.parent_qd_no)
        g_db.SqlParameters.Add(sg.orderid)
        g_db.ExecSQLPara(tmpquerystr, True, "insertcptformula")
    End Sub
    ''' <summary>
    ''' 获得最大id
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextFormalid() As Integer
        ' Both a missing dataset and a NULL maximum from an empty table give 1. The Boolean result
        ' of the query is not checked; the dataset checks stand in for it.
        Dim tmpds As DataSet = Nothing
        Dim querystr As String = "select max(id) from pub_cpt_formula"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(querystr, tmpds, "getnextformulaid")
        If tmpds Is Nothing OrElse tmpds.Tables Is Nothing OrElse tmpds.Tables(0).Rows.Count = 0 Then
            Return 1
        ElseIf Convert.IsDBNull(tmpds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(tmpds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function

    ''' <summary>
    ''' Because curid is freshly created for each copied item, its first qd row gets order 1, the
    ''' next gets 2, and so on.
    ''' </summary>
    Private Function GetNextFormal_orderid(ByVal pid As Integer) As Integer
        Dim tmpds As DataSet = Nothing
        Dim querystr As String = "select max(orderid) from pub_cpt_formula where Pro_gj<>'de' and  pid=@"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(querystr, tmpds, "getnextformulaid")
        If tmpds Is Nothing OrElse tmpds.Tables Is Nothing OrElse tmpds.Tables(0).Rows.Count = 0 Then
            Return 1
        ElseIf Convert.IsDBNull(tmpds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(tmpds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function
    ''' <summary>
    ''' Returns one past the highest orderid among de rows whose parent_id equals the argument, or 1
    ''' when there are none.
    ''' </summary>
    Private Function GetNextFormalDE_orderid(ByVal pid As Integer) As Integer
        Dim tmpds As DataSet = Nothing
        Dim querystr As String = "select max(orderid) from pub_cpt_formula where Pro_gj='de' and  parent_id=@"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(querystr, tmpds, "getnextformulaid")
        If tmpds Is Nothing OrElse tmpds.Tables Is Nothing OrElse tmpds.Tables(0).Rows.Count = 0 Then
            Return 1
        ElseIf Convert.IsDBNull(tmpds.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            Return CInt(tmpds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function
    ''' <summary>
    ''' 定额模式
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeModeInsert()
        ' In this mode only pub_cpt_gj rows are written, using the same rename handling as
        ' QdModeInsert.
        Dim tmpquerystr As String
        Dim tmpgjcolCur As New Collection
        Dim tmpqdkcolCur As New Collection
        Dim tmpdekcolCur As New Collection

        Get_pub_Cpt_gj(tmpgjcolCur)
        Get_pub_qdk(tmpqdkcolCur)
        Get_Pub_dek(tmpdekcolCur)
        Dim curid As Integer
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1

            If CheckedAimCpt.GetItemChecked(i) Then
                Dim gjname As String = CheckedAimCpt.Items(i)
                Dim gjid As Integer = OutGjCol(gjname)
                '工程名
                If tmpgjcolCur.Contains(gjname) Then
                    Dim tmpdlg As New rename
                    tmpdlg.FCopy = Me
                    tmpdlg.NStr = gjname
                    tmpdlg.col = tmpgjcolCur
                    tmpdlg.ShowDialog()
                    If Not isChangle Then Continue For
                    Call Insert_pub_cpt_gj(reName, curid)
                Else
                    Call Insert_pub_cpt_gj(gjname, curid)
                End If

                '工程公式库
                '先插入qd 在插入de
                Dim ds As DataSet = Nothing
                tmpquerystr = "select a.* from pub_cpt_formula a,pub_prj_formula_info b where a.id=b.formula_info_object_id and b.relation_object='pub_cpt_formula' and b.assign_object_type='cpt' and b.assign_object_id=@"
                g_dbOut.SqlParameters.Clear()
                g_dbOut.SqlParameters.Add(gjid)
                ' A failed formula query, or an item with no formula rows, ends the loop with Exit
                ' For, so later checked items are not inserted.
                If Not g_dbOut.QueryInterfacePara(tmpquerystr, ds, "selectcptformula") Then Exit For
                If ds.Tables(0).Rows.Count = 0 Then
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取目标工程库cptgj的col
    ''' </summary>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub Get_pub_Cpt_gj(ByRef col As Collection)
        ' Cleared first and keyed by name (column 1) with the id (column 0) as value. Duplicate
        ' target names would make Add throw.
        col.Clear()
        Dim tmpdsCur As DataSet = Nothing
        Dim tmpquerystrCur As String = "select * from pub_cpt_gj"

        If Not g_dbCur.QueryInterfacePara(tmpquerystrCur, tmpdsCur) Then Exit Sub
        If tmpdsCur Is Nothing OrElse tmpdsCur.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i As Integer = 0 To tmpdsCur.Tables(0).Rows.Count - 1
            col.Add(CInt(tmpdsCur.Tables(0).Rows(i).Item(0)), CStr(tmpdsCur.Tables(0).Rows(i).Item(1)))
        Next
    End Sub
    ''' <summary>
    ''' 获取目标pub_qdk
    ''' </summary>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub Get_pub_qdk(ByRef col As Collection)
        ' Keyed by qd_no, with values read by column position 0 to 3. Unlike the other two loaders
        ' it does not clear col, so callers pass a new Collection.
        Dim tmpquerystrCur As String = "select * from pub_qdk"
        Dim dsCur As DataSet = Nothing
        If Not g_dbCur.QueryInterfacePara(tmpquerystrCur, dsCur, "getcurpubqdk") Then Exit Sub
        If dsCur Is Nothing OrElse dsCur.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To dsCur.Tables(0).Rows.Count - 1
            Dim qdnk As New QdDeData
            qdnk.qd_no = dsCur.Tables(0).Rows(i).Item(0)
            qdnk.qd_na = dsCur.Tables(0).Rows(i).Item(1)
            qdnk.dw = dsCur.Tables(0).Rows(i).Item(2)
            qdnk.is_cs = dsCur.Tables(0).Rows(i).Item(3)
            col.Add(qdnk, qdnk.qd_no)
        Next
    End Sub

    ''' <summary>
    ''' Builds a two-level lookup: parent_no maps to a Collection of QdDeData keyed by qd_no. For
    ''' example, rows (A,1), (A,2), (B,1) give col("A") holding 1 and 2, and col("B") holding 1.
    ''' </summary>
    Private Sub Get_Pub_dek(ByRef col As Collection)
        col.Clear()
        Dim tmpquerystrCur As String = "select * from pub_dek"
        Dim dsCur As DataSet = Nothing
        If Not g_dbCur.QueryInterfacePara(tmpquerystrCur, dsCur, "getcurpubqdk") Then Exit Sub
        If dsCur Is Nothing OrElse dsCur.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To dsCur.Tables(0).Rows.Count - 1
            Dim qdnk As New QdDeData
            qdnk.parent_no = dsCur.Tables(0).Rows(i).Item(0)
            qdnk.qd_no = dsCur.Tables(0).Rows(i).Item(1)
            qdnk.qd_na = dsCur.Tables(0).Rows(i).Item(2)
            qdnk.dw = dsCur.Tables(0).Rows(i).Item(3)
            Dim tmpcol As Collection
            If col.Contains(qdnk.parent_no) Then
                tmpcol = col(qdnk.parent_no)
                tmpcol.Add(qdnk, qdnk.qd_no)
            Else
                tmpcol = New Collection
                tmpcol.Add(qdnk, qdnk.qd_no)
                col.Add(tmpcol, qdnk.parent_no)
            End If
        Next
    End Sub


    ''' <summary>
    ''' 插入pub_cpt_gj
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Insert_pub_cpt_gj(ByRef name As String, ByRef curid As Integer)
        ' curid is returned through ByRef and becomes the pid of every formula row of this item.
        ' The order is one past the current maximum orderid in the target pub_cpt_gj.
        curid = DBOperationClass.GetTableNextID("pub_cpt_gj")
        Dim order As Integer = GetPub_cpt_gjNextOrderid()
        Dim tmpStr As String = "insert into pub_cpt_gj(id,name,orderid) values(@,@,@)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(curid)
        g_dbCur.SqlParameters.Add(name)
        g_dbCur.SqlParameters.Add(order)
        g_dbCur.ExecSQLPara(tmpStr, True, "insertcptgj")
    End Sub

    ''' <summary>
    ''' Writes a formula row with a caller-supplied id and order, and empty strings for result and
    ''' formula.
    ''' </summary>
    Private Sub Insertpub_cpt_formula(ByVal id As Integer, ByVal pid As Integer, ByVal parentqdno As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal proname As String, ByVal parentid As String, ByVal orderid As Integer, ByVal is_cs As Integer)
        Dim tmpquerystr As String = "insert into pub_cpt_formula(id,pid,qd_no,qd_name,qd_dw,result,formula,Pro_gj,is_cs,parent_id,parent_qd_no,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(na)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(proname)
        g_db.SqlParameters.Add(is_cs)
        g_db.SqlParameters.Add(parentid)
        g_db.SqlParameters.Add(parentqdno)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(tmpquerystr, True, "insertcptformula")
    End Sub

    ''' <summary>
    ''' One past the highest id in the target pub_cpt_gj, or 1 when the table is empty.
    ''' </summary>
    Private Function Get_pub_cpt_gj_id() As Integer
        Dim tmpdata As DataSet = Nothing
        Dim tmpquerystr As String = "select max(id) from pub_cpt_gj"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.QueryInterfacePara(tmpquerystr, tmpdata, "getcptgjmax")
        If Convert.IsDBNull(tmpdata.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(tmpdata.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' One past the highest orderid in the target pub_cpt_gj, or 1 when the table is empty.
    ''' </summary>
    Private Function GetPub_cpt_gjNextOrderid() As Integer
        Dim tmpdata As DataSet = Nothing
        Dim tmpquerystr As String = "select max(orderid) from pub_cpt_gj"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.QueryInterfacePara(tmpquerystr, tmpdata, "getcptgjmax")
        If Convert.IsDBNull(tmpdata.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(tmpdata.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' 插入pub_qdk
    ''' </summary>
    ''' <param name="srcqdno"></param>
    ''' <param name="newqdno"></param>
    ''' <remarks></remarks>
    Private Sub Insertpub_qdk_QD(ByVal srcqdno As String, ByVal newqdno As String)
        ' Reads the source pub_qdk row. When it is missing, nothing is copied and the later
        ' pub_dek copy still runs.
        Dim tmpDs As DataSet = Nothing
        Dim querystr As String = "select * from pub_qdk where qd_no=@"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        If Not g_dbOut.QueryInterfacePara(querystr, tmpDs) Then Exit Sub
        If tmpDs.Tables(0).Rows.Count = 0 Then Exit Sub
        ' All source fields are taken into locals now because tmpDs is reused for the pub_fb
        ' queries below. A DBNull memo or qdtype becomes an empty string.
        Dim srcfbid As Integer = tmpDs.Tables(0).Rows(0).Item("fb_id")
        Dim iscs As Integer = tmpDs.Tables(0).Rows(0).Item("is_cs")
        Dim qdname As String = tmpDs.Tables(0).Rows(0).Item("qd_na")
        Dim qddw As String = tmpDs.Tables(0).Rows(0).Item("dw")
        Dim sl As String = tmpDs.Tables(0).Rows(0).Item("sl")
        Dim memo As String = ""
        If Not Convert.IsDBNull(tmpDs.Tables(0).Rows(0).Item("memo")) Then
            memo = tmpDs.Tables(0).Rows(0).Item("memo")
        End If
        Dim qdno As String = tmpDs.Tables(0).Rows(0).Item("qd_no")
        Dim pro As String = tmpDs.Tables(0).Rows(0).Item("pro")
        Dim parentno As String = tmpDs.Tables(0).Rows(0).Item("parent_no")
        Dim qdtype As String = ""
        If Not Convert.IsDBNull(tmpDs.Tables(0).Rows(0).Item("qdtype")) Then qdtype = tmpDs.Tables(0).Rows(0).Item("qdtype")
        qdno = newqdno

        '3、插入pub_fb
        ''根据源pub_fb得fbid
        querystr = "select * from pub_fb where id=@"
        g_dbOut.SqlParameters.Clear()
        ' The pid argument is read from the pub_qdk row before this query replaces tmpDs with the
        ' source pub_fb row.
        g_dbOut.SqlParameters.Add(CInt(tmpDs.Tables(0).Rows(0).Item("pid")))
        If Not g_dbOut.QueryInterfacePara(querystr, tmpDs) Then Exit Sub
        ''目标库中查找是否存在
        Dim fbname As String = tmpDs.Tables(0).Rows(0).Item("name")
        querystr = "select * from pub_fb where name=@"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(tmpDs.Tables(0).Rows(0).Item("name"))
        ' The target pub_fb is matched by name. When it is absent, a new one is created with the
        ' next id and order; otherwise its id is reused.
        If Not g_dbCur.QueryInterfacePara(querystr, tmpDs) Then Exit Sub
        Dim fbid As Integer = 0
        If tmpDs.Tables(0).Rows.Count = 0 Then
            fbid = DBOperationClass.GetTableNextID("pub_fb")
            Dim tmporder As Integer = DBOperationClass.GetPub_fbNextOrderid()
            querystr = "insert into pub_fb(id,name,orderid) values(@,@,@)"
            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(fbid)
            g_dbCur.SqlParameters.Add(fbname)
            g_dbCur.SqlParameters.Add(tmporder)
            g_dbCur.ExecSQLPara(querystr, True, "insertpubfb")
        Else
            fbid = tmpDs.Tables(0).Rows(0).Item("id")
        End If
        '5、获取pub_qdk_nextorerid
        Dim orderid2 As Integer = 0
        ' The order is computed within the target fb and is_cs group: one past its maximum, or 1
        ' when the group is empty.
        orderid2 = GetPub_qdkNextOrderid(fbid, iscs)
        ''插入pub_qdk_qd
        querystr = "insert into pub_qdk(pid,fb_id,iscs,qd_na,dw,sl,memo,qd_no,Pro,parent_no,qdtype,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@)"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(fbid)   'PID
        g_dbCur.SqlParameters.Add(srcfbid)
        g_dbCur.SqlParameters.Add(iscs)
        g_dbCur.SqlParameters.Add(qdname)
        g_dbCur.SqlParameters.Add(qddw)
        g_dbCur.SqlParameters.Add(sl)
        g_dbCur.SqlParameters.Add(memo)
        g_dbCur.SqlParameters.Add(qdno)
        g_dbCur.SqlParameters.Add(pro)
        g_dbCur.SqlParameters.Add(parentno)
        g_dbCur.SqlParameters.Add(qdtype)
        g_dbCur.SqlParameters.Add(orderid2)
        g_dbCur.ExecSQLPara(querystr, True, "")
    End Sub

    ''' <summary>
    ''' Copies every source pub_dek row under srcqdno to the target under newqdno. Child numbers and
    ''' orderid stay as in the source, and the loop stops at the first insert that fails.
    ''' </summary>
    Private Sub InsertPub_dek_QD(ByVal srcqdno As String, ByVal newqdno As String)
        Dim tmpdata As DataSet = Nothing
        Dim querystr As String = "select * from pub_dek where PARENT_NO=@"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(srcqdno)
        If Not g_dbOut.QueryInterfacePara(querystr, tmpdata) Then Exit Sub
        If tmpdata.Tables(0).Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To tmpdata.Tables(0).Rows.Count - 1
            querystr = "insert into pub_dek(parent_no,qd_no,qd_na,dw,is_dorletor,sl_sl,sl_rgf_jtrgf,sl_rgf_zybrgf,sl_clf,sl_jxf,sl_glf,sl_qtf,sl_zgf,orderid) values(@,@,@,@,@,@,@,@,@,@,@,@,@,@)"
            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(newqdno)
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("qd_no"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("qd_na"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("dw"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("is_dorletor"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_sl"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_rgf_jtrgf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_rgf_zybrgf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_clf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_jxf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_glf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_qtf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("sl_zgf"))
            g_dbCur.SqlParameters.Add(tmpdata.Tables(0).Rows(i).Item("orderid"))
            If Not g_dbCur.ExecSQLPara(querystr, True, "insertpubdek") Then Exit Sub
        Next
        tmpdata.Dispose()
        tmpdata = Nothing
    End Sub

    ''' <summary>
    ''' Returns one past the highest orderid among target pub_qdk rows with this pid and iscs, or 1
    ''' when there are none.
    ''' </summary>
    Private Function GetPub_qdkNextOrderid(ByVal pid As Integer, ByVal iscs As Integer) As Integer
        Dim tmpdata As DataSet = Nothing
        Dim tmpquerystr As String = "select max(orderid) from pub_qdk where pid=@ and iscs=@"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(pid)
        g_dbCur.SqlParameters.Add(iscs)
        g_dbCur.QueryInterfacePara(tmpquerystr, tmpdata, "getcurqdkmaxorder")
        If Convert.IsDBNull(tmpdata.Tables(0).Rows(0).Item(0)) Then Return 1
        Return CInt(tmpdata.Tables(0).Rows(0).Item(0)) + 1
    End Function
    ''' <summary>
    ''' 获得工程模式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetProInfoCaleMode() As Integer
        ' Returns Calc_mode from the first target pub_prj_info row, or -1 when the query fails or
        ' the table is empty.
        Dim tmpSqlStr As String = "select Calc_mode from pub_prj_info"
        Dim tmpds As New DataSet
        g_dbCur.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(tmpSqlStr, tmpds, "Cal_mode") Then Return -1
        If tmpds.Tables(0).Rows.Count = 0 Then Return -1
        Return tmpds.Tables(0).Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' 获取外库的模式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOutInfoCaleMode() As Integer
        ' Same lookup as GetProInfoCaleMode, made against the source database for the mode
        ' comparison in Choise_Click.
        Dim tmpSqlStr As String = "select Calc_mode from pub_prj_info"
        Dim tmpds As New DataSet
        g_dbOut.SqlParameters.Clear()
        If Not g_dbOut.QueryInterfacePara(tmpSqlStr, tmpds, "Cal_mode") Then Return -1
        If tmpds.Tables(0).Rows.Count = 0 Then Return -1
        Return tmpds.Tables(0).Rows(0).Item(0)
    End Function
    ''' <summary>
    ''' 获取目标pub_qdk中的编号 如果存在qdno(order_no)对应的编号则返回，如果不存在，则获取下一个编号
    ''' </summary>
    ''' <param name="srcqdno">原qdno</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPub_qdkqdnoByqdno_QD(ByVal srcqdno As String) As String
        ' Returns srcqdno itself when the target does not use it; otherwise it returns a new
        ' number. Returns "" when the target query fails.
        Dim tmpDs As DataSet = Nothing
        Dim querystr As String = "select * from pub_qdk where qd_no=@"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(srcqdno)
        If Not g_dbCur.QueryInterfacePara(querystr, tmpDs, "selectpub_qdkbyqdnoOrorderno") Then Return ""
        If tmpDs.Tables(0).Rows.Count = 0 Then Return srcqdno
        Return GetPub_qdkqdnoByqdno(srcqdno)
    End Function

    ''' <summary>
    ''' 获取目标pub_qdk中的编号 如果qdno不存在对应的编号，获取下一个编号
    ''' </summary>
    ''' <param name="qdno">原qdno</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPub_qdkqdnoByqdno(ByVal qdno As String) As String
        ' Finds the source pub_qdk row and passes its fb_id to the Integer overload of
        ' GetPub_qdkNextqdno. Returns "" when the query fails or the row is missing.
        Dim tmpDs As DataSet = Nothing
        Dim querystr As String = "select * from pub_qdk where qd_no=@"
        g_dbOut.SqlParameters.Clear()
        g_dbOut.SqlParameters.Add(qdno)
        If Not g_dbOut.QueryInterfacePara(querystr, tmpDs) Then Return ""
        If tmpDs.Tables(0).Rows.Count = 0 Then Return ""
        Return GetPub_qdkNextqdno(CInt(tmpDs.Tables(0).Rows(0).Item("fb_id")))
    End Function

    Private Function GetPub_qdkNextqdno(ByVal qdid As Integer) As String
        Dim tmpDs As DataSet = Nothing
        ' The prefix is the Pro value of the target pub_prj_info row whose row_id equals the
        ' argument. Without such a row the result is "".
        Dim querystr As String = "select Pro from pub_prj_info where row_id=@"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(qdid)
        g_dbCur.QueryInterfacePara(querystr, tmpDs, "getCurPro")
        If tmpDs Is Nothing OrElse tmpDs.Tables Is Nothing OrElse tmpDs.Tables(0).Rows.Count = 0 Then Return ""
        Dim pre As String = tmpDs.Tables(0).Rows(0).Item(0)
        tmpDs = Nothing
        querystr = "select QD_NO from PUB_QDK where qd_no like @"
        g_dbCur.SqlParameters.Clear()
        ' Each _ in LIKE matches exactly one character, so only existing numbers made of the
        ' prefix plus three characters are read.
        g_dbCur.SqlParameters.Add(pre & "___")
        If Not g_dbCur.QueryInterfacePara(querystr, tmpDs, "getsubqdno") Then Return ""
        Dim tmparray() As String = Nothing
        If tmpDs Is Nothing OrElse tmpDs.Tables Is Nothing OrElse tmpDs.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        Else
            ReDim tmparray(tmpDs.Tables(0).Rows.Count - 1)
            For i As Integer = 0 To tmpDs.Tables(0).Rows.Count - 1
                tmparray(i) = tmpDs.Tables(0).Rows(i).Item(0)
            Next
            Dim tmpint As String = GetsSuffix(pre, tmparray)
            Return pre & tmpint

        End If

    End Function

    ''' <summary>
    ''' Same numbering as the Integer overload, but with the prefix given directly.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String
        Dim tmpDs As DataSet = Nothing
        Dim querystr As String = "select QD_NO from PUB_QDK where qd_no like @"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(pre & "___")
        If Not g_dbCur.QueryInterfacePara(querystr, tmpDs, "getsubqdno") Then Return ""
        Dim tmparray() As String = Nothing
        If tmpDs Is Nothing OrElse tmpDs.Tables Is Nothing OrElse tmpDs.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        Else
            ReDim tmparray(tmpDs.Tables(0).Rows.Count - 1)
            For i As Integer = 0 To tmpDs.Tables(0).Rows.Count - 1
                tmparray(i) = tmpDs.Tables(0).Rows(i).Item(0)
            Next
            Dim tmpint As String = GetsSuffix(pre, tmparray)
            Return pre & tmpint

        End If
    End Function
    ''' <summary>
    ''' 获取后缀
    ''' </summary>
    ''' <param name="pre"></param>
    ''' <param name="Str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetsSuffix(ByVal pre As String, ByVal Str() As String) As String
        ' Takes the largest numeric three-character suffix that follows pre, adds 1, and pads the
        ' result to three digits. For example, suffixes 009, 041 and 0A1 ignore 0A1 and give 42,
        ' returned as "042". After 999 the result has four digits.
        Dim tmpSuffix As Integer = 0
        Dim tmpMax As Integer = 0
        If Str Is Nothing Then Return "001"
        For i As Integer = 0 To Str.Length - 1
            If Str(i).Length > pre.Length Then
                If Str(i).Substring(0, pre.Length) = pre Then
                    If IsNumeric(Str(i).Substring(pre.Length)) Then
                        If Str(i).Substring(pre.Length).Length = 3 Then
                            tmpSuffix = Str(i).Substring(pre.Length)
                            tmpMax = Math.Max(tmpSuffix, tmpMax)
                        End If
                    End If
                End If
            End If
        Next
        tmpMax = tmpMax + 1
        If tmpMax < 10 Then
            Return "00" & tmpMax
        ElseIf tmpMax < 100 Then
            Return "0" & tmpMax
        Else
            Return tmpMax
        End If
    End Function
    ''' <summary>
    ''' Tests whether a source number or composite key already has a mapping in this run.
    ''' </summary>
    Private Function IsExistNoByCol(ByVal no As String) As Boolean
        If qdChanglecol Is Nothing Then Return False
        If qdChanglecol.Contains(no) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Checks every source item; Copy reads only the checked ones.
    ''' </summary>
    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every source item, so Copy then stops at its empty-selection guard.
    ''' </summary>
    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub
End Class
