' Handles editing of a template's bill-item grid (gvAccount) and its feature grid (gvXmtz), and
' adds bill items or quota items into the template. Grid events validate the required cells, pick
' a persistence path by the edited column, and reload the detail list through
' Loadsys_zdy_template_detail(-1). The two Add methods copy a library record, resolve its unit
' (possibly through UniteDlg, which returns its choice in the shared field Unite_dw), create a new
' code and insert the template detail rows. All database work goes through g_db, whose shared
' SqlParameters list is cleared and refilled in positional "?" order before each statement. The
' tableKey, tableKey1, TableNameKey and TableNameKey_JZ suffixes select the physical table names.
Imports System.Windows.Forms
Imports System.Xml
Imports DevExpress.XtraEditors
Imports SqlDB

Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    '判断是否提示修改

    '借用清单库的清单

    Private Sub gvAccount_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvAccount.FocusedRowChanged
        ' IsShowTipFromChanging is raised while this handler moves the focus itself, because
        ' setting FocusedRowHandle or FocusedColumn fires this event and FocusedColumnChanged
        ' again; without the guard the message box would repeat.
        If IsShowTipFromChanging Then Return
        ' Every row is checked, not just the one being left, so focus cannot leave while any name,
        ' unit or code cell in the grid is empty. A DBNull cell gives "" from ToString and is
        ' caught here.
        For r As Integer = 0 To gvAccount.RowCount - 1
            For Each c As DevExpress.XtraGrid.Columns.GridColumn In gvAccount.Columns
                If c.Equals(gccQd_name) OrElse c.Equals(gccQd_dw) OrElse c.Equals(gccQd_no) Then
                    Dim ConstructUnitValue = gvAccount.GetRowCellValue(r, c)

                    If String.IsNullOrEmpty(ConstructUnitValue.ToString) Then
                        System.Windows.Forms.MessageBox.Show("数值不能为空!")
                        IsShowTipFromChanging = True
                        ' Focus is sent back to the first empty cell found, scanning rows in order
                        ' and columns in grid order, and the rest of the handler is skipped.
                        gvAccount.FocusedRowHandle = r
                        gvAccount.FocusedColumn = c
                        IsShowTipFromChanging = False
                        Return
                    End If
                End If
            Next
        Next

        ' The feature grid is cleared before it is reloaded for the newly focused row, so no
        ' feature rows from the previous row stay visible.
        gcXmtz.DataSource = Nothing


        Dim CurRow = gvAccount.GetFocusedDataRow '选择清单行变化时不提示
        Dim BFrm = New BillNavigateFrm
        BFrm.g_db = g_db
        If CurRow IsNot Nothing Then BFrm.SX = CurRow("property")

        If CurRow IsNot Nothing Then
            ' A quota row ("定额") has no bill code of its own here, so its parent detail row is
            ' read by parent_id and the features of that parent bill are shown instead.
            If CurRow("property") = "定额" Then
                Dim qdk_parent_ID = CurRow("parent_id")
                ''获取妥了，清单no
                Dim Sqltemplate = "select * from sys_zdy_template_detail" & tableKey & " where id=?"
                Dim ds2 As New DataSet
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdk_parent_ID)
                g_db.QueryInterfacePara(Sqltemplate, ds2)
                ' Assumes the parent row exists; an empty result would make Rows(0) throw.
                Dim Qd2_no = ds2.Tables(0).Rows(0).Item("qd_no")

                LoadSys_qd_xmtz2(Qd2_no)
            Else
                '清单取出规则信息,加载构件计算项目
                RepositoryItemComboBox1.Items.Clear()
                Dim ds As DataSet = Nothing
                Dim curQd_no = CurRow("qd_no")


                Dim sql = "select * from sys_qdk" & TableNameKey & TableNameKey_JZ & " where qd_no=?"
                g_db.SqlParameters.Clear()
                ' The library is searched with the last three characters of the code removed, e.g.
                ' "010101001001" becomes "010101001"; the code must therefore have at least three
                ' characters.
                g_db.SqlParameters.Add(CurRow("qd_no").Substring(0, CurRow("qd_no").Length - 3))
                g_db.QueryInterfacePara(sql, ds)
                If ds.Tables(0).Rows.Count > 0 Then

                    Dim sdw As String = ds.Tables(0).Rows(0)("dw")
                    ' An empty library unit falls back to the fixed list of common units, the same
                    ' list used when no library record is found.
                    If sdw Is Nothing OrElse String.IsNullOrWhiteSpace(sdw) Then
                        RepositoryItemComboBox1.Items.Clear()
                        RepositoryItemComboBox1.Items.Add("m")
                        RepositoryItemComboBox1.Items.Add("m2")
                        RepositoryItemComboBox1.Items.Add("m3")
                        RepositoryItemComboBox1.Items.Add("樘")
                        RepositoryItemComboBox1.Items.Add("g")
                        RepositoryItemComboBox1.Items.Add("Kg")
                        RepositoryItemComboBox1.Items.Add("t")
                        RepositoryItemComboBox1.Items.Add("个")
                        RepositoryItemComboBox1.Items.Add("台")
                    Else

                        Dim StrDw As String = ""

                        If sdw.Contains("/") Or sdw.Contains("、") Or sdw.Contains("(") Or sdw.Contains("|") Then

                            Dim s1() As String = Nothing
                            Dim i As Integer
                            If StrDw.Contains("|") Then
                            End If
                            ' Only "|" separates the choices, so "m|m2" gives the two items "m"
                            ' and "m2", while a unit holding only "/" or "(" stays one item.
                            s1 = sdw.Split("|")
                            For i = 0 To s1.Count - 1
                                RepositoryItemComboBox1.Items.Add(s1(i).ToString)
                            Next i
                        Else
                            RepositoryItemComboBox1.Items.Add(sdw.ToString)
                        End If
                    End If


                Else
                    RepositoryItemComboBox1.Items.Clear()
                    RepositoryItemComboBox1.Items.Add("m")
                    RepositoryItemComboBox1.Items.Add("m2")
                    RepositoryItemComboBox1.Items.Add("m3")
                    RepositoryItemComboBox1.Items.Add("樘")
                    RepositoryItemComboBox1.Items.Add("g")
                    RepositoryItemComboBox1.Items.Add("Kg")
                    RepositoryItemComboBox1.Items.Add("t")
                    RepositoryItemComboBox1.Items.Add("个")
                    RepositoryItemComboBox1.Items.Add("台")
                End If

                ' The features are loaded for the full code, not the stripped prefix used for the
                ' library lookup, and the row's calculation rule is shown in Label1.
                LoadSys_qd_xmtz2(CurRow("qd_no"))
                Label1.Text = CurRow("calcrule")

            End If

        End If

    End Sub

    Private Sub gvAccount_FocusedColumnChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles gvAccount.FocusedColumnChanged
        ' Runs the same empty-cell validation as FocusedRowChanged, so that moving between columns
        ' is blocked too; the same guard flag stops the refocusing from recursing.
        If IsShowTipFromChanging Then Return
        For r As Integer = 0 To gvAccount.RowCount - 1
            For Each c As DevExpress.XtraGrid.Columns.GridColumn In gvAccount.Columns
                If c.Equals(gccQd_name) OrElse c.Equals(gccQd_dw) OrElse c.Equals(gccQd_no) Then
                    Dim ConstructUnitValue = gvAccount.GetRowCellValue(r, c)

                    If String.IsNullOrEmpty(ConstructUnitValue.ToString) Then
                        System.Windows.Forms.MessageBox.Show("数值不能为空!")
                        IsShowTipFromChanging = True
                        gvAccount.FocusedRowHandle = r
                        gvAccount.FocusedColumn = c
                        IsShowTipFromChanging = False
                        Return
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes the unit to both the template detail table and the pub_qdk table by code, so every
    ''' row sharing qd_no receives the new unit. Parameters are added in the order of the "?" marks:
    ''' unit first, then code.
    ''' </summary>
    Private Sub UpdataDw(ByVal dw As String, ByVal qd_no As String)
        Dim updatetemp = " Update sys_zdy_template_detail" & tableKey & " SET qd_dw=? WHERE qd_no = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qd_no)
        g_db.ExecSQLPara(updatetemp, True, "更新构件计算项目出错！", CommandType.Text)
        updatetemp = " Update pub_qdk" & tableKey1 & tableKey & " SET dw=? WHERE qd_no = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qd_no)
        g_db.ExecSQLPara(updatetemp, True, "更新单位出错！", CommandType.Text)
        ' Refreshes the grid so the stored unit is shown without a full reload.
        gcAccount.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Same two-table pattern as UpdataDw, but for the name; the template stores it in qd_name and
    ''' pub_qdk stores it in qd_na, and both are matched by qd_no.
    ''' </summary>
    Private Sub UpdataName(currentRow)
        Dim Updatetemp = " Update sys_zdy_template_detail" & tableKey & " SET qd_name=? WHERE qd_no = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(currentRow.Item("qd_name"))
        g_db.SqlParameters.Add(currentRow.Item("qd_no"))
        g_db.ExecSQLPara(Updatetemp, True, "更新构件计算项目出错！", CommandType.Text)
        Updatetemp = "update pub_qdk" & tableKey1 & tableKey & " set qd_na=? where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(currentRow.Item("qd_name"))
        g_db.SqlParameters.Add(currentRow.Item("qd_no"))
        g_db.ExecSQLPara(Updatetemp, True, "更新清单名称出错！", CommandType.Text)
        gcAccount.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Sends each edited column to its own save path. Every path that gets past its empty-value
    ''' check ends by reloading the template detail list.
    ''' </summary>
    Private Sub gvAccount_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvAccount.CellValueChanged
        Dim CurrentRow As DataRow = gvAccount.GetFocusedDataRow() '新更改数据行  


        If e.Column.FieldName.Equals("qd_no") Then
            Dim QdNo = e.Value
            ' An empty code is refused, and the cell is restored from _dtTemplateDefault, the
            ' snapshot row with the same id, before the handler returns without reloading.
            If String.IsNullOrEmpty(QdNo) Then
                MessageBox.Show("编码不能为空")
                Dim qdRow = _dtTemplateDefault.AsEnumerable().FirstOrDefault(Function(x) x("id").Equals(CurrentRow("id")))
                CurrentRow("qd_no") = qdRow("qd_no")

                Return
            End If
            '删除原有de
            DeleteDbTemplateDetail_De(CurrentRow("id"))

            ' By now the row already holds the newly entered code, so this lookup checks whether
            ' the new code exists in pub_qdk.
            Dim old_qd_no As String = CurrentRow("qd_no")
            Dim sql = "select * from pub_qdk" & tableKey1 & tableKey & " where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(old_qd_no)
            Dim ds As New DataSet
            g_db.QueryInterfacePara(sql, ds)
            If ds Is Nothing OrElse ds.Tables(0) Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then '如果存在借清单库，不做另存
                ' A code not yet in pub_qdk is replaced with a generated one from GetNewQdno, and
                ' the whole row is saved with it.
                CurrentRow("qd_no") = GetNewQdno(CurrentRow("qd_no"))
                UpdateDbTemplateDetail(CurrentRow)
                Insertsys_zdy_template_detail(CurrentRow("qd_no").ToString, CurrentRow("id").ToString)
            Else
                ' A code already in pub_qdk is kept as typed, and only the detail row's qd_no is
                ' updated by ID.
                sql = "update sys_zdy_template_detail" & tableKey & " set qd_no =? where ID=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CurrentRow("qd_no"))
                g_db.SqlParameters.Add(CurrentRow("id"))
                g_db.ExecSQLPara(sql, True, "更新构件计算项目出错！", CommandType.Text)
                Insertsys_zdy_template_detail(CurrentRow("qd_no").ToString, CurrentRow("id").ToString)
            End If

        ElseIf e.Column.FieldName.Equals("fbName") Then

            ' Like the code column, an empty section name is rolled back from the snapshot and
            ' nothing is saved.
            If String.IsNullOrEmpty(e.Value) Then
                MessageBox.Show("分部名称不能为空")
                Dim qdRow = _dtTemplateDefault.AsEnumerable().FirstOrDefault(Function(x) x("id").Equals(CurrentRow("id")))
                CurrentRow("fbName") = qdRow("fbName")

                Return
            End If
            UpdateDbFenbu(CurrentRow)
        ElseIf e.Column.FieldName = "qd_dw" Then
            Dim dwRow As DataRow = gvAccount.GetFocusedDataRow()
            Dim qdna_old = dwRow("qd_na")
            Dim dw As Object = dwRow("qd_dw")
            ' The unit is stored under the row's current code, so every template and library row
            ' with that code changes together (see UpdataDw).
            UpdataDw(dw, dwRow("qd_no"))

        ElseIf e.Column.FieldName = "qd_name" Then
            Dim nameRow As DataRow = gvAccount.GetFocusedDataRow()
            Dim qdna_old = nameRow("qd_na")
            Dim qd_name As Object = nameRow("qd_name")
            UpdataName(nameRow)
        ElseIf e.Column.FieldName.Equals("countitem") Then
            ' The calculation-type id is taken from column 1 of the focused tree node and used by
            ' SelectAddstr to find the parameters of the chosen count item.
            Dim pid As Integer = treeCxTypes.FocusedNode.GetValue(1)
            Dim countRow As DataRow = gvAccount.GetFocusedDataRow()
            Dim id As String = countRow("id")
            Dim CountItem As String = countRow("countitem")
            Dim addzdy = ""
            If CountItem Is Nothing Then
                CountItem = ""
            Else
                ' The parameters are rebuilt into a text such as "L(2),W(3)", which is then
                ' written back to the detail row together with the count item.
                addzdy = SelectAddstr(pid, CountItem, id)
                Updatesys_zdy_template_detail(CountItem, addzdy, "", id)
            End If
        Else
            ' Any other column is saved by writing the whole row back.
            UpdateDbTemplateDetail(CurrentRow)
        End If

        Loadsys_zdy_template_detail(-1)
    End Sub


    ''' <summary>
    ''' Builds the additional-size text for a detail row. It first deletes the row's existing
    ''' entries in sys_zdy_template_detail_add (pid = detail id) and then reads that table for the
    ''' same pid. Stored entries are joined as text; if there are none, the parameters are copied
    ''' from pub_cpt_addparam for the count item named CountItem under type pid. Each copied
    ''' parameter is inserted with a new id and added to the text.
    ''' </summary>
    Private Function SelectAddstr(ByVal pid As Integer, ByVal CountItem As String, ByVal id As Integer) As String

        Dim sql = "delete from sys_zdy_template_detail_add" & tableKey & "  where pid=?"
        Dim tmpDs As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "删除sys_zdy_template_detail_add" & tableKey & "出错！", CommandType.Text)
        Dim re As Integer = 0
        Dim newId As Integer = 0
        Dim subName As String = ""
        Dim tmpvalue As String = ""
        Dim countvalue As String = ""
        tmpDs.Clear()
        sql = "select * from sys_zdy_template_detail_add" & tableKey & " where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, tmpDs)
        If tmpDs.Tables(0).Rows.Count > 0 Then

            For s As Integer = 0 To (tmpDs.Tables(0).Rows.Count - 1)
                subName = tmpDs.Tables(0).Rows(s).Item("name")
                tmpvalue = tmpDs.Tables(0).Rows(s).Item("value")
                ' A comma goes before each entry except the first, so two rows ("L","2") and
                ' ("W","3") give "L(2),W(3)".
                If s <> 0 Then
                    countvalue &= "," & subName & "(" & tmpvalue & ")"
                Else
                    countvalue &= subName & "(" & tmpvalue & ")"
                End If
            Next
        Else
            sql = "select a.pid,a.id,a.name ,a.value from pub_cpt_addparam" & tableKey & " a, pub_cpt_count" & tableKey & " b where b.pid=? and b.id=a.pid and b.name=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(CountItem)
            g_db.QueryInterfacePara(sql, tmpDs)
            ' With no result table, the empty text is returned and nothing is inserted.
            If tmpDs.Tables.Count = 0 Then
                Return countvalue
            End If

            For s As Integer = 0 To (tmpDs.Tables(0).Rows.Count - 1)
                newId = GetTableNextID("sys_zdy_template_detail_add" & tableKey & "")
                ' The insert gives no column names, so the parameter order (detail id, new id,
                ' name, value) must match the table's column order.
                sql = "insert into sys_zdy_template_detail_add" & tableKey & " values(?,?,?,?)"
                subName = tmpDs.Tables(0).Rows(s).Item("name")
                tmpvalue = tmpDs.Tables(0).Rows(s).Item("value")
                If s <> 0 Then
                    countvalue &= "," & subName & "(" & tmpvalue & ")"
                Else
                    countvalue &= subName & "(" & tmpvalue & ")"
                End If

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(id)
                g_db.SqlParameters.Add(newId)
                g_db.SqlParameters.Add(subName)
                g_db.SqlParameters.Add(tmpvalue)
                g_db.ExecSQLPara(sql, True, "插入构件实例附加尺寸出错！", CommandType.Text)
            Next
        End If
        Return countvalue
    End Function

    ''' <summary>
    ''' Removes every detail row whose parent_id is the given id, i.e. the quota rows under one bill
    ''' row. An empty error message is passed to ExecSQLPara.
    ''' </summary>
    Private Sub DeleteDbTemplateDetail_De(id As Integer)
        Dim tempsql = "delete  from sys_zdy_template_detail" & tableKey & " where parent_id=?"
        Dim tempds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(tempsql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' The feature grid is bound to XmtzClass objects, so the focused object is saved as a whole
    ''' after any cell edit.
    ''' </summary>
    Private Sub gvXmtz_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvXmtz.CellValueChanged
        Dim row = gvXmtz.FocusedRowHandle
        Dim CurRow As XmtzClass = gvXmtz.GetRow(row)

        UpdateDbXmtz(CurRow)
    End Sub

    Private Sub gvXmtz_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles gvXmtz.RowCellClick
        ' A click on the check column flips isCheck directly and saves it at once. RefreshData
        ' then redraws the grid so the toggled value is shown.
        If e.Column.Equals(gccXmtzIsCheck) Then
            Dim row = gvXmtz.FocusedRowHandle
            Dim CurRow As XmtzClass = gvXmtz.GetRow(row)
            CurRow.isCheck = Not CurRow.isCheck
            UpdateDbXmtz(CurRow)
            gvXmtz.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' 获取最新清单编码
    ''' </summary>
    ''' <param name="originQdno"></param>
    ''' <returns></returns>
    Private Function GetNewQdno(originQdno As String) As String
        ' Codes shorter than nine characters are passed whole to GetPub_qdkNextqdno. Longer ones
        ' lose their last three characters first, so "010101001001" is numbered from "010101001".
        Dim newQdno As String = originQdno
        If originQdno.Length >= 9 Then
            Dim QdNo_1 As String = originQdno.Substring(0, originQdno.Length - 3)

            Dim ds As DataSet = Nothing
            ' The lookup fills the library cache, but either result leads to the same prefix being
            ' numbered.
            GetSys_qdkReCord1(QdNo_1, ds)


            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Dim Qd_no = QdNo_1
                newQdno = GetPub_qdkNextqdno(Qd_no)
            Else
                newQdno = GetPub_qdkNextqdno(QdNo_1)
            End If
        Else
            newQdno = GetPub_qdkNextqdno(originQdno)
        End If

        Return newQdno
    End Function
    ''' <summary>
    ''' Looks up one library record by code through the jmqdkCol cache. A record is added to the
    ''' cache only when the query returns exactly one row whose islock is 1; otherwise ds holds the
    ''' fresh query result, or Nothing.
    ''' </summary>
    Private Sub GetSys_qdkReCord1(qdid As String, ByRef ds As DataSet)
        If jmqdkCol.Contains(qdid) Then
            ds = jmqdkCol.Item(qdid)
        Else
            ds = Nothing

            Dim sql As String = Nothing '工程量清单

            sql = "select * from sys_qdk" & TableNameKey & " where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdid)

            g_db.QueryInterfacePara(sql, ds)
            If ds Is Nothing Then
                Return
            End If

            If ds.Tables(0).Rows.Count = 1 Then
                Dim islock As Integer = ds.Tables(0).Rows(0).Item("islock")
                If islock = 1 Then
                    Try
                        '数据处理
                        Dim qd_no As String = ds.Tables(0).Rows(0).Item("qd_no")
                        Dim qd_na As String = ds.Tables(0).Rows(0).Item("qd_na")

                        ds.Tables(0).Rows(0).Item("qd_no") = qd_no
                        ds.Tables(0).Rows(0).Item("qd_na") = qd_na
                        ' The record is cached under its code, so later lookups of the same code
                        ' skip the database; a failure while caching is ignored and ds is still
                        ' returned.
                        jmqdkCol.Add(ds, qdid)
                    Catch ex As Exception
                    End Try
                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' The rule is matched by both id and pid, so a rule name is changed only under its own parent.
    ''' </summary>
    Private Sub UpdateRule(rowData As ZdyRuleClass)
        Dim sql = "update pub_calc_template" & tableKey & " set name =? where id =? And pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(rowData.Name)
        g_db.SqlParameters.Add(rowData.Id)
        g_db.SqlParameters.Add(rowData.Pid)
        g_db.ExecSQLPara(sql, True, "更新构件计算项目出错！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' 从清单加入模板
    ''' </summary>
    ''' <param name="qdId"></param>
    ''' <param name="qd_no"></param>
    Public Sub AddDbTemplateDetail_Qd(qdId As Integer, qd_no As String)
        ' The unit drop-down is cleared first; it is refilled only when the library unit offers
        ' several choices.
        RepositoryItemComboBox1.Items.Clear()
        '检查是否有选定规则
        Dim rowData As ZdyRuleClass = GridViewRule.GetFocusedRow
        ' Nothing is added unless a rule is focused in GridViewRule.
        If rowData Is Nothing Then
            Return
        End If

        Dim ds As DataSet = Nothing
        GetSys_qdkReCord(qdId, ds)
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If

        Dim tmpdw As String = ds.Tables(0).Rows(0).Item("dw")
        Dim StrDw As String = ""
        Dim qd_na As String = ""

        qd_na = ds.Tables(0).Rows(0).Item("qd_na")
        ' A unit holding "|" offers several choices. They are put into the drop-down and the user
        ' picks one in UniteDlg; Cancel stops the whole add before anything is written.
        If tmpdw.Contains("|") Then

            Dim dlg = New UniteDlg()
            dlg.qdid = qdId
            dlg.dw = tmpdw
            Dim s1() As String = Nothing
            Dim i As Integer
            If StrDw.Contains("|") Then
            End If
            s1 = tmpdw.Split("|")
            For i = 0 To s1.Count - 1
                RepositoryItemComboBox1.Items.Add(s1(i).ToString)
            Next i

            Dim dr = dlg.ShowDialog
            If dr = DialogResult.Cancel Then
                Return
            End If

            ' UniteDlg returns its choice through the shared field Unite_dw, which is cleared at
            ' the end of this method so that a later add does not reuse it.
            StrDw = Unite_dw
            UpdataDw(StrDw, qd_no)

        Else
            StrDw = tmpdw
        End If

        Dim H_new = False
        ' GetPub_qdkNextqdno returns the new code and sets H_new by reference. The new library
        ' record and its feature rows are created only while H_new stays False.
        Dim Pub_qdkNewName = GetPub_qdkNextqdno(ds.Tables(0).Rows(0).Item("qd_no"), H_new)
        If Not H_new Then
            Dim fb As Integer = 1
            Dim e1 As Integer = 0
            If Not IsAz Then
                ' Outside IsAz mode the section defaults to "一般土建". When qd_noDic has an XML
                ' element for the source code, its "fb" attribute gives the section name and its
                ' "cs" attribute gives e1.
                Dim fb_name = "一般土建"

                If qd_noDic.ContainsKey(ds.Tables(0).Rows(0).Item("qd_no")) Then
                    Dim XmlE = qd_noDic(ds.Tables(0).Rows(0).Item("qd_no"))
                    fb_name = XmlE.GetAttribute("fb")
                    e1 = XmlE.GetAttribute("cs")
                End If
                fb = UpdateDbFenbu(fb_name, Pub_qdkNewName)
            End If

            InsertPub_qdk(fb, Pub_qdkNewName, ds, e1, StrDw, 0)
            AddSys_qd_xmtz2(Pub_qdkNewName)
        End If

        '插入清单模板 同时添加工程明细
        Dim sql = ""
        Dim Addtemplate = ""
        If IsAz Then

            ' In IsAz mode the calculation text comes from Proj_Calc_QD_CalcDescription (field Nr)
            ' by the record's qd_id; otherwise it comes from pub_qd_rule (field ruleValue) by
            ' code. The query replaces ds, so ds then holds only that result.
            Dim qd_id As Integer = ds.Tables(0).Rows(0).Item("qd_id")
            sql = "select * from Proj_Calc_QD_CalcDescription where PID=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qd_id)
            g_db.QueryInterfacePara(sql, ds)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then

                Addtemplate = ds.Tables(0).Rows(0).Item("Nr")
            End If
        Else

            sql = "select * from pub_qd_rule where qd_no=?"
            g_db.SqlParameters.Clear()
            ' The code is read from ds before QueryInterfacePara replaces ds with the rule query
            ' result; reversing these two lines would read the wrong table.
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(0).Item("qd_no")))
            g_db.QueryInterfacePara(sql, ds)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then

                Addtemplate = ds.Tables(0).Rows(0).Item("ruleValue")
            End If
        End If

        ' A new detail id is taken before the grid row and the detail rows are written, so both
        ' use the same id.
        Dim newid = GetTableNextID("sys_zdy_template_detail" & tableKey & "")

        UpdateGrdPudQd(newid, StrDw, Pub_qdkNewName, qd_na, Addtemplate)
        Insertsys_zdy_template_detail(Pub_qdkNewName, newid)

        ' The features and the detail list are reloaded for the new code, so the added item shows
        ' at once.
        LoadSys_qd_xmtz2(Pub_qdkNewName)
        Loadsys_zdy_template_detail(-1)
        Unite_dw = ""
    End Sub

    ''' <summary>
    ''' 从定额加入模板
    ''' </summary>
    ''' <param name="deId"></param>
    ''' <param name="QdRow"></param>
    ''' <param name="d"></param>
    Public Sub AddDbTemplateDetail_De(deId As Integer, QdRow As DataRow, d As Boolean)
        ' When the target row is itself a quota, its parent bill row is found by scanning the grid
        ' for parent_id, and its code and id are used instead. The new quota is then attached to
        ' the bill, not to another quota.
        Dim qd_no As String = QdRow.Item("qd_no")
        Dim property1 = QdRow("property").ToString
        Dim qdk_parent_ID As Integer = QdRow("id")
        If property1 = "定额" Then
            '获取该清单no
            qdk_parent_ID = QdRow("parent_id")
            For I = 0 To gvAccount.RowCount - 1
                If gvAccount.GetDataRow(I)("id") = qdk_parent_ID Then
                    qd_no = gvAccount.GetDataRow(I)("qd_no")
                    Exit For
                End If
            Next I
        End If

        '检查是否有选定规则
        Dim rowData As ZdyRuleClass = GridViewRule.GetFocusedRow
        ' As for bill items, a focused rule is required before anything is read or written.
        If rowData Is Nothing Then
            Return
        End If

        Dim ds As DataSet = Nothing
        GetSys_dekReCord(deId, ds)
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        Dim tmpdw As String = ds.Tables(0).Rows(0).Item("de_dw")
        Dim StrDw As String = ""
        Dim de_na As String = ""
        ' A unit holding "/", "、" or "(" is resolved through UniteDlg. Unlike the bill path, no
        ' Cancel check is made, so whatever Unite_dw holds is used, and the field is cleared right
        ' away.
        If tmpdw.Contains("/") Or tmpdw.Contains("、") Or tmpdw.Contains("(") Then
            Dim dlg = New UniteDlg()
            dlg.qdid = deId
            dlg.dw = tmpdw
            dlg.ShowDialog()
            StrDw = Unite_dw
            Unite_dw = ""
        Else
            StrDw = tmpdw
        End If

        Dim H_new = False
        ' The new quota code is the code from GetPub_dekNextqdno followed by the suffix from
        ' CustomNextde_no, which is derived from that code and the parent bill code.
        Dim new_qdkname = GetPub_dekNextqdno(ds.Tables(0).Rows(0).Item("de_no"), H_new)
        de_na = ds.Tables(0).Rows(0).Item("de_na")


        '补充清单编码
        Dim qdNoNew As String
        qdNoNew = CustomNextde_no(new_qdkname, qd_no)

        InsertPub_dek(new_qdkname & qdNoNew, ds, StrDw, 0, qd_no)
        ' The grid row is linked to qdk_parent_ID, which is the parent bill's id when the target
        ' was a quota, and the list is reloaded afterwards.
        UpdateGrdPudDe(StrDw, new_qdkname & qdNoNew, de_na, "", qdk_parent_ID, qd_no)
        Loadsys_zdy_template_detail(-1)

    End Sub

End Class
