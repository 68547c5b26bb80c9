' Copies the indicator names and count items of one indicator type onto other types that the user
' picks. On load, the form reads every type from pub_zb_type into two keyed collections. It then
' fills a combo with the source type, preselected from curid, and a checked list with every other
' type. The copy button turns the chosen names back into ids. For each target, CopyType deletes
' the target's existing rows and inserts copies of the source's rows under new ids. All queries
' share db.SqlParameters, which each query clears and refills, so a helper must finish its own
' query before its caller adds parameters.
Imports Func

Public Class ZbCopyForm
    ''' <summary>
    ''' 当前项目id
    ''' </summary>
    ''' <remarks></remarks>
    Public curid As Integer

    ''' <summary>
    ''' 添加项目后的节点信息 Dic(项目name，项目id)
    ''' </summary>
    ''' <remarks></remarks>
    Dim namecol As New Collection


    ''' <summary>
    ''' The reverse of namecol, with the type name as key and the id as item, so that ButtonCopy can
    ''' turn the names shown in the controls back into ids; Collection.Add rejects a duplicate key,
    ''' so type names must be unique.
    ''' </summary>
    Dim idcol As New Collection

    ''' <summary>
    ''' Call this before the form is shown, because Load uses curid to preselect the source in the
    ''' combo.
    ''' </summary>
    Public Sub init(ByVal id As Integer)
        curid = id
    End Sub
    ''' <summary>
    ''' 加载主窗体
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ZbCopyForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The order matters: the collections must be filled before either list is built, and the
        ' target list depends on which source the combo has selected.
        AddCol()
        LoadComboCptOur()
        LoadCheckedAimCpt()
    End Sub

    Private Sub AddCol()
        ' Clearing first means a repeated call rebuilds the collections instead of failing on
        ' duplicate keys.
        namecol.Clear()
        idcol.Clear()
        Dim sql As String
        Dim ds As DataSet

        sql = "select * from pub_zb_type order by orderid "
        ds = Nothing

        db.SqlParameters.Clear()
        '从设定类型表中查询数据           
        If db.QueryInterfacePara(sql, ds, "查询指标项目类型错误") = False Then
            Return
        End If

        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Collection keys are strings, so the id is stored as text; for example, a row
                ' with id 3 and type A gives namecol("3") = A and idcol("A") = 3.
                namecol.Add(ds.Tables(0).Rows(i)("type"), ds.Tables(0).Rows(i)("id"))
                idcol.Add(ds.Tables(0).Rows(i)("id"), ds.Tables(0).Rows(i)("type"))
            Next
        End If

    End Sub
    ''' <summary>
    ''' 加载ComboCptOur
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadComboCptOur()
        ComboCptOur.Items.Clear()
        ' Collection indexes start at 1, and items keep the orderid order of the query.
        For i As Integer = 1 To namecol.Count
            ComboCptOur.Items.Add(CStr(namecol(i)))
        Next

        ' CStr makes this a lookup by key; an Integer argument would be read as a 1-based position
        ' instead.
        ComboCptOur.Text = namecol(CStr(curid))
    End Sub

    ''' <summary>
    ''' 加载Checked目标项目
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCheckedAimCpt()
        CheckedAimCpt.Items.Clear()
        ' With no source selected, the target list stays empty.
        If ComboCptOur.SelectedItem Is Nothing Then Exit Sub
        Dim curValue As String = ComboCptOur.Text
        For i As Integer = 1 To namecol.Count
            Dim item As String = namecol(i)
            ' Comparing by name leaves the source type out, so it can never be copied onto itself.
            If item <> curValue Then '不是源项目
                CheckedAimCpt.Items.Add(item, False)
            End If
        Next
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        '将CheckedAimCpt的选择状态设置为 true
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next

    End Sub

    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        '将CheckedAimCpt的选择状态设置为 false
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next

    End Sub

    Private Sub ComboCptOur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCptOur.SelectedIndexChanged
        ' Rebuilding on every source change drops any checks made for the previous source.
        LoadCheckedAimCpt()
    End Sub

    Private Sub ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click
        '赋值
        If CheckedAimCpt.CheckedItems.Count = 0 Then '没有目标项目
            MsgBox("没有目标项目", MsgBoxStyle.OkOnly, "信息")
            Exit Sub
        End If

        If ComboCptOur.SelectedItem Is Nothing Then Exit Sub
        ' EndProgress sits in Finally, so the progress display also closes when Exit Sub leaves
        ' the Try early.
        With New MarqueeProgressClass
            Try
                .StartProgress("正在复制数据")
                Dim idObj As Object
                Dim ourid As Integer
                If idcol.Contains(ComboCptOur.Text) Then
                    ourid = idcol(ComboCptOur.Text)
                Else
                    MsgBox("复制出错", MsgBoxStyle.OkOnly, "信息")
                    Exit Sub
                End If

                ' Targets are copied one at a time, and a checked name that is not found in idcol
                ' is skipped without a message.
                For Each idObj In CheckedAimCpt.CheckedItems
                    If idcol.Contains(idObj.ToString) Then
                        Dim id As Integer = idcol(idObj.ToString)

                        Call CopyType(ourid, id)

                    End If


                Next
            Finally
                .EndProgress()
            End Try
        End With
        ' Reached only when the loop finishes; the early Exit Subs above skip this message.
        MsgBox("复制成功", MsgBoxStyle.OkOnly, "信息")
    End Sub

    ''' <summary>
    ''' The curid parameter here is the source id and hides the field of the same name. Because the
    ''' deletes run first, a source with no names leaves the target empty. For example, a source
    ''' with 2 names of 3 items each gives the target 2 new name rows and 6 new count-item rows.
    ''' </summary>
    Private Sub CopyType(ByVal curid As Integer, ByVal id As Integer)
        '删除原始数据
        Call Del_pub_zb_name_bypid(id) '指标名称
        Call Del_pub_zb_countitem_bypid(id)
        Dim tempint1, tempint2 As Integer
        Dim pub_zb_nameds, pub_zb_countitemds As DataSet
        '复制数据
        Dim sql As String
        Dim zb_name_Nextid As Integer
        '查询指标项目各个指标名称
        pub_zb_nameds = Nothing
        sql = "select * from pub_zb_name where pid =? order by orderid "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(curid)
        '从指标名称表中查询数据           
        If db.QueryInterfacePara(sql, pub_zb_nameds, "查询指标名称出错") = False Then Return

        If pub_zb_nameds Is Nothing = False Then
            If pub_zb_nameds.Tables(0).Rows.Count = 0 Then Exit Sub
            For j As Integer = 0 To pub_zb_nameds.Tables(0).Rows.Count - 1
                ' zb_name_Nextid comes back ByRef holding the new row's id. The inserts below use
                ' it as zb_pid, so the copied items attach to the copied name, while the query
                ' reads items by the source name's id.
                Call ADD_pub_zb_name(zb_name_Nextid, id,
                                     pub_zb_nameds.Tables(0).Rows(j)("name"), pub_zb_nameds.Tables(0).Rows(j)("min_value"), pub_zb_nameds.Tables(0).Rows(j)("max_value"))
                '查询各个指标项目所属项目
                sql = "select * from pub_zb_countitem where zb_pid=? order by order_id"
                db.SqlParameters.Clear()
                ' Parameters are set only after ADD_pub_zb_name returns, because its helpers clear
                ' and reuse the same shared list.
                db.SqlParameters.Add(pub_zb_nameds.Tables(0).Rows(j)("id"))
                '从指标项目表中查询数据           
                If db.QueryInterfacePara(sql, pub_zb_countitemds, "查询指标名称所属项目出错") = False Then Continue For

                If pub_zb_countitemds Is Nothing = False Then
                    If pub_zb_countitemds.Tables(0).Rows.Count = 0 Then Continue For
                    For k As Integer = 0 To pub_zb_countitemds.Tables(0).Rows.Count - 1
                        Call Add_pub_zb_countitem(tempint1, tempint2, id, zb_name_Nextid,
                                                  pub_zb_countitemds.Tables(0).Rows(k)("countitem"), pub_zb_countitemds.Tables(0).Rows(k)("gjname"))
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 删除pub_zb_name表PID=?
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub Del_pub_zb_name_bypid(ByVal pid As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_name where pid =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！")
    End Sub
    ''' <summary>
    ''' 删除pub_zb_countitem表pid=?
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <remarks></remarks>
    Private Sub Del_pub_zb_countitem_bypid(ByVal pid As Integer)
        Dim sql As String
        sql = "Delete from pub_zb_countitem where pid =?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "删除自定义清单类型表不成功！")
    End Sub

    ''' <summary>
    ''' 新增指标名称表
    ''' </summary>
    ''' <param name="nextid"></param>
    ''' <param name="pid"></param>
    ''' <param name="name"></param>
    ''' <param name="min_value"></param>
    ''' <param name="max_value"></param>
    ''' <remarks></remarks>
    Private Sub ADD_pub_zb_name(ByRef nextid As Integer, ByVal pid As Integer, ByVal name As String, ByVal min_value As String, ByVal max_value As String)
        '获取PRIMARY KEY值
        nextid = Getpub_zb_name_Nextid()
        ' Both values are computed before the Clear below, because each helper clears and refills
        ' db.SqlParameters itself.
        Dim nextorderid As Integer = Getpub_zb_name_NextOrderid(pid)
        Dim sql As String
        ' The values are positional, so they must follow the table's column order: id, pid, name,
        ' min_value, max_value, orderid.
        sql = "insert into pub_zb_name values(?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(nextid)
        db.SqlParameters.Add(pid)
        db.SqlParameters.Add(name)
        db.SqlParameters.Add(min_value)
        db.SqlParameters.Add(max_value)
        db.SqlParameters.Add(nextorderid)
        db.ExecSQLPara(sql, True, "新增自定义清单类型表不成功！")
    End Sub

    ''' <summary>
    ''' The id is the table-wide maximum plus 1, e.g. a max of 41 gives 42; MAX over an empty table
    ''' returns DBNull, which gives 1.
    ''' </summary>
    Private Function Getpub_zb_name_Nextid() As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing

        sql = "select max(id) from pub_zb_name "
        db.SqlParameters.Clear()
        '从指标名称表中查询数据           
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' Order numbers are counted per pid. After the delete, the first copied name gets 1 and the
    ''' next gets 2. Since the source is read by orderid, the copies keep the source's order.
    ''' </summary>
    Private Function Getpub_zb_name_NextOrderid(ByVal pid As Integer) As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing

        sql = "select max(orderid) from pub_zb_name where pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        '从指标名称表中查询数据           
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' 新增指标项目表
    ''' </summary>
    ''' <param name="nextid"></param>
    ''' <param name="pid"></param>
    ''' <param name="zb_pid"></param>
    ''' <remarks></remarks>
    Private Sub Add_pub_zb_countitem(ByRef nextid As Integer, ByRef nextorderid As Integer, ByVal pid As Integer, ByVal zb_pid As Integer, ByVal countitem As String, ByVal gjtype As String)

        '获取PRIMARY KEY值
        nextid = Getpub_zb_countitem_Nextid()
        ' Order numbers restart for each zb_pid, which is the id of the newly inserted name.
        nextorderid = Getpub_zb_countitem_NextOrderid(zb_pid)
        Dim sql As String
        ' Positional values in column order: id, pid, zb_pid, countitem, the gj value, and the
        ' order number.
        sql = "insert into pub_zb_countitem values(?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(nextid)
        db.SqlParameters.Add(pid)
        db.SqlParameters.Add(zb_pid)
        db.SqlParameters.Add(countitem)
        db.SqlParameters.Add(gjtype)
        db.SqlParameters.Add(nextorderid)
        db.ExecSQLPara(sql, True, "新增指标项目不成功！")
    End Sub

    ''' <summary>
    ''' Same max plus 1 rule as for names, applied to pub_zb_countitem, with 1 when the table is
    ''' empty.
    ''' </summary>
    Private Function Getpub_zb_countitem_Nextid() As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing

        sql = "select max(id) from pub_zb_countitem "
        db.SqlParameters.Clear()
        '查询           
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' zb_pid is passed straight into the query parameter, so any value the provider accepts will
    ''' work.
    ''' </summary>
    Private Function Getpub_zb_countitem_NextOrderid(ByVal zb_pid As Object) As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing

        sql = "select max(order_id) from pub_zb_countitem where zb_pid=? "
        db.SqlParameters.Clear()
        db.SqlParameters.Add(zb_pid)
        '从指标项目表中查询数据           
        db.QueryInterfacePara(sql, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

End Class
