' Manages the detail grid of a user-defined template and the rows behind it. The focused row of
' GridViewRule supplies the template id (pid) that every query and insert keys on, and focusing
' another rule reloads the grid. Loading reads the template's 清单 rows, joined to the public 清单 and
' 分部 tables, and places each one's 定额 children right after it. Inserting writes 清单 and 定额 rows
' plus their additional-size rows in sys_zdy_template_detail_add, choosing a default 计算项 by unit
' and name. Table names get the tableKey1 and tableKey suffixes, and all database calls share
' g_db's parameter list, which each call clears and then fills with positional ? values.
Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies, through LoadQdk, the table of 清单 rows shown under a directory node that has no
    ''' sub-directories.
    ''' </summary>
    Private qdkdekOperation As QDKAndDEKOperationClass

    ''' <summary>
    ''' Rebuilds _dtTemplateDetail as a flat all-string table for the focused template. Each 清单 row
    ''' is followed by its 定额 rows, and those rows take the parent's public-library columns (is_cs,
    ''' 分部, 专业, orderid and so on) because the 定额 query does not return them. When focusId is not
    ''' -1, the row with that id is focused after binding.
    ''' </summary>
    Public Sub Loadsys_zdy_template_detail(Optional focusId As Integer = -1)
        LoadFenBuData()
        ' Fresh empty tables are bound before querying, so a failed or empty query leaves the grid
        ' empty rather than showing the previous template's rows.
        Me._dtTemplateDetail = New DataTable
        Me._dtTemplateDefault = New DataTable
        gcAccount.DataSource = Me._dtTemplateDetail

        ' GetZdyId gives -1 when no rule row is focused.
        Dim pid As Integer = GetZdyId()

        Dim sqlbase As String
        Dim dsSource As DataSet = Nothing

        ' The left joins keep template 清单 rows whose qd_no has no pub_qdk entry; their public
        ' columns are then DBNull and become empty strings in the copy. This column list also
        ' defines the grid table's schema.
        sqlbase = "select t1.id as id,t1.parent_id,t1.qd_no,t1.qd_name,t1.qd_dw,t1.countitem,t1.property,t1.addstr,t1.calcrule,t1.express,t2.is_cs,t3.id as fbId,t3.name as fbName," &
                "t2.pid,t2.qd_id,t2.zy_no,
                t2.zy_na,t2.fb_no,t2.fb_na,t2.qd_na,t2.dw,t2.qd_sx,t2.orderid from sys_zdy_template_detail" + Me.tableKey & " t1 
	                left join pub_qdk" & Me.tableKey1 + Me.tableKey & " t2 on t1.qd_no = t2.qd_no
	                left join pub_fb" & Me.tableKey1 + Me.tableKey & " t3 on t2.pid = t3.id
                where t1.property='清单' and t1.pid=?"

        g_db.SqlParameters.Clear()
        ' The single ? in the WHERE clause takes the template id.
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)

        If Not g_db.QueryInterfacePara(sqlbase, dsSource, "查询计算项目表不成功！") Then
            Exit Sub
        End If

        If dsSource.Tables(0).Rows.Count = 0 Then
            Return
        End If

        ' Columns are added without a type, so they are String columns and every value is stored
        ' through ToString.
        For m = 0 To dsSource.Tables(0).Columns.Count - 1
            Me._dtTemplateDetail.Columns.Add(dsSource.Tables(0).Columns(m).ColumnName)
        Next

        For m = 0 To dsSource.Tables(0).Rows.Count - 1
            Dim drOrigin As DataRow = dsSource.Tables(0).Rows(m)
            Dim drNew As DataRow = Me._dtTemplateDetail.NewRow
            For n = 0 To drOrigin.ItemArray.Length - 1
                drNew(n) = drOrigin(n).ToString
            Next

            ' The parent's public-library values are captured here so each of its 定额 rows can show
            ' the same 分部, 专业, unit and order.
            Dim iscs = drOrigin("is_cs")
            Dim fbId = drOrigin("fbId")
            Dim fbName = drOrigin("fbName")
            Dim pubPid = drOrigin("pid")
            Dim qd_id = drOrigin("qd_id")

            Dim countitem = drOrigin("countitem")
            Dim zy_no = drOrigin("zy_no") '     专业号
            Dim zy_na = drOrigin("zy_na") ''     专业名称
            Dim fb_no = drOrigin("fb_no") '     号码
            Dim fb_na = drOrigin("fb_na")
            Dim qd_na = drOrigin("qd_na")
            Dim dw = drOrigin("dw")
            Dim qd_sx = drOrigin("qd_sx")
            Dim orderid = drOrigin("orderid")
            ' The parent is added before its children, which keeps each 定额 directly below its 清单
            ' in the flat table.
            Me._dtTemplateDetail.Rows.Add(drNew)

            Dim detailid As String = drOrigin("id").ToString

            '查询定额 
            sqlbase = "select a.id,a.parent_id, a.qd_no,a.qd_name,a.qd_dw,a.countitem,a.property,a.addstr,a.calcrule,a.express,a.id as orderid
from sys_zdy_template_detail" + Me.tableKey & " a ,pub_dek" & Me.tableKey1 + Me.tableKey & " b where a.parent_id =? and b.fx_no=? and  a.property='定额' 
and b.de_no=a.qd_no order by a.id"

            ' Children are template rows whose parent_id is this 清单's id and whose qd_no appears
            ' as de_no in pub_dek under fx_no equal to the 清单's qd_no, ordered by id. A 定额 that
            ' matches several such pub_dek rows appears once per match.
            Dim dsDeSource As New DataSet
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(detailid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(drOrigin("qd_no"), Nothing, Nothing, Nothing)

            ' A failed child query ends the whole load. The grid keeps the rows added so far, and
            ' _dtTemplateDefault stays empty.
            If Not g_db.QueryInterfacePara(sqlbase, dsDeSource, "查询计算项目表不成功！") Then
                Exit Sub
            End If

            If dsSource.Tables(0).Rows.Count = 0 Then
                Return
            End If

            ' Values are copied by position. The first ten 定额 columns line up with the 清单 query,
            ' and the eleventh (a.id aliased orderid) lands in the is_cs column, which the
            ' assignments below overwrite.
            For deno = 0 To dsDeSource.Tables(0).Rows.Count - 1
                drNew = Me._dtTemplateDetail.NewRow
                Dim drdeOrigin As DataRow = dsDeSource.Tables(0).Rows(deno)

                For n = 0 To drdeOrigin.ItemArray.Length - 1
                    drNew(n) = drdeOrigin(n).ToString
                Next

                drNew("is_cs") = iscs
                drNew("fbId") = fbId
                drNew("fbName") = fbName

                drNew("pid") = pubPid
                drNew("qd_id") = qd_id

                drNew("zy_no") = zy_no
                drNew("zy_na") = zy_na

                drNew("fb_no") = fb_no
                drNew("fb_na") = fb_na
                drNew("qd_na") = qd_na
                drNew("dw") = dw

                drNew("qd_sx") = qd_sx

                drNew("orderid") = orderid
                Me._dtTemplateDetail.Rows.Add(drNew)
            Next
        Next

        ' 添加 is_csText 列
        Me._dtTemplateDetail.Columns.Add("is_csText", GetType(String))
        ' 遍历行填充 is_csText
        For Each row As DataRow In Me._dtTemplateDetail.Rows
            ' is_csText is the display text from _dicQdFx for the integer is_cs value. For
            ' example, is_cs "2" shows the entry for key 2, while non-numeric or unknown values
            ' leave the cell empty.
            Dim isCsValue As String = row("is_cs").ToString()
            If Not IsDBNull(isCsValue) AndAlso IsNumeric(isCsValue) AndAlso Me._dicQdFx.ContainsKey(CInt(isCsValue)) Then
                row("is_csText") = Me._dicQdFx(CInt(isCsValue)).ToString()
            End If
        Next

        ' The snapshot is a separate copy taken after is_csText is filled, so edits made in the
        ' bound table do not reach it.
        Me._dtTemplateDefault = Me._dtTemplateDetail.Copy
        gcAccount.DataSource = Me._dtTemplateDetail
        gcAccount.Refresh()

        If focusId <> -1 Then
            ' The code treats Integer.MinValue as "id not found" and then leaves focus unchanged.
            Dim row As Integer = Me.gvAccount.LocateByValue("id", focusId)
            If row <> Integer.MinValue Then
                Me.gvAccount.FocusedRowHandle = row
            End If
        End If

    End Sub

    ''' <summary>
    ''' For every pub_dek row whose fx_no equals pubqdno, inserts a 定额 template row under detailid
    ''' with that row's de_no, de_na and de_dw; the count item, size, rule and expression fields are
    ''' left empty. A failed query or no matches inserts nothing.
    ''' </summary>
    Public Sub Insertsys_zdy_template_detail(pubqdno As String, detailid As Integer)
        Dim pid As Integer = GetZdyId()
        Dim sqlbase As String = ""
        Dim ds As DataSet = Nothing

        sqlbase = "select * from pub_dek" + Me.tableKey1 & Me.tableKey & " where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlbase, ds, "查询计算项目表不成功！") Then
            Exit Sub
        End If
        If (Not ds Is Nothing) AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                '生成序号
                Dim domerid As Integer

                ' A new id is requested for every inserted row.
                domerid = GetTableNextID("sys_zdy_template_detail" + Me.tableKey & "")

                Insertsys_zdy_template_detail(domerid,
                                pid,
                                detailid,
                                ds.Tables(0).Rows(i).Item("de_no"),
                                ds.Tables(0).Rows(i).Item("de_na"),
                                ds.Tables(0).Rows(i).Item("de_dw"),
                                "定额", "", "", "", "")
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Returns the focused rule's Id, or -1 when no rule row is focused. Callers treat a negative
    ''' result as "no template".
    ''' </summary>
    Private Function GetZdyId() As Integer
        Dim pid As Integer = -1
        Dim rule As ZdyRuleClass = Me.GridViewRule.GetFocusedRow
        If rule Is Nothing Then
            Return pid
        End If

        Return rule.Id

    End Function

    ''' <summary>
    ''' Checks edits to the Name column. An empty value is rejected with an error text. A name
    ''' already used by another rule is replaced with the rule's current name and a message is
    ''' shown, while e.Valid stays true, so the edit commits the old name.
    ''' </summary>
    Private Sub GridViewRule_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridViewRule.ValidatingEditor
        If Me.GridViewRule.FocusedColumn.FieldName.Equals("Name") Then
            If String.IsNullOrEmpty(CStr(e.Value)) Then
                e.Valid = False
                e.ErrorText = "名称不能为空"
            Else
                Dim rules As List(Of ZdyRuleClass) = Me.GridViewRule.DataSource
                Dim rule As ZdyRuleClass = Me.GridViewRule.GetFocusedRow
                ' The reference test skips the rule being edited, so re-entering its own name does
                ' not count as a duplicate. Names are compared with String.Equals, which is
                ' case-sensitive.
                Dim isSame As Boolean = rules.Any(Function(a) a IsNot rule AndAlso a.Name.Equals(CStr(e.Value)))
                If isSame Then
                    e.Value = rule.Name
                    MessageBox.Show("名称不能重复", "提示")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any cell change saves the whole focused rule through UpdateRule.
    ''' </summary>
    Private Sub GridViewRule_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewRule.CellValueChanged
        Dim rule As ZdyRuleClass = Me.GridViewRule.GetFocusedRow
        If rule Is Nothing Then Return
        UpdateRule(rule)
    End Sub

    ''' <summary>
    ''' An empty rule list unbinds both grids; otherwise the detail grid is reloaded for the newly
    ''' focused rule.
    ''' </summary>
    Private Sub GridViewRule_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridViewRule.FocusedRowChanged
        If Me.GridViewRule.DataRowCount = 0 Then
            Me.gcAccount.DataSource = Nothing
            Me.gcXmtz.DataSource = Nothing
        Else
            Loadsys_zdy_template_detail()
        End If
    End Sub

    ''' <summary>
    ''' The node's Tag is a sys_qdml directory id. If that directory has sub-directories, nothing
    ''' changes here. If it has none, the node's children are cleared and replaced with the 清单 rows
    ''' loaded for that directory.
    ''' </summary>
    Private Sub tvwStandardList_QD_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs)
        If e.Node Is Nothing Then
            Return
        End If
        If e.Node.Tag Is Nothing Then
            Return
        End If

        Dim sCurrentFuBuID As String = e.Node.Tag.ToString()
        Dim sqlbase As String = "select * from sys_qdml where pid=?"
        Dim ds As DataSet = Nothing
        Dim tel As New List(Of String)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(sCurrentFuBuID, Nothing, Nothing, Nothing)

        If Not g_db.QueryInterfacePara(sqlbase, ds, "查询计算项目表不成功！") Then
            Exit Sub
        End If
        ' This branch runs when the child query returned no table or no rows.
        If Not (Not ds Is Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0) Then
            e.Node.Nodes.Clear()

            ' Add new subtree
            sqlbase = "select * from sys_qdml where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(sCurrentFuBuID, Nothing, Nothing, Nothing)

            If Not g_db.QueryInterfacePara(sqlbase, ds, "查询计算项目表不成功！") Then
                Exit Sub
            End If
            If ds Is Nothing Then
                Return
            End If

            If ds.Tables.Count = 0 Then
                Return
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Return
            End If

            ' The directory's own pidstr is passed to LoadQdk together with its id.
            InitQdDTScroll(qdkdekOperation.LoadQdk(ds.Tables(0).Rows(0).Item("pidstr"), sCurrentFuBuID), e.Node)

        End If
    End Sub
    ''' <summary>
    ''' Stores the table as qdDT, the source ScrollLoadQdk pages through, and shows the first page
    ''' under the node.
    ''' </summary>
    Private Sub InitQdDTScroll(dt As DataTable, node As TreeNode)
        Me.qdDT = dt
        Me.ScrollLoadQdk(0, node)
    End Sub

    ''' <summary>
    ''' Rebuilds the node's children from row 0 up to fiskRow + num, capped at the row count, and
    ''' records qdScrollRowCount. For example, with fiskRow 0 and 1000 rows it adds rows 0–299 and
    ''' sets 250; with 120 rows it adds all 120 and sets 120.
    ''' </summary>
    Private Sub ScrollLoadQdk(fiskRow As Integer, node As TreeNode, Optional num As Integer = 300)
        node.Nodes.Clear()
        Dim iNextScrollCount As Integer = fiskRow + num
        ' After Clear this count is 0, so the loop always starts at the first row of qdDT. An
        ' empty qdDT adds nothing and leaves qdScrollRowCount unchanged.
        Dim iNodeCount As Integer = node.Nodes.Count
        Dim dataCount As Integer = Me.qdDT.Rows.Count
        If iNodeCount < dataCount Then
            If iNextScrollCount > dataCount Then
                iNextScrollCount = dataCount
                Me.qdScrollRowCount = iNextScrollCount
            Else
                Me.qdScrollRowCount = iNextScrollCount - 50
            End If
            Dim newNode As TreeNode = Nothing
            For j As Integer = iNodeCount To iNextScrollCount - 1
                Dim drQd As DataRow = Me.qdDT.Rows(j)
                ' Node text is qd_no, qd_na and qd_dw joined by two spaces, and the Tag holds
                ' qd_id.
                newNode = New TreeNode(drQd("qd_no") & "  " & drQd("qd_na") & "  " & drQd("qd_dw"))
                newNode.Tag = drQd("qd_id")
                node.Nodes.Add(newNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inserts one pub_qdk row. The statement has no column list, so the twelve values must follow
    ''' the table's column order. The values come from the first row of ds's first table and from
    ''' the arguments, which therefore must have at least one row, and the stored order is orderid +
    ''' 1.
    ''' </summary>
    Private Sub InsertPub_qdk(pid As Integer, pubqdno As String, ds As DataSet, iscs As Integer, dw As String, orderid As Integer)
        If ds Is Nothing Then Return
        Dim sqlbase As String = "insert into pub_qdk" + Me.tableKey1 & Me.tableKey & " values(?,?,?,?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("qd_id"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(iscs, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("zy_no"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("zy_na"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("fb_no"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("fb_na"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pubqdno, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("qd_na"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("qd_sx"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(orderid + 1, Nothing, Nothing, Nothing)

        g_db.ExecSQLPara(sqlbase, True, "保存公共清单库出错", CommandType.Text)

    End Sub


    ''' <summary>
    ''' Inserts one pub_dek row of fourteen positional values in table column order. Qd_NO comes
    ''' first, the remaining fields come from the first row of ds, and de_no comes from the
    ''' argument.
    ''' </summary>
    Private Sub InsertPub_dek(de_no As String, ds As DataSet, dw As String, orderid As Integer, Qd_NO As String)
        If ds Is Nothing Then Return

        Dim sqlbase As String = "insert into pub_dek" + Me.tableKey1 & Me.tableKey & " values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Qd_NO, Nothing, Nothing, Nothing) '清单号
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("chapter_no"), Nothing, Nothing, Nothing) '章节编号
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("chapter"), Nothing, Nothing, Nothing) '章节
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("sector_no"), Nothing, Nothing, Nothing) '部位号
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("sector"), Nothing, Nothing, Nothing) ' 部位
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item_no"), Nothing, Nothing, Nothing) 'item_no
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item"), Nothing, Nothing, Nothing) 'item
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("item_id"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_id"), Nothing, Nothing, Nothing) '定额id
        g_db.SqlParameters.Add(de_no, Nothing, Nothing, Nothing) '定额号
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_na"), Nothing, Nothing, Nothing) '定额名
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_dw"), Nothing, Nothing, Nothing) 'dw
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("de_sx"), Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ds.Tables(0).Rows(0).Item("isLock"), Nothing, Nothing, Nothing)

        g_db.ExecSQLPara(sqlbase, True, "保存公共清单库出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes a 清单 template row with id detailid, and only when a rule is focused, the focused
    ''' treeCxTypes node is at level 1 and IsNeedQDDE accepts that node's column-1 type id. The row
    ''' has an empty parent_id.
    ''' </summary>
    Public Sub UpdateGrdPudQd(detailid As Integer, qd_dw As String, pubqdno As String, qd_na As String, calcrule As String)
        Dim pid As Integer = GetZdyId()
        If pid < 0 Then
            Return
        End If
        If Me.treeCxTypes.FocusedNode Is Nothing Then
            Return
        End If

        If Me.treeCxTypes.FocusedNode.Level <> 1 Then
            Return
        End If
        Dim fxtypeId As Integer = Me.treeCxTypes.FocusedNode.GetValue(1)

        If Not IsNeedQDDE(fxtypeId) Then
            Return
        End If

        ' SetDefaultCountStr returns Nothing when no single 计算项 is found; no size rows are then
        ' written.
        Dim CountItem As String = SetDefaultCountStr(fxtypeId, qd_dw, qd_na, "清单")
        If CountItem Is Nothing Then
            CountItem = ""
        Else
            Updatesys_zdy_template_detail_add(fxtypeId, CountItem, detailid)
        End If

        ' This must come after the size rows are written so the stored size string includes them.
        ' When no count item was found, it reads any size rows that already exist for detailid.
        Dim CountSize As String = GetCalCountSize(detailid)
        If CountSize Is Nothing Then
            CountSize = ""
        End If
        Insertsys_zdy_template_detail(detailid, pid,
                           "",
                           pubqdno,
                           qd_na, qd_dw,
                           "清单", CountItem, CountSize, calcrule, "")
    End Sub

    ''' <summary>
    ''' Adds the 定额 under each 清单 row of the focused template whose qd_no equals Qd_NO, under the
    ''' same guards as UpdateGrdPudQd. CountSize is read once from domerid's size rows and stored on
    ''' every inserted child.
    ''' </summary>
    Public Sub UpdateGrdPudDe(qd_dw As String, pubqdno As String, qd_na As String, calcrule As String, Qd_Id As Integer, Qd_NO As String)
        Dim pid As Integer = GetZdyId()
        If pid < 0 Then
            Return
        End If
        If Me.treeCxTypes.FocusedNode Is Nothing Then
            Return
        End If

        If Me.treeCxTypes.FocusedNode.Level <> 1 Then
            Return
        End If
        Dim fxtypeId As Integer = Me.treeCxTypes.FocusedNode.GetValue(1)

        If Not IsNeedQDDE(fxtypeId) Then
            Return
        End If

        Dim domerid As Integer
        domerid = GetNextDetailid(tableKey)

        Dim CountItem As String = SetDefaultCountStr(fxtypeId, qd_dw, qd_na, "定额")
        If CountItem Is Nothing Then
            CountItem = ""
        Else
            Updatesys_zdy_template_detail_add(fxtypeId, CountItem, domerid)
        End If
        ' The size rows were written under domerid above, so this string reflects them; every
        ' later child receives the same string.
        Dim CountSize As String = GetCalCountSize(domerid)
        If CountSize Is Nothing Then
            CountSize = ""
        End If
        ' Filtered by pid, so it matches rows with this qd_no in the focused template only. Each
        ' match gets its own new 定额 child.
        Dim sqlbase = "select * from sys_zdy_template_detail" + tableKey + " where qd_no=? and pid=?"
        Dim dsSource As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Qd_NO, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlbase, dsSource, "")
        ' When no 清单 row matches, nothing is inserted, but size rows for domerid may already have
        ' been written.
        For i As Integer = 0 To dsSource.Tables(0).Rows.Count - 1
            Dim domerid1 As Integer

            ' For example, with two matching 清单 rows the first child takes domerid and the second
            ' takes a fresh id along with its own copy of the size rows.
            If i = 0 Then
                domerid1 = domerid
            Else
                domerid1 = GetTableNextID("sys_zdy_template_detail" + Me.tableKey & "")
                If CountItem <> "" Then Updatesys_zdy_template_detail_add(fxtypeId, CountItem, domerid1)
            End If
            Insertsys_zdy_template_detail(domerid1, pid,
                    dsSource.Tables(0).Rows(i).Item("id"),
                    pubqdno,
                    qd_na, qd_dw, "定额", CountItem, CountSize, "", "")
        Next
    End Sub

    ''' <summary>
    ''' Inserts one template row. With no column list, the twelve values follow the table order:
    ''' pid, the constant "0", id, parentid, no, na, dw, CountItem, sx, CountSize, calcrule, ex.
    ''' </summary>
    Private Sub Insertsys_zdy_template_detail(id As Integer, pid As Integer, parentid As String, no As String, na As String, dw As String, sx As String, CountItem As String, CountSize As String, calcrule As String, ex As String)
        Dim sqlbase As String = "insert into sys_zdy_template_detail" + Me.tableKey & " values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add("0", Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(parentid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(na, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(CountItem, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(sx, Nothing, Nothing, Nothing)

        g_db.SqlParameters.Add(CountSize, Nothing, Nothing, Nothing)

        g_db.SqlParameters.Add(calcrule, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ex, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlbase, True, "插入实例清单项目表不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Joins the size rows owned by qdid into "name(value)" pairs separated by commas, in the order
    ''' the query returns them. For example, rows (L,3) and (W,2) give "L(3),W(2)". Returns Nothing
    ''' when the query fails or finds no rows.
    ''' </summary>
    Private Function GetCalCountSize(qdid As Integer) As String
        Dim strcs As String = Nothing
        Dim sqldefine As String = "select name,value from sys_zdy_template_detail_add" + Me.tableKey & " where pid=?"
        Dim dsdefine As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqldefine, dsdefine, "查询附加尺寸出错！") Then
            Return Nothing
        End If

        If dsdefine.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        For n = 0 To dsdefine.Tables(0).Rows.Count - 1
            If n = 0 Then
                strcs = CStr(dsdefine.Tables(0).Rows(n).Item("name")) + "(" + CStr(dsdefine.Tables(0).Rows(n).Item("value")) + ")"
            Else
                strcs += "," + CStr(dsdefine.Tables(0).Rows(n).Item("name")) + "(" + CStr(dsdefine.Tables(0).Rows(n).Item("value")) + ")"
            End If
        Next

        If Not dsdefine Is Nothing Then
            dsdefine.Dispose()
            dsdefine = Nothing
        End If

        Return strcs
    End Function

    ''' <summary>
    ''' Replaces the size rows owned by qddeId. It deletes the existing rows, then copies the
    ''' name/value pairs of pub_cpt_addparam belonging to the pub_cpt_count entry called name under
    ''' graphyid.
    ''' </summary>
    Private Function Updatesys_zdy_template_detail_add(graphyid As Integer, name As String, qddeId As Integer) As Boolean
        Dim pid As Integer = GetZdyId()
        If pid < 0 Then Return False

        ' The delete runs before the lookup, so when the lookup fails or finds nothing, qddeId
        ' ends with no size rows and the function returns False.
        Dim sqlbase As String = "delete from sys_zdy_template_detail_add" + Me.tableKey & " where pid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qddeId, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sqlbase, True, "", CommandType.Text)

        Dim ds As DataSet = Nothing
        sqlbase = "select a.name ,a.value from pub_cpt_addparam" + Me.tableKey & " a, pub_cpt_count" + Me.tableKey & " b where b.pid=? and b.id=a.pid and b.name=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlbase, ds, "插入构件实例附件尺寸出错！") Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Dim domerid As Integer = 0
        For m = 0 To ds.Tables(0).Rows.Count - 1
            sqlbase = "insert into sys_zdy_template_detail_add" + Me.tableKey & " values(?,?,?,?)"
            ' The id is read just before each insert, so every row gets max(id)+1 as of the
            ' previous insert.
            domerid = GetNextsys_zdy_template_detail_add()
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qddeId, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(domerid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(m).Item("name"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(m).Item("value"), Nothing, Nothing, Nothing)

            g_db.ExecSQLPara(sqlbase, True, "插入构件实例附加尺寸出错！", CommandType.Text)
        Next
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns max(id)+1, 1 when the table is empty (max yields NULL), and 0 when the query fails.
    ''' For example, max 41 gives 42.
    ''' </summary>
    Private Function GetNextsys_zdy_template_detail_add() As Integer
        Dim the_ds As DataSet = Nothing
        Dim sqlbase As String = ""
        sqlbase = "select max(id)  from sys_zdy_template_detail_add" + Me.tableKey & ""
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlbase, the_ds, "查询构件实例附加尺寸不成功！") Then
            Return 0
        Else
            If Convert.IsDBNull(the_ds.Tables(0).Rows(0)(0)) Then
                Return 1
            Else
                Return CInt(the_ds.Tables(0).Rows(0)(0)) + 1
            End If
        End If

    End Function
    '设置默认计算项值
    Private Function SetDefaultCountStr(pid As Integer, qdUnit As String, qdName As String, proper As String) As String
        ' Chooses a default 计算项 name among the pub_cpt_count entries under pid. The first pass
        ' keeps entries whose unit matches; if exactly one remains it is returned. Otherwise the
        ' second pass narrows the remaining entries by a keyword found in qdName. Nothing is
        ' returned when no single entry survives.
        Dim al_item_na As New ArrayList
        Dim al_item_id As New ArrayList
        Dim sqlbase As String = "select id,name from pub_cpt_count" & Me.tableKey & " where pid=?"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlbase, ds, "查询计算项目出错！") Then
            Return Nothing
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return Nothing
        End If
        For m = 0 To ds.Tables(0).Rows.Count - 1
            al_item_na.Add(ds.Tables(0).Rows(m).Item("name"))
            al_item_id.Add(ds.Tables(0).Rows(m).Item("id"))
        Next

        If al_item_na.Count = 0 OrElse al_item_id.Count = 0 Then
            Return Nothing
        End If

        '第一步：根据清单或者定额的单位进行缩小计算项数量
        Dim i As Integer = 0
        Dim curCountContent As String
        ' Superscript units are normalized so that, for example, a 清单 unit "m³" matches a 计算项 unit
        ' stored as "m3". The match is an exact string comparison.
        qdUnit = qdUnit.Replace("m²", "m2")
        qdUnit = qdUnit.Replace("m³", "m3")
        While i < al_item_id.Count
            curCountContent = Nothing
            Dim curCountId As Integer = al_item_id(i)
            Dim curCountProp As String = Nothing
            ' In this pass the unit is the value left in GetCountContent's second argument.
            GetCountContent(curCountId, curCountContent, curCountProp)
            If curCountContent <> qdUnit Then
                al_item_id.RemoveAt(i)
                al_item_na.RemoveAt(i)
                ' A removal restarts the scan from the start, and surviving entries are checked
                ' again. For example, units [m2, m3, m2] against m2 leave two entries, so the
                ' second pass runs.
                i = 0
            Else
                i += 1
            End If
        End While
        If al_item_id.Count = 0 OrElse al_item_na.Count = 0 Then
            Return Nothing
        End If

        If al_item_id.Count = 1 Then
            Return al_item_na(0)
        End If
        '第二步：对于清单，根据清单名称进行缩小计算项数量
        i = 0
        While i < al_item_id.Count
            Dim curCountContent1 As String = Nothing
            Dim curCountId As Integer = al_item_id(i)
            Dim curCountProp As String = Nothing
            ' The arguments are swapped from the first pass, so the keyword here is the value left
            ' in the third argument.
            GetCountContent(curCountId, curCountProp, curCountContent1)
            ' Entries with no keyword are kept; in VB a Nothing string also equals "".
            If curCountContent1 = "" Then
                i += 1
            Else
                ' The first entry whose keyword occurs in qdName wins immediately; entries with
                ' keywords that do not occur are removed.
                If qdName.Contains(curCountContent1) Then
                    Return al_item_na(i)
                Else
                    al_item_id.RemoveAt(i)
                    al_item_na.RemoveAt(i)
                    i = 0
                End If
            End If
        End While
        If al_item_id.Count = 0 OrElse al_item_na.Count = 0 Then
            Return Nothing
        End If

        ' Only a single survivor is returned. For example, two remaining entries that both lack a
        ' keyword give Nothing, so no default is set.
        If al_item_id.Count = 1 Then
            Return al_item_na(0)
        End If

        Return Nothing
    End Function

End Class
