' Keeps a user-defined bill library in step across three grids: categories in grdZDY (pub_fb),
' bill items in grdQD (pub_qdk) and quota items in grdDE (pub_dek). Loading runs top-down. The
' current category row's id (column 0) filters the bill grid, and the current bill row's code
' (column 2) filters the quota grid, so a reload must follow any change of selection higher up.
' The system bill and quota trees are filled level by level as nodes expand. Double-clicking a
' leaf copies its system record into the public tables, reloads the grid and selects the row below
' the insertion point. Every statement goes through the shared g_db object, whose SqlParameters
' list is cleared and then filled in placeholder order.
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 绑定定额库
    ''' </summary>
    Private Sub LoadDek1(prerant As TreeNode)
        Dim dr As DataSet = Nothing
        Dim sql As String = ""
        Dim sectorno As Integer = 0

        ' The sector node's Name must hold its sector number; CInt throws on a non-numeric name,
        ' and the integer is then concatenated into the query text.
        sectorno = CInt(prerant.Name)
        sql = "select de_no,de_na,de_dw,islock,de_id from sys_dek where sector_no=" & sectorno
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, dr, "")
        ' With no rows the method returns before clearing, so the node keeps whatever children it
        ' already had.
        If dr.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' Clearing before refilling stops repeated expansions from adding the same quota items
        ' twice.
        prerant.Nodes.Clear()

        Try
            ' When MyCheck returns True, rows flagged islock = 1 take their code and name from
            ' GetSys_dekReCord instead of the list query. Otherwise every row is shown as listed.
            If WELSAVIOLockClass.MyCheck() = True Then
                Dim node As TreeNode = Nothing
                For i As Integer = 0 To dr.Tables(0).Rows.Count - 1
                    Dim denos, dena As String
                    Dim dw As String
                    denos = CStr(dr.Tables(0).Rows(i)("de_no"))
                    dena = CStr(dr.Tables(0).Rows(i)("de_na"))
                    Dim deid As Integer = CInt(dr.Tables(0).Rows(i)("de_id"))
                    dw = CStr(dr.Tables(0).Rows(i)("de_dw"))
                    ' Double spaces are removed from the unit because node text uses two spaces as
                    ' the field separator, for example "1-1  name  m3". The double-click handlers
                    ' cut the code at the first double space.
                    dw = dw.Replace("  ", "")

                    Dim deno As String = denos
                    Dim dename As String = dena

                    If CInt(dr.Tables(0).Rows(i)("islock")) = 1 Then
                        '绑定锁定表
                        Dim ds As DataSet = Nothing
                        GetSys_dekReCord(deid, ds)
                        ' If the record lookup yields Nothing, no node is added for that row and
                        ' the loop moves on.
                        If ds Is Nothing Then
                            Continue For
                        End If
                        deno = CStr(ds.Tables(0).Rows(0)("de_no"))
                        dename = CStr(ds.Tables(0).Rows(0)("de_na"))
                    End If

                    node = New TreeNode(deno & "  " & dename & "  " & dw)
                    ' The Tag holds de_id, which TreeViewDE_NodeMouseDoubleClick and
                    ' BtnAddde_Click read back with CInt.
                    node.Tag = CInt(dr.Tables(0).Rows(i)("de_id"))
                    prerant.Nodes.Add(node)
                Next

            Else
                Dim node As TreeNode = Nothing
                For i As Integer = 0 To dr.Tables(0).Rows.Count - 1
                    Dim denos, dena, dw As String
                    denos = CStr(dr.Tables(0).Rows(i)("de_no"))
                    dena = CStr(dr.Tables(0).Rows(i)("de_na"))
                    dw = CStr(dr.Tables(0).Rows(i)("de_dw"))
                    dw = dw.Replace("  ", "")
                    Dim deno As String = denos
                    Dim dename As String = dena
                    node = New TreeNode(deno & "  " & dename & "  " & dw)
                    node.Tag = CInt(dr.Tables(0).Rows(i)("de_id"))
                    prerant.Nodes.Add(node)
                Next

            End If
        Finally
        End Try

        dr.Dispose()
        dr = Nothing
    End Sub

    Private Sub Loadpub_fb()
        Dim dr As DataSet = Nothing
        Dim sql As String = ""
        ' The grid is cleared first, so a failed query or an empty table leaves the category grid
        ' empty.
        Me.grdZDY.Rows.Clear()
        sql = "select * from pub_fb order by orderid"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, dr, "查询自定义清单分类表不成功！") = False Then Return
        If dr Is Nothing Then Return
        If dr.Tables(0).Rows.Count = 0 Then Return
        Dim i As Integer = 0
        For i = 0 To dr.Tables(0).Rows.Count - 1
            ' Column 0 holds the category id, which LoadPub_qdk, the insert handlers and
            ' InsertDEModeQD read as the parent id pid. Column 2 holds the name.
            Me.grdZDY.Rows.Add(dr.Tables(0).Rows(i)("id"), dr.Tables(0).Rows(i)("orderid"), dr.Tables(0).Rows(i)("name"))
        Next
        dr.Dispose()
        dr = Nothing
    End Sub

    Private Sub LoadPub_qdk()
        ' The bill grid is emptied even when no category is current, so it never shows another
        ' category's items.
        Me.grdQD.Rows.Clear()
        If Me.grdZDY.CurrentRow Is Nothing Then
            Return
        End If
        Dim dr As DataSet = Nothing
        Dim sql As String = ""
        sql = "select * from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        ' Parameters go in placeholder order: the category id from column 0 first, then the
        ' measure flag from GetIscs.
        g_db.SqlParameters.Add(CInt(Me.grdZDY.CurrentRow.Cells(0).Value))
        g_db.SqlParameters.Add(GetIscs())
        If g_db.QueryInterfacePara(sql, dr, "查询公共清单库出错！") = False Then Return
        If dr.Tables(0).Rows.Count = 0 Then Return
        Dim i As Integer = 0
        For i = 0 To dr.Tables(0).Rows.Count - 1
            ' Column 0 keeps the stored orderid, used as the insertion anchor. Column 1 is a
            ' 1-based display sequence. Column 2 is the bill code that LoadPub_dek filters quota
            ' rows by.
            Me.grdQD.Rows.Add(CInt(dr.Tables(0).Rows(i)("orderid")), i + 1, CStr(dr.Tables(0).Rows(i)("qd_no")), CStr(dr.Tables(0).Rows(i)("qd_na")), CStr(dr.Tables(0).Rows(i)("dw")))
        Next
        ' In calculation mode 1 the code cell of the first row becomes current. Rows(0) exists
        ' because an empty result has already returned above.
        If CalcModeFlag = 1 Then
            Me.grdQD.CurrentCell = Me.grdQD.Rows(0).Cells(2)
        End If
        dr.Dispose()
        dr = Nothing
    End Sub
    Private Sub LoadPub_dek()
        Me.grdDE.Rows.Clear()
        If Me.grdQD.CurrentRow Is Nothing Then
            Return
        End If
        Dim dr As DataSet = Nothing
        Dim sql As String = ""
        ' Quota rows belong to a bill through fx_no, which equals the bill code in column 2 of the
        ' current bill row.
        sql = "select * from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(Me.grdQD.CurrentRow.Cells(2).Value))
        If g_db.QueryInterfacePara(sql, dr, "查询公共定额库出错！") = False Then Return
        If dr.Tables(0).Rows.Count = 0 Then Return
        Dim i As Integer = 0
        For i = 0 To dr.Tables(0).Rows.Count - 1
            ' Uses the same column layout as the bill grid: stored orderid, 1-based sequence,
            ' code, name and unit.
            Me.grdDE.Rows.Add(CInt(dr.Tables(0).Rows(i)("orderid")), i + 1, CStr(dr.Tables(0).Rows(i)("de_no")), CStr(dr.Tables(0).Rows(i)("de_na")), CStr(dr.Tables(0).Rows(i)("de_dw")))
        Next
        dr.Dispose()
        dr = Nothing
    End Sub

    ''' <summary>
    ''' 节点展开
    ''' </summary>
    Private Sub TreeViewQD_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeViewQD.AfterExpand
        If e.Node Is Nothing Then
            Return
        End If
        ' Each level of the bill tree is filled only when it is first expanded: level 0 loads
        ' divisions and level 1 loads bill items. Deeper nodes load nothing.
        If e.Node.Level = 0 Then
            LoadFbk(e.Node)
        ElseIf e.Node.Level = 1 Then
            LoadQdk(e.Node)
        End If
    End Sub

    Private Sub TreeViewDE_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeViewDE.AfterExpand
        If e.Node Is Nothing Then
            Return
        End If
        ' The quota tree has three lazy levels, sector, item and quota entries, so only level-3
        ' nodes are leaves that can be inserted.
        If e.Node.Level = 0 Then '专业分类
            LoadSector(e.Node) '专业
        ElseIf e.Node.Level = 1 Then
            LoadItem(e.Node) '子目
        ElseIf e.Node.Level = 2 Then
            LoadDek(e.Node) '定额库
        End If
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Addpub_fb()
        Loadpub_fb()
        ' Focuses the name cell of the last grid row so the user can type a name for the category,
        ' which Addpub_fb stored with an empty name.
        Me.grdZDY.CurrentCell = Me.grdZDY.Rows(Me.grdZDY.Rows.Count - 1).Cells(2)
    End Sub
    Private Sub Addpub_fb()
        Dim sql As String = ""
        Dim id As Integer = GetPub_fbNextid()
        Dim orderid As Integer = GetPub_fbNextOrderid()
        ' The insert has no column list, so the table's column order must match the values: id,
        ' empty name, orderid.
        sql = "insert into pub_fb values(?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "新增自定义清单类型表不成功！")
    End Sub

    '双击插入
    Private Sub TreeViewQD_NodeMouseDoubleClick(sender As Object, e As System.EventArgs) Handles TreeViewQD.NodeMouseDoubleClick
        If TreeViewQD.SelectedNode Is Nothing Then
            Return
        End If
        ' Only leaf nodes are bill items. Nodes with children are categories and are ignored.
        If TreeViewQD.SelectedNode.Nodes.Count <> 0 Then
            Return
        End If
        If Me.grdZDY.CurrentRow Is Nothing Then
            Return
        End If
        ' The leaf's Tag carries the system bill id used for every lookup below.
        Dim qdid As Integer = CInt(TreeViewQD.SelectedNode.Tag)
        Dim qddr As DataSet = Nothing

        GetSys_qdkReCord(qdid, qddr)

        If qddr Is Nothing Then
            Return
        End If
        If qddr.Tables Is Nothing Then
            Return
        End If
        If qddr.Tables(0).Rows.Count = 0 Then
            Return
        End If
        Dim qdDw As String = GetqdDW(qdid)
        ' A unit containing "/", "、" or "(" opens UniteDlg with the bill id and unit. Otherwise
        ' the unit goes straight into the form-level dw field, which InsertPub_qdk writes to the
        ' new row. This method does not assign dw in the dialog branch.
        If qdDw.Contains("/") = True Or qdDw.Contains("、") = True Or qdDw.Contains("(") = True Then
            Dim ciDlg As UniteDlg
            ciDlg = New UniteDlg
            ciDlg.qdid = qdid
            ciDlg.dw = qdDw
            ciDlg.ShowDialog()
            ciDlg.Dispose()
        Else '不含拆分单位的定额
            dw = qdDw
        End If

        '获取新编码
        Dim pubqdno As String = GetPub_qdkNextqdno(CStr(qddr.Tables(0).Rows(0)("qd_no")))
        '是否措施
        Dim iscs As Integer = GetIscs()
        '获取OrderId
        Dim orderid As Integer = 0
        Dim insertindex As Integer '插入项的下一行索引
        ' The current bill row's stored orderid is the anchor for the new row. With no current row
        ' the anchor is 0 and insertindex is -1, so row 0 is selected after the reload.
        If Me.grdQD.CurrentRow Is Nothing Then
            orderid = 0
            insertindex = -1
        Else
            orderid = CInt(Me.grdQD.CurrentRow.Cells(0).Value)
            insertindex = Me.grdQD.CurrentRow.Index
        End If
        '插入
        InsertPub_qdk(CInt(Me.grdZDY.CurrentRow.Cells(0).Value), CInt(qddr.Tables(0).Rows(0)("qd_id")), iscs, orderid)
        '插入公共项目特征
        AddSys_qd_xmtz2(pubqdno)

        LoadSys_qd_xmtz2()
        LoadPub_qdk()

        ' The row below the previous current row is selected; for example, a current row at index
        ' 3 selects row 4, column 1.
        Me.grdQD.CurrentCell = Me.grdQD.Rows(insertindex + 1).Cells(1)
    End Sub

    '插入
    Private Sub InsertPub_qdk(pid As Integer, qdid As Integer, iscs As Integer, orderid As Integer)
        ' UpdatePub_qdkOrderid is called with the anchor orderid before the insert. The new row is
        ' then stored as orderid + 1, so anchor 5 gives 6.
        UpdatePub_qdkOrderid(pid, iscs, orderid)
        Dim sql As String = ""

        Dim qddr As DataSet = Nothing

        GetSys_qdkReCord(qdid, qddr)
        Dim pubqdno As String = GetPub_qdkNextqdno(CStr(qddr.Tables(0).Rows(0)("qd_no")))

        If qddr Is Nothing Then
            Return
        End If
        ' Twelve positional values are copied from the system record, with the new public code,
        ' the form-level dw unit and the shifted orderid.
        sql = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_id"))
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("zy_no"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("zy_na"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("fb_no"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("fb_na"))
        g_db.SqlParameters.Add(pubqdno)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_na"))
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_sx"))
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sql, True, "保存公共清单库出错")

        Dim insertindex As Integer = 0
        ' The grid row is also inserted directly below the current row. The double-click caller
        ' reloads the grid afterwards, which replaces this row with the database contents.
        If Me.grdQD.CurrentRow Is Nothing Then
            Me.grdQD.Rows.Add(orderid + 1, 1, pubqdno, qddr.Tables(0).Rows(0)("qd_na"), dw)
            insertindex = -1
        Else
            Dim rowvalue(4) As Object
            rowvalue(0) = orderid + 1
            rowvalue(1) = orderid + 1
            rowvalue(2) = pubqdno
            rowvalue(3) = qddr.Tables(0).Rows(0)("qd_na")
            rowvalue(4) = dw
            Me.grdQD.Rows.Insert(Me.grdQD.CurrentRow.Index + 1, rowvalue)
            insertindex = Me.grdQD.CurrentRow.Index
        End If
        Me.grdQD.CurrentCell = Me.grdQD.Rows(insertindex + 1).Cells(1)
    End Sub

    Private Sub BtnAddqd_Click1(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Unlike InsertPub_qdk, this appends at the end using GetPub_qdkNextOrderid and takes the unit
    ''' as a parameter instead of the form field. It returns quietly when the system record is
    ''' missing or empty.
    ''' </summary>
    Private Sub AddPub_qdk(pid As Integer, qdid As Integer, iscs As Integer, dw As String)
        Dim sql As String = ""
        Dim qdno As String
        Dim pubqdno As String
        Dim qddr As DataSet = Nothing

        '将清单库数据插入到公共清单库中
        GetSys_qdkReCord(qdid, qddr)
        If qddr Is Nothing Then
            Return
        End If
        If qddr.Tables(0).Rows.Count = 0 Then
            Return
        End If
        qdno = CStr(qddr.Tables(0).Rows(0)("qd_no"))
        pubqdno = GetPub_qdkNextqdno(qdno)
        '获取OrderId
        Dim nextorderid As Integer = GetPub_qdkNextOrderid(pid, iscs)
        sql = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_id"))
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("zy_no"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("zy_na"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("fb_no"))
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("fb_na"))
        g_db.SqlParameters.Add(pubqdno)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_na"))
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qddr.Tables(0).Rows(0)("qd_sx"))
        g_db.SqlParameters.Add(nextorderid)
        g_db.ExecSQLPara(sql, True, "保存公共清单库出错")
        qddr.Dispose()
        qddr = Nothing
    End Sub

    Private Sub AddSys_qd_xmtz2(pubqdno As String)
        Dim tzname() As String = Nothing
        ' The new public code is mapped back to a system bill id, and that bill's qd_no is used to
        ' fetch its feature names. A missing record or name array ends the method without
        ' inserting.
        Dim qdid As Integer = GetSys_qdkid(pubqdno)
        Dim qddr As DataSet = Nothing
        GetSys_qdkReCord(qdid, qddr)
        If qddr Is Nothing Then
            Return
        End If
        Dim qdno As String = CStr(qddr.Tables(0).Rows(0)("qd_no"))
        '获取项目特征名称数组
        GetXmtzna(qdno, tzname)
        If tzname Is Nothing Then
            Return
        End If
        Dim sql As String = ""
        sql = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
        Dim tzdr As DataSet

        Dim orderid As Integer
        ' Each feature name gets its own orderid, fetched just before its insert, so names added
        ' in one pass take successive positions. Each stores an empty value and the form-level
        ' islook flag.
        For i As Integer = 0 To tzname.Length - 1
            tzdr = Nothing
            orderid = Getcmtz_NextOrderid(pubqdno)
            GetSys_qd_xmtzReCord(pubqdno, tzname(i), tzdr)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubqdno)
            g_db.SqlParameters.Add(tzdr.Tables(0).Rows(0)("tz_id"))
            g_db.SqlParameters.Add(tzname(i))
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add(orderid)
            g_db.SqlParameters.Add(islook)
            g_db.ExecSQLPara(sql, True, "插入公共项目特征出错！")
        Next

    End Sub

    Private Sub TreeViewDE_NodeMouseDoubleClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewDE.NodeMouseDoubleClick
        If TreeViewDE.SelectedNode Is Nothing Then
            Return
        End If
        If TreeViewDE.SelectedNode.Nodes.Count <> 0 Then
            Return
        End If
        '定额库插入到定额库
        Dim id As Integer '定额id
        Dim qdid As Integer
        Dim denos As String '定额编码
        Dim insertindex As Integer '插入项的下一行索引
        ' In calculation mode 1 a bill row is created first through InsertDEModeQD, and the quota
        ' grid is reloaded for it before the anchor is read.
        If CalcModeFlag = 1 Then
            InsertDEModeQD()
            LoadPub_dek()
        End If
        ' The variable named qdid actually holds the current quota row's stored orderid, or 1 when
        ' the grid is empty. It is passed to InsertPub_dek as the insertion anchor.
        If Me.grdDE.CurrentRow Is Nothing Then
            qdid = 1
            insertindex = -1
        Else
            qdid = CInt(Me.grdDE.CurrentRow.Cells(0).Value)
            insertindex = Me.grdDE.CurrentRow.Index
        End If
        If Me.grdQD.CurrentRow Is Nothing Then
            Return
        End If
        Dim tt As String = TreeViewDE.SelectedNode.Text
        If tt = "" Then
            Return
        End If
        '保证de_no不会太长，不然入库时出错
        denos = tt.Substring(0, tt.IndexOf("  "))
        ' The new quota code is derived from the base code and the current bill code by
        ' CustomNextde_no before anything is stored.
        Dim newdeno As String = CustomNextde_no(denos, CStr(Me.grdQD.CurrentRow.Cells(2).Value))
        id = CInt(Me.TreeViewDE.SelectedNode.Tag)
        InsertPub_dek(CStr(Me.grdQD.CurrentRow.Cells(2).Value), id, newdeno, qdid)
        LoadPub_dek()
        Me.grdDE.CurrentCell = Me.grdDE.Rows(insertindex + 1).Cells(1)
        ' On the first tab in calculation mode 0, the bill code and the new current quota row's
        ' code, name and unit are passed to UpdateProCptItemDE. Setting CurrentCell just above
        ' made that row current.
        If TabCtr.SelectedIndex = 0 AndAlso CalcModeFlag = 0 Then
            UpdateProCptItemDE(CStr(Me.grdQD.CurrentRow.Cells(2).Value), CStr(Me.grdDE.CurrentRow.Cells(2).Value), CStr(Me.grdDE.CurrentRow.Cells(3).Value), CStr(Me.grdDE.CurrentRow.Cells(4).Value))
        End If
    End Sub

    Private Sub ListBoxSelDEK_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListBoxSelDEK.MouseDoubleClick


        If Me.ListBoxSelDEK.SelectedItem Is Nothing Then
            Return
        End If
        If Trim(Me.ListBoxSelDEK.SelectedItem.ToString).Length = 0 Then
            Return
        End If
        '定额库插入到定额库

        Dim id As Integer '定额id
        Dim qdid As Integer
        Dim denos As String '定额编码
        Dim insertindex As Integer '插入项的下一行索引
        If CalcModeFlag = 1 Then
            InsertDEModeQD()
            LoadPub_dek()
        End If
        If Me.grdDE.CurrentRow Is Nothing Then
            qdid = 1
            insertindex = -1
        Else
            qdid = CInt(Me.grdDE.CurrentRow.Cells(0).Value)
            insertindex = Me.grdDE.CurrentRow.Index
        End If
        If Me.grdQD.CurrentRow Is Nothing Then
            Return
        End If
        Dim tt As String = Me.ListBoxSelDEK.SelectedItem.ToString
        '保证de_no不会太长，不然入库时出错
        denos = tt.Substring(0, tt.IndexOf(" "))
        Dim newdeno As String = CustomNextde_no(denos, CStr(Me.grdQD.CurrentRow.Cells(2).Value))
        ' pyczdekCol is keyed by the list index as a string, so the list box items and the
        ' collection must stay index-aligned to give the right quota id.
        id = CInt(pyczdekCol.Item(CStr(Me.ListBoxSelDEK.SelectedIndex)))
        InsertPub_dek(CStr(Me.grdQD.CurrentRow.Cells(2).Value), id, newdeno, qdid)
        LoadPub_dek()
        Me.grdDE.CurrentCell = Me.grdDE.Rows(insertindex + 1).Cells(1)
        If TabCtr.SelectedIndex = 0 AndAlso CalcModeFlag = 0 Then
            UpdateProCptItemDE(CStr(Me.grdQD.CurrentRow.Cells(2).Value), CStr(Me.grdDE.CurrentRow.Cells(2).Value), CStr(Me.grdDE.CurrentRow.Cells(3).Value), CStr(Me.grdDE.CurrentRow.Cells(4).Value))
        End If
    End Sub

    Private Sub InsertDEModeQD()
        If Me.grdZDY.CurrentRow Is Nothing Then
            ' Without a current category there is no parent id for the new bill row, so the user
            ' is told and nothing is inserted.
            MsgBox("分部名称不能为空", MsgBoxStyle.Information, "提示信息")
            Return
        End If
        InsertCaleModeQd(CInt(Me.grdZDY.CurrentRow.Cells(0).Value))
        LoadPub_qdk()
        ' Selecting the last row's code cell makes the bill just created current, so the following
        ' quota insert attaches to it.
        Me.grdQD.CurrentCell = Me.grdQD.Rows(Me.grdQD.Rows.Count - 1).Cells(2)
    End Sub

    Private Sub BtnAddde_Click(sender As Object, e As EventArgs)
        If TreeViewDE.SelectedNode Is Nothing Then
            Return
        End If
        If TreeViewDE.SelectedNode.Nodes.Count > 0 Then
            Return
        End If
        If Me.grdQD.CurrentRow Is Nothing Then
            Return
        End If
        Dim deid As Integer
        Dim denos As String '定额编码
        '保证de_no不会太长，不然入库时出错
        Dim tt As String = Me.TreeViewDE.SelectedNode.Text
        denos = tt.Substring(0, tt.IndexOf("  "))
        deid = CInt(Me.TreeViewDE.SelectedNode.Tag)
        '判断同一个清单下编码重复性
        If IsRepeatDeno(denos, CStr(Me.grdQD.CurrentRow.Cells(2).Value)) = False Then
            AddPub_dek(CStr(Me.grdQD.CurrentRow.Cells(2).Value), deid)
            LoadPub_dek()
        Else
            MsgBox("定额编码重复！")
            Return
        End If
        ' AddPub_dek appends using the next orderid, so the new quota is expected as the last grid
        ' row.
        Me.grdDE.CurrentCell = Me.grdDE.Rows(Me.grdDE.Rows.Count - 1).Cells(1)
    End Sub

    Private Sub AddPub_dek(fxno As String, deid As Integer)
        Dim sql As String
        Dim sj_dr As DataSet = Nothing
        GetSys_dekReCord(deid, sj_dr)
        If sj_dr Is Nothing Then
            Return
        End If
        Dim orderid As Integer = GetPub_dekNextOrderid(fxno)
        ' Fourteen positional values copy the system quota's chapter, sector, item and quota
        ' fields, followed by the next orderid under this bill.
        sql = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("chapter_no"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("chapter"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("sector_no"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("sector"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("item_no"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("item"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("item_id"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("de_id"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("de_no"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("de_na"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("de_dw"))
        g_db.SqlParameters.Add(sj_dr.Tables(0).Rows(0)("de_sx"))
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "保存公共定额库出错")

        ' After the quota row is stored, detail rows and formula rows are created under the same
        ' bill code, using the system quota's code, name and unit.
        AddRepub_cpt_item_detail(fxno, CStr(sj_dr.Tables(0).Rows(0)("de_no")), CStr(sj_dr.Tables(0).Rows(0)("de_na")), CStr(sj_dr.Tables(0).Rows(0)("de_dw")))
        '添加基础定额时加载定额计算式
        Addpub_cpt_qdde_formula(fxno, CStr(sj_dr.Tables(0).Rows(0)("de_no")), CStr(sj_dr.Tables(0).Rows(0)("de_na")), CStr(sj_dr.Tables(0).Rows(0)("de_dw")))
        sj_dr.Dispose()
        sj_dr = Nothing
    End Sub

End Class
