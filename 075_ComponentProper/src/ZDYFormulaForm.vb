''' <summary>
''' Edits the list of base items that make up one calculation item chosen on the owning
''' CountRuleForm. On load it finds the item's id in pub_PCcount by its name. It then shows in
''' DataGridView2 the names saved in ins_PCcount for that gid and id, or the item's defaults from
''' pub_PCJCcount when none are saved. It also lists every base class from pub_PCJCClass in
''' DataGridView3. Double-clicking DataGridView3 appends a name and JCdelete removes one. Button1
''' replaces the saved rows with the grid's contents, refreshes the owner's rule text and closes.
''' </summary>
Public Class ZDYFormulaForm
    ''' <summary>
    ''' Must be assigned before the form is shown, since Load and Button1 read its CountStr and gid,
    ''' and Button1 writes its TextCountRule.
    ''' </summary>
    Public CForm As CountRuleForm
    ''' <summary>
    ''' Taken from CForm.gid on load and again on save; together with the item id it keys the rows
    ''' of ins_PCcount.
    ''' </summary>
    Dim gid As Integer = 0
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ZDYFormulaForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '加载计算项目时
        Label6.Text = Me.CForm.CountStr  '显示计算项目

        Dim sql As String
        Dim ds As DataSet
        Dim ds2 As DataSet
        Dim ds3 As DataSet



        '第一步
        '查找计算项目名称所对应的ID
        sql = "select id from pub_PCcount where name=?"
        ds = New DataSet   'pub_PCcount 计算项目
        g_db.SqlParameters.Clear()
        ' Parameters bind to the ? marks by position, so Clear comes first to drop any left from
        ' an earlier query.
        g_db.SqlParameters.Add(Me.CForm.CountStr, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询计算项目规则方法出错！") = False Then
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        '将已选择的基础计算项目显示在datagridView2中  ==========Begin
        gid = Me.CForm.gid
        ds3 = New DataSet
        sql = "select name from ins_PCcount where gid=? and pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gid, Nothing, Nothing, Nothing)
        ' The item id found above is used as pid; if the name matches several rows, only the first
        ' is used.
        g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(0)("id")), Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds3, "查询计算项目规则方法出错！") = False Then
            Exit Sub
        End If




        ' With no saved choices for this gid and item, the item's default names are shown instead.
        ' If there are no defaults either, DataGridView2 is not cleared and keeps what it held.
        If ds3.Tables(0).Rows.Count = 0 Then
            Dim ds4 As DataSet
            ds4 = New DataSet
            sql = "select name from pub_PCJCcount where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(0)("id")), Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(sql, ds4, "查询计算项目规则方法出错！") = False Then
                Exit Sub
            End If

            ' Returning at a failed or empty query above leaves DataGridView3 unfilled,
            ' so nothing can be picked.
            If ds4.Tables(0).Rows.Count <> 0 Then
                DataGridView2.Rows.Clear()
                Dim i As Integer
                For i = 0 To ds4.Tables(0).Rows.Count - 1
                    DataGridView2.Rows.Add()
                    ' RowCount - 1 addresses the row just added; e.g. after two adds it is row 1.
                    DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = CStr(ds4.Tables(0).Rows(i)("name"))
                Next
            End If
        Else
            DataGridView2.Rows.Clear()
            Dim i As Integer
            For i = 0 To ds3.Tables(0).Rows.Count - 1
                DataGridView2.Rows.Add()
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = CStr(ds3.Tables(0).Rows(i)("name"))
            Next
        End If
        '将已选择的基础计算项目显示在datagridView2中 ===========End

        '第二步
        Dim i1 As Integer
        ds2 = New DataSet
        sql = "select name from pub_PCJCClass"   'pub_PCJCClass 计算项目基本类型

        ' Cleared even though this query has no ? marks, so parameters from the earlier step are
        ' not sent with it.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds2, "查询基础计算项目出错！") = False Then
            Exit Sub
        End If

        If ds2.Tables(0).Rows.Count = 0 Then Exit Sub

        DataGridView3.Rows.Clear()
        For i1 = 0 To ds2.Tables(0).Rows.Count - 1
            DataGridView3.Rows.Add()
            DataGridView3.Rows(DataGridView3.Rows.Count - 1).Cells(0).Value = CStr(ds2.Tables(0).Rows(i1)("name"))
        Next
    End Sub

    Private Sub JCdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JCdelete.Click
        ' CurrentRow is Nothing when the grid is empty or has no current row, and the click then
        ' does nothing.
        If DataGridView2.CurrentRow IsNot Nothing Then
            DataGridView2.Rows.RemoveAt(DataGridView2.CurrentRow.Index)
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '添加数据
        gid = Me.CForm.gid
        Dim sql As String
        Dim ds As DataSet
        sql = "select id from pub_PCcount where name=?"
        ds = New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.CForm.CountStr, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询计算项目规则方法出错！") = False Then
            Exit Sub
        End If

        ' Without the item id nothing is deleted or saved, and the form stays open.
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim Pid As Integer
        Pid = CInt(ds.Tables(0).Rows(0)(0))


        Dim ds2 As DataSet
        ds2 = Nothing
        ' Saving replaces the whole list. Old rows for this gid and item are deleted, then every
        ' grid row is inserted anew, so a name removed from the grid disappears from the table.
        sql = "delete from ins_PCcount where gid=? and pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(gid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)

        ' If the delete fails, the old rows remain, nothing is inserted and the form stays open.
        If g_db.ExecSQLPara(sql, True, "", CommandType.Text) = False Then
            Exit Sub
        End If

        If DataGridView2.Rows.Count <> 0 Then
            Dim ds3 As DataSet
            ds3 = New DataSet
            Dim k As Integer
            For k = 0 To DataGridView2.Rows.Count - 1
                ' Values go in the order gid, pid, position, name; position k+1 numbers rows from
                ' 1 in grid order, e.g. the third grid row gets 3.
                sql = "insert into ins_PCcount values(?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(gid, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(k + 1, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(CStr(DataGridView2.Rows(k).Cells(0).Value), Nothing, Nothing, Nothing)
                ' A failed insert stops the loop with the old rows already deleted and only the
                ' earlier new rows saved.
                If g_db.ExecSQLPara(sql, True, "", CommandType.Text) = False Then
                    Exit Sub
                End If
            Next
        End If

        ' Rebuilds the owner's rule text from the updated table before closing.
        Me.CForm.TextCountRule.Text = Me.CForm.GetCaleRuleStr()

        Me.Close()
    End Sub

    Private Sub DataGridView3_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView3.CellDoubleClick
        DataGridView2.Rows.Add()
        ' Copies the current cell of DataGridView3; nothing checks for duplicates, so the same
        ' name can be added more than once.
        DataGridView2.Rows(DataGridView2.Rows.Count - 1).Cells(0).Value = CStr(DataGridView3.CurrentCell.Value)
    End Sub
End Class
