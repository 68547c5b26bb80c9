' Checks the components' bill and quota codes against the public libraries pub_qdk and pub_dek,
' lists every gap in ListBoxCheck, and can insert the missing codes itself. init must run first,
' because it sets g_db, the connection that every query and insert in the form goes through. Check
' reads the project mode, runs the existence queries for that mode, then CheckNoQdDe and
' CheckCountItem, and passes only when the list stayed empty. BtnChuLi_Click does the repair: it
' adds missing bills to pub_qdk first, so that quota rows inserted into pub_dek afterwards find
' their parent bill number present.
Imports SqlDB
Public Class CheckQdDeForm

    ''' <summary>
    ''' BtnCalc stays hidden unless the caller passes isVisible as True, so only those callers can
    ''' accept the check with DialogResult OK.
    ''' </summary>
    Public Sub init(ByVal db As DbClass, ByVal isVisible As Boolean)
        g_db = db
        Me.BtnCalc.Visible = isVisible
    End Sub


    ''' <summary>
    ''' Appends messages to ListBoxCheck without clearing it, so calling twice shows the findings
    ''' twice and makes the second call fail. A failed main query returns False at once, before the
    ''' later checks run.
    ''' </summary>
    Public Function Check() As Boolean
        Dim strSql As String
        Dim dSet As DataSet
        Dim i As Integer
        Dim cmode As Integer


        ' A failed or empty prj_project query yields -1, and -1 is not 0, so in that case the
        ' single combined query in the Else branch runs.
        cmode = GetProInfoCaleMode()

        dSet = Nothing

        If cmode = 0 Then
            ' Lists '清单' detail rows whose qd_no has no match in pub_qdk, joined to pub_cpt_item
            ' for the component name shown in the message.
            strSql = "select b.name,a.qd_no,a.qd_name  from pub_cpt_item_detail a,pub_cpt_item b " _
                          & "where a.pid=b.id and a.property='清单' and  NOT EXISTS (select * from  pub_qdk c where a.qd_no=c.qd_no) order by b.name "
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
                Return False
            End If
            If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
                Me.ListBoxCheck.Items.Add("清单未入库的：")
                For i = 0 To dSet.Tables(0).Rows.Count - 1
                    Me.ListBoxCheck.Items.Add("构件名称：" & CType(dSet.Tables(0).Rows(i).Item(0), String) & "  清单编号：" & CType(dSet.Tables(0).Rows(i).Item(1), String) & "  清单名称：" & CType(dSet.Tables(0).Rows(i).Item(2), String))
                Next
            End If

            ' Quota rows reach their parent bill through parent_id = c.id. The NOT EXISTS does not
            ' link d and e, so a row is skipped when the parent's qd_no is anywhere in pub_qdk and
            ' its own qd_no is anywhere in pub_dek, under any fx_no.
            strSql = "select b.name,a.qd_no,a.qd_name  from pub_cpt_item_detail a,pub_cpt_item b ,pub_cpt_item_detail c " _
                   & "where a.pid=b.id and a.property='定额'and a.parent_id =c.id and  NOT EXISTS (select * from  pub_qdk d ,pub_dek e where c.qd_no=d.qd_no and a.qd_no=e.de_no) order by b.name  "
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
                Return False
            End If
            If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
                Me.ListBoxCheck.Items.Add("定额未入库的：")
                For i = 0 To dSet.Tables(0).Rows.Count - 1
                    Me.ListBoxCheck.Items.Add("构件名称：" & CType(dSet.Tables(0).Rows(i).Item(0), String) & "  定额编号：" & CType(dSet.Tables(0).Rows(i).Item(1), String) & "  定额名称：" & CType(dSet.Tables(0).Rows(i).Item(2), String))
                Next
            End If

            ' For '措施' rows, parent_id is compared with pub_qdk.qd_no itself and not with a detail
            ' id. That is why column 3 is shown as the measure bill number.
            strSql = "select b.name,a.qd_no,a.qd_name,a.parent_id  from pub_cpt_item_detail a,pub_cpt_item b  where a.pid=b.id and a.property='措施'and  NOT EXISTS (select * from  pub_qdk d ,pub_dek e where a.parent_id=d.qd_no and a.qd_no=e.de_no)  order by b.name  "
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
                Return False
            End If
            If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
                Me.ListBoxCheck.Items.Add("措施定额未入库的：")
                For i = 0 To dSet.Tables(0).Rows.Count - 1
                    Me.ListBoxCheck.Items.Add("构件名称：" & CType(dSet.Tables(0).Rows(i).Item(0), String) & "  措施清单编号：" & CType(dSet.Tables(0).Rows(i).Item(3), String) & "  定额编号：" & CType(dSet.Tables(0).Rows(i).Item(1), String) & "  定额名称：" & CType(dSet.Tables(0).Rows(i).Item(2), String))
                Next
            End If


        Else

            ' In any mode other than 0, the property is not filtered, and parent_id is treated as
            ' a bill number for every detail row.
            strSql = "select b.name,a.qd_no,a.qd_name,a.parent_id  from pub_cpt_item_detail a,pub_cpt_item b  where a.pid=b.id and  NOT EXISTS (select * from  pub_qdk d ,pub_dek e where a.parent_id=d.qd_no and a.qd_no=e.de_no)  order by b.name  "
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表不成功！") = False Then
                Return False
            End If
            If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
                Me.ListBoxCheck.Items.Add("定额未入库的：")
                For i = 0 To dSet.Tables(0).Rows.Count - 1
                    Me.ListBoxCheck.Items.Add("构件名称：" & CType(dSet.Tables(0).Rows(i).Item(0), String) & "  定额编号：" & CType(dSet.Tables(0).Rows(i).Item(1), String) & "  定额名称：" & CType(dSet.Tables(0).Rows(i).Item(2), String))
                Next
            End If
        End If


        If Not dSet Is Nothing Then
            dSet.Dispose()
            dSet = Nothing
        End If

        ' These two checks ignore their own query failures and only add to the list, so they never
        ' stop Check from returning.
        CheckNoQdDe()
        CheckCountItem()

        ' Any message from any of the checks, even a section header, makes the result False.
        If ListBoxCheck.Items.Count = 0 Then
            Return True
        End If
        Return False

    End Function

    '检查有没有设置计算项目的
    Private Sub CheckCountItem()
        Dim strSql As String = "select b.name,a.qd_no,a.qd_name,a.countitem  from pub_cpt_item_detail a ,pub_cpt_item b where a.pid=b.id "
        Dim dset As DataSet = Nothing
        Dim dR As DataRow
        Dim bAdd As Boolean

        g_db.SqlParameters.Clear()
        ' The return value is ignored. If the query fails and dset is Nothing, nothing is listed.
        g_db.QueryInterfacePara(strSql, dset, "查询计算项目出错")
        If Not dset Is Nothing Then
            If dset.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            bAdd = False
            For Each dR In dset.Tables(0).Rows
                If IsDBNull(dR.Item("countitem")) OrElse CType(dR.Item("countitem"), String) = "" Then
                    If Not bAdd Then
                        Me.ListBoxCheck.Items.Add("未添加计算项目的：")
                        bAdd = True
                    End If

                    Me.ListBoxCheck.Items.Add("构件名称：" & CType(dR.Item(0), String) & "  项目编号：" & CType(dR.Item(1), String) & "项目名称：" & CType(dR.Item(2), String))

                End If
            Next

            dset.Dispose()
            dset = Nothing
        End If

    End Sub


    '检查到定额到才能定额的时候，没有添加清单定额
    Private Sub CheckNoQdDe()
        Dim strSql As String = "select a.name,a.descript from pub_cpt_item a , pub_cpt_class c where a.pid=c.id and c.typename<>'房间'and NOT EXISTS (select * from pub_cpt_item_detail b where a.id=b.pid)  order by a.pid,a.id "
        Dim dset As DataSet = Nothing
        Dim dR As DataRow
        Dim bAdd As Boolean

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, dset, "查询计算项目出错")
        If Not dset Is Nothing Then
            If dset.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            bAdd = False
            For Each dR In dset.Tables(0).Rows
                If Not bAdd Then
                    Me.ListBoxCheck.Items.Add("未添加清单定额的构件：")
                    bAdd = True
                End If

                Me.ListBoxCheck.Items.Add("构件名称：" & CType(dR.Item(0), String) & "  构件描述：" & CType(dR.Item(1), String))

            Next

            dset.Dispose()
            dset = Nothing
        End If
    End Sub


    Private Sub BtnOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOut.Click
        ' Choosing No lets the caller tell that the user left with problems unresolved.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds codes to the library in three passes: missing bills, then quota rows under bills, then
    ''' measure rows. Each pass re-runs its own Check query, so rows that were fixed earlier are not
    ''' selected again. Any query failure exits at once and leaves the earlier inserts in place.
    ''' </summary>
    Private Sub BtnChuLi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChuLi.Click
        Dim dSet As DataSet
        Dim fb_id As Integer
        Dim fb_name As String
        Dim qdk_orderid As Integer
        Dim strSql As String
        Dim i As Integer

        dSet = Nothing

        ' The pub_fb row with the lowest id becomes the section for every new bill. With an empty
        ' table, fb_id 1 and a placeholder name are used, and no pub_fb row is created.
        strSql = "select id ,name from pub_fb order by id  "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Exit Sub
        End If
        If dSet Is Nothing OrElse dSet.Tables(0).Rows.Count = 0 Then
            fb_id = 1
            fb_name = "清单定额异常添加的分部"
        Else
            fb_id = dSet.Tables(0).Rows(0).Item(0)
            fb_name = dSet.Tables(0).Rows(0).Item(1)
        End If


        ' DISTINCT covers number, name and unit together. The same qd_no with two different names
        ' therefore yields two rows and two inserts.
        strSql = "select distinct a.qd_no,a.qd_name,qd_dw  from pub_cpt_item_detail a where a.property='清单' and  NOT EXISTS (select * from  pub_qdk c where a.qd_no=c.qd_no) "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Exit Sub
        End If
        If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
            ' The order id is read once and then counted up locally. For example, a current max of
            ' 7 gives 8, 9 and 10 to three new bills.
            qdk_orderid = Me.GetNextPub_qdk_orderid(fb_id)
            For i = 0 To dSet.Tables(0).Rows.Count - 1
                Insert_pub_qdk(fb_id, 0, CType(dSet.Tables(0).Rows(i).Item("qd_no"), String), _
                                CType(dSet.Tables(0).Rows(i).Item("qd_name"), String), CType(dSet.Tables(0).Rows(i).Item("qd_dw"), String), qdk_orderid)
                qdk_orderid += 1
            Next
        End If

        ' Column 3 is the parent bill number c.qd_no. Rows are not restricted to one parent, so
        ' one bill can appear in many rows.
        strSql = "select distinct a.qd_no,a.qd_name,a.qd_dw,c.qd_no  from pub_cpt_item_detail a,pub_cpt_item_detail c where  a.property='定额'and a.parent_id =c.id and  NOT EXISTS (select * from  pub_qdk d ,pub_dek e where c.qd_no=d.qd_no and a.qd_no=e.de_no) "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Exit Sub
        End If
        If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
            For i = 0 To dSet.Tables(0).Rows.Count - 1
                ' Creates a parent bill that has no name or unit when it is missing, with is_cs 0.
                ' The next row with the same parent then finds it and skips this step.
                If IsHaveThisQdno(CType(dSet.Tables(0).Rows(i).Item(3), String)) = False Then
                    qdk_orderid = Me.GetNextPub_qdk_orderid(fb_id)
                    Insert_pub_qdk(fb_id, 0, CType(dSet.Tables(0).Rows(i).Item(3), String), _
                                   "", "", qdk_orderid)
                End If
                '插入清单定额下的定额
                Dim order_dek As Integer = GetNextPub_dek_orderid(CType(dSet.Tables(0).Rows(i).Item(3), String))
                ' The parent bill number goes in as fx_no. The order id is read again for each
                ' row, so consecutive quotas under one bill get max+1 after each insert.
                Insert_pub_dek(CType(dSet.Tables(0).Rows(i).Item(3), String), CType(dSet.Tables(0).Rows(i).Item("qd_no"), String), CType(dSet.Tables(0).Rows(i).Item("qd_name"), String), CType(dSet.Tables(0).Rows(i).Item("qd_dw"), String), order_dek)
            Next
        End If


        strSql = "select distinct a.qd_no,a.qd_name,a.qd_dw,a.parent_id  from pub_cpt_item_detail a  where a.property='措施'and  NOT EXISTS (select * from  pub_qdk d ,pub_dek e where a.parent_id=d.qd_no and a.qd_no=e.de_no) "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Exit Sub
        End If
        If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count <> 0 Then
            For i = 0 To dSet.Tables(0).Rows.Count - 1
                If IsHaveThisQdno(CType(dSet.Tables(0).Rows(i).Item(3), String)) = False Then
                    qdk_orderid = Me.GetNextPub_qdk_orderid(fb_id)
                    ' Measure parents are created with is_cs 1, which is how they differ from the
                    ' ordinary bills made above.
                    Insert_pub_qdk(fb_id, 1, CType(dSet.Tables(0).Rows(i).Item(3), String), _
                                   "", "", qdk_orderid)
                End If
                '插入清单定额下的定额
                Dim orderde As Integer = GetNextPub_dek_orderid(CType(dSet.Tables(0).Rows(i).Item(3), String))
                Insert_pub_dek(CType(dSet.Tables(0).Rows(i).Item(3), String), CType(dSet.Tables(0).Rows(i).Item("qd_no"), String), CType(dSet.Tables(0).Rows(i).Item("qd_name"), String), CType(dSet.Tables(0).Rows(i).Item("qd_dw"), String), orderde)
            Next
        End If


        ' The form closes without setting DialogResult, so the caller sees the dialog's default
        ' result and not OK.
        MsgBox("处理后的清单所属的分部名称是：" & fb_name & vbCrLf & "请自行处理", MsgBoxStyle.OkOnly, "自行添加编号入库完成")
        Me.Close()

    End Sub

    Private Sub Insert_pub_fb(ByVal id As Integer, ByVal name As String, ByVal orderid As Integer)
        ' The values are bound by position, so the order of the Add calls must match the column
        ' order of pub_fb.
        Dim strSql As String = "insert into pub_fb values(?,?,?) "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(strSql, True, "插入分部表出错", CommandType.Text)
    End Sub

    Private Sub Insert_pub_qdk(ByVal fb_id As Integer, ByVal is_cs As Integer, ByVal qd_no As String, ByVal qd_name As String, ByVal qd_dw As String, _
                               ByVal orderid As Integer)
        ' Twelve positional values. The second is always 10000, positions 4 to 7 and 11 are empty
        ' strings, and orderid is last, so this must stay in step with pub_qdk's column layout.
        Dim strSql As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?) "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fb_id)
        g_db.SqlParameters.Add(10000)
        g_db.SqlParameters.Add(is_cs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(qd_no)
        g_db.SqlParameters.Add(qd_name)
        g_db.SqlParameters.Add(qd_dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(strSql, True, "插入公共清单库出错", CommandType.Text)
    End Sub

    Private Sub Insert_pub_dek(ByVal fx_no As String, ByVal de_no As String, ByVal de_name As String, ByVal de_dw As String, _
                      ByVal orderid As Integer)
        ' Fourteen positional values: fx_no first, four pairs of 0 and empty string, then number,
        ' name, unit, an empty string and orderid.
        Dim strSql As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fx_no)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(de_no)
        g_db.SqlParameters.Add(de_name)
        g_db.SqlParameters.Add(de_dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(strSql, True, "插入公共定额库出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' A failed query also returns False. The callers then insert the bill, so an error can lead to
    ''' a second row with the same qd_no.
    ''' </summary>
    Private Function IsHaveThisQdno(ByVal qd_no As String) As Boolean
        Dim dSet As DataSet = Nothing
        Dim strSql As String

        strSql = "select * from pub_qdk where qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If g_db.QueryInterfacePara(strSql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Return False
        End If
        If dSet Is Nothing OrElse dSet.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            dSet.Dispose()
            dSet = Nothing
            Return True
        End If
    End Function

    Private Function GetNextPub_qdk_orderid(ByVal fb_id As Integer) As Integer
        ' MAX returns NULL when the section has no bills yet, which the IsDBNull test turns into
        ' 1. A query failure also gives 1.
        Dim strsql As String = "select max(orderid) from pub_qdk where pid= ?"
        Dim dSet As DataSet = Nothing
        Dim id As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fb_id)
        If g_db.QueryInterfacePara(strsql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Return 1
        End If

        If dSet Is Nothing OrElse dSet.Tables(0).Rows.Count = 0 OrElse IsDBNull(dSet.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            id = CInt(dSet.Tables(0).Rows(0).Item(0)) + 1
            dSet.Dispose()
            dSet = Nothing
            Return id
        End If
    End Function

    Private Function GetNextPub_dek_orderid(ByVal qd_no As String) As Integer
        ' The numbering is per bill number, fx_no, so each bill's quotas count from 1 on their
        ' own.
        Dim strsql As String = "select max(orderid) from pub_dek where fx_no= ?"
        Dim dSet As DataSet = Nothing
        Dim id As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If g_db.QueryInterfacePara(strsql, dSet, "查询计算结果表的定额号不成功！") = False Then
            Return 1
        End If

        If dSet Is Nothing OrElse dSet.Tables(0).Rows.Count = 0 OrElse IsDBNull(dSet.Tables(0).Rows(0).Item(0)) Then
            Return 1
        Else
            id = CInt(dSet.Tables(0).Rows(0).Item(0)) + 1
            dSet.Dispose()
            dSet = Nothing
            Return id
        End If
    End Function


    Private Sub BtnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalc.Click

        ' Setting DialogResult on a modal form closes it and hands OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click

        ' Closes without setting DialogResult.
        Me.Close()
    End Sub

    Private Function GetProInfoCaleMode() As Integer
        ' Only the first row's mode is used. dSet starts as a new DataSet, so Tables(0) is read
        ' without a Nothing check.
        Dim strSql As String = "select mode from prj_project"
        Dim dSet As New DataSet

        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dSet, "查询当前工程算量模式出错！") = False Then
            Return -1
        End If
        If dSet.Tables(0).Rows.Count = 0 Then
            Return -1
        Else
            ' The value is converted implicitly to Integer, so a NULL mode would make this
            ' conversion fail.
            Return dSet.Tables(0).Rows(0).Item(0)
        End If

    End Function

End Class
