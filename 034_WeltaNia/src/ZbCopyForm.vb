''' <summary>
''' Copies the indicator names and their count items from one indicator type to each checked target
''' type, replacing whatever the targets held. Load reads all types from pub_zb_type into two lookup
''' collections, fills the source combo from them, and lists every other type as a checkbox target.
''' Copy turns the chosen names back into ids. For each target it deletes that target's pub_zb_name
''' and pub_zb_countitem rows, then re-inserts the source rows with new ids computed as the table
''' maximum plus one. init must run before the form loads so the combo can preselect the source
''' type.
''' </summary>
Public Class ZbCopyForm
    ''' <summary>
    ''' Id of the type preselected as the copy source; set by init and looked up as a string key of
    ''' namecol when the combo is filled.
    ''' </summary>
    Public curid As Integer
    ''' <summary>
    ''' Type names keyed by the type id as text, in orderid order, so it serves both 1-based index
    ''' loops and id lookups.
    ''' </summary>
    Private namecol As New Collection
    ''' <summary>
    ''' Reverse map of type ids keyed by type name, used to turn combo and checklist text back into
    ''' ids.
    ''' </summary>
    Private idcol As New Collection
    Public Sub init(ByVal id As Integer)
        curid = id
    End Sub
    ''' <summary>
    ''' Order matters: the collections must be filled before the combo, and the checklist needs the
    ''' combo to have a selected item.
    ''' </summary>
    Private Sub ZbCopyForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call AddCol()
        Call LoadComboCptOur()
        Call LoadCheckedAimCpt()
    End Sub
    ''' <summary>
    ''' Rebuilds both collections from pub_zb_type; on a failed or empty query they stay empty, so
    ''' both lists below end up empty. A repeated type name or id would make Collection.Add throw on
    ''' the duplicate key.
    ''' </summary>
    Private Sub AddCol()
        namecol.Clear()
        idcol.Clear()
        Dim strSQL As String
        Dim rs As DataSet = Nothing
        strSQL = "select * from pub_zb_type order by orderid "
        With db
            .SqlParameters.Clear()
            If .QueryInterfacePara(strSQL, rs, "查询指标项目类型错误") = False Then Exit Sub
        End With
        If rs Is Nothing Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub

        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            namecol.Add(rs.Tables(0).Rows(i)("type"), rs.Tables(0).Rows(i)("id"))
            idcol.Add(rs.Tables(0).Rows(i)("id"), rs.Tables(0).Rows(i)("type"))
        Next
    End Sub
    Private Sub LoadComboCptOur()
        ComboCptOur.Items.Clear()
        Dim icount As Integer = namecol.Count
        For i As Integer = 1 To icount
            ComboCptOur.Items.Add(CStr(namecol(i)))
        Next
        ' Selects the entry whose key is curid; if curid is not among the loaded ids the keyed
        ' lookup throws.
        ComboCptOur.Text = namecol(CStr(curid))
    End Sub
    ''' <summary>
    ''' Lists every type except the one shown in the combo, all unchecked; the match is by name.
    ''' </summary>
    Private Sub LoadCheckedAimCpt()
        CheckedAimCpt.Items.Clear()
        Dim ss As String
        ' With no source selected the checklist stays empty, which later makes Copy report that
        ' there are no targets.
        If ComboCptOur.SelectedItem Is Nothing Then Exit Sub
        Dim ss1 As String = ComboCptOur.Text
        Dim icount As Integer = namecol.Count
        For i As Integer = 1 To icount
            ss = namecol(i)
            If ss <> ss1 Then
                CheckedAimCpt.Items.Add(ss, False)
            End If
        Next
    End Sub
    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonIsAll_Click(sender As Object, e As EventArgs) Handles ButtonIsAll.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next i
    End Sub

    Private Sub ButtonIsNot_Click(sender As Object, e As EventArgs) Handles ButtonIsNot.Click
        For i As Integer = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next i
    End Sub

    ''' <summary>
    ''' Changing the source rebuilds the target list, so earlier checks are lost.
    ''' </summary>
    Private Sub ComboCptOur_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboCptOur.SelectedIndexChanged
        Call LoadCheckedAimCpt()
    End Sub

    ''' <summary>
    ''' Needs at least one checked target and a selected source. EndProgress runs in Finally even
    ''' when the source id can't be resolved and the sub exits early, in which case no success
    ''' message appears.
    ''' </summary>
    Private Sub ButtonCopy_Click(sender As Object, e As EventArgs) Handles ButtonCopy.Click
        If CheckedAimCpt.CheckedItems.Count = 0 Then
            MsgBox("没有目标项目", , "信息")
            Exit Sub
        End If
        If ComboCptOur.SelectedItem Is Nothing Then Exit Sub
        Dim loading As New LoadingProgressClass
        Dim cid As Integer
        Try
            Dim aim As Object
            loading.StartProgress("正在复制数据")
            If idcol.Contains(ComboCptOur.Text) Then
                cid = idcol(ComboCptOur.Text)
            Else
                MsgBox("复制出错", , "信息")
                Exit Sub
            End If

            For Each aim In CheckedAimCpt.CheckedItems
                ' A checked name that doesn't map to an id is skipped silently.
                If idcol.Contains(aim.ToString) Then
                    Dim xx As Integer = idcol(aim.ToString)

                    Call CopyType(cid, xx)
                Else
                    Continue For
                End If
            Next


        Finally
            loading.EndProgress()
        End Try
        ' Shown once the loop completes; CopyType returns nothing to this handler.
        MsgBox("复制成功", , "信息")

    End Sub
    ''' <summary>
    ''' Here curid is the source type id, hiding the field, and id is the target. Target rows are
    ''' deleted first, so a source with no names leaves the target empty. Each source name is
    ''' inserted under the target, and its new id comes back through nextid to become zb_pid for the
    ''' copied count items. Example: source name 7 under type 3 is copied to type 5 as new id 42,
    ''' and its count items with zb_pid 7 and pid 3 are inserted with pid 5 and zb_pid 42.
    ''' </summary>
    Private Sub CopyType(ByVal curid As Integer, ByVal id As Integer)
        Dim strSQL As String
        Dim rs As DataSet = Nothing
        Dim rs1 As DataSet = Nothing

        Call Del_pub_zb_name_bypid(id)
        Call Del_pub_zb_countitem_bypid(id)

        strSQL = "select * from pub_zb_name where pid =? order by orderid "
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(curid)
            If .QueryInterfacePara(strSQL, rs, "查询指标名称出错") = False Then Exit Sub
        End With
        If rs Is Nothing Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim nextid, nextid1, nextid2 As Integer
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            Call ADD_pub_zb_name(nextid, id, rs.Tables(0).Rows(i)("name"), rs.Tables(0).Rows(i)("min_value"), rs.Tables(0).Rows(i)("max_value"))
            strSQL = "select * from pub_zb_countitem where zb_pid=?  and pid=? order by order_id"
            With db
                .SqlParameters.Clear()
                ' Count items are matched on both the source name id and the source type id.
                .SqlParameters.Add(rs.Tables(0).Rows(i)("id"))
                .SqlParameters.Add(rs.Tables(0).Rows(i)("pid"))
                ' A failed or empty count-item query only skips the items of this name; the name
                ' itself is already inserted.
                If .QueryInterfacePara(strSQL, rs1, "查询指标名称所属项目出错") = False Then Continue For
            End With
            If rs1 Is Nothing Then Continue For
            If rs1.Tables(0).Rows.Count = 0 Then Continue For
            For j As Integer = 0 To rs1.Tables(0).Rows.Count - 1
                ' nextid1 and nextid2 just receive the new count item's id and order number.
                Call Add_pub_zb_countitem(nextid1, nextid2, id, nextid, rs1.Tables(0).Rows(j)("countitem"), rs1.Tables(0).Rows(j)("gjname"))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Removes all names of a type; its count items are removed separately through their own pid
    ''' column.
    ''' </summary>
    Private Sub Del_pub_zb_name_bypid(ByVal pid As Integer)
        Dim strSQL As String
        strSQL = "Delete from pub_zb_name where pid =?"
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(pid)
            .ExecSQLPara(strSQL, True, "删除自定义清单类型表不成功！", CommandType.Text)
        End With
    End Sub
    Private Sub Del_pub_zb_countitem_bypid(ByVal pid As Integer)
        Dim strSQL As String
        strSQL = "Delete from pub_zb_countitem where pid =?"
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(pid)
            .ExecSQLPara(strSQL, True, "删除自定义清单类型表不成功！", CommandType.Text)
        End With
    End Sub
    ''' <summary>
    ''' Inserts one name row with columns in table order: id, pid, name, min_value, max_value,
    ''' orderid. The new id is passed back to the caller through nextid.
    ''' </summary>
    Private Sub ADD_pub_zb_name(ByRef nextid As Integer, ByVal pid As Integer, ByVal name As String, ByVal min_value As String, ByVal max_value As String)
        Dim strSQL As String
        Dim i As Integer
        nextid = Getpub_zb_name_Nextid()
        i = Getpub_zb_name_NextOrderid(pid)
        strSQL = "insert into pub_zb_name values(?,?,?,?,?,?)"
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(nextid)
            .SqlParameters.Add(pid)
            .SqlParameters.Add(name)
            .SqlParameters.Add(min_value)
            .SqlParameters.Add(max_value)
            .SqlParameters.Add(i)
            .ExecSQLPara(strSQL, True, "新增自定义清单类型表不成功！", CommandType.Text)
        End With

    End Sub
    ''' <summary>
    ''' The next id is max(id) + 1 over the whole table, or 1 when the table is empty and max
    ''' returns NULL; for example, a max of 41 gives 42. Each insert queries again, so ids within
    ''' one copy run climb by one.
    ''' </summary>
    Private Function Getpub_zb_name_Nextid() As Integer
        Dim strSQL As String
        Dim rs1 As DataSet = Nothing
        Dim lid As Integer
        strSQL = "select max(id) from pub_zb_name "
        With db
            .SqlParameters.Clear()
            .QueryInterfacePara(strSQL, rs1, "查询自定义清单类型表不成功！")
        End With
        If Convert.IsDBNull(rs1.Tables(0).Rows(0).Item(0)) = True Then
            lid = 1
        Else
            lid = CInt(rs1.Tables(0).Rows(0).Item(0)) + 1
        End If
        Getpub_zb_name_Nextid = lid

    End Function
    ''' <summary>
    ''' Same scheme, but ordering is per type: the first name added to an emptied target gets
    ''' orderid 1 and the next gets 2, so copied names follow the source's orderid sequence.
    ''' </summary>
    Private Function Getpub_zb_name_NextOrderid(ByVal pid As Integer) As Integer
        Dim strSQL As String
        Dim rs1 As DataSet = Nothing
        Dim lid As Integer
        strSQL = "select max(orderid) from pub_zb_name where pid=? "
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(pid)
            .QueryInterfacePara(strSQL, rs1, "查询自定义清单类型表不成功！")
        End With
        If Convert.IsDBNull(rs1.Tables(0).Rows(0).Item(0)) = True Then
            lid = 1
        Else
            lid = CInt(rs1.Tables(0).Rows(0).Item(0)) + 1
        End If
        Getpub_zb_name_NextOrderid = lid

    End Function

    ''' <summary>
    ''' Inserts one count item as id, pid (type), zb_pid (name), countitem, gjtype, order_id; the id
    ''' and order number go back through the ByRef parameters.
    ''' </summary>
    Private Sub Add_pub_zb_countitem(ByRef nextid As Integer, ByRef nextorderid As Integer, ByVal pid As Integer, ByVal zb_pid As Integer, ByVal countitem As String,
                                     ByVal gjtype As String)
        Dim strSQL As String

        nextid = Getpub_zb_countitem_Nextid()
        nextorderid = Getpub_zb_countitem_NextOrderid(zb_pid)

        strSQL = "insert into pub_zb_countitem values(?,?,?,?,?,?)"
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(nextid)
            .SqlParameters.Add(pid)
            .SqlParameters.Add(zb_pid)
            .SqlParameters.Add(countitem)
            .SqlParameters.Add(gjtype)
            .SqlParameters.Add(nextorderid)
            .ExecSQLPara(strSQL, True, "新增指标项目不成功！", CommandType.Text)
        End With
    End Sub
    Private Function Getpub_zb_countitem_Nextid() As Integer
        Dim strSQL As String
        Dim rs1 As DataSet = Nothing
        Dim lid As Integer
        strSQL = "select max(id) from pub_zb_countitem "
        With db
            .SqlParameters.Clear()
            .QueryInterfacePara(strSQL, rs1, "查询自定义清单类型表不成功！")
        End With
        If Convert.IsDBNull(rs1.Tables(0).Rows(0).Item(0)) = True Then
            lid = 1
        Else
            lid = CInt(rs1.Tables(0).Rows(0).Item(0)) + 1
        End If
        Getpub_zb_countitem_Nextid = lid

    End Function
    ''' <summary>
    ''' Order is counted per name, so the first count item under a freshly inserted name gets 1.
    ''' </summary>
    Private Function Getpub_zb_countitem_NextOrderid(ByVal zb_pid As Object) As Integer
        Dim strSQL As String
        Dim rs1 As DataSet = Nothing
        Dim lid As Integer
        strSQL = "select max(order_id) from pub_zb_countitem where zb_pid=? "
        With db
            .SqlParameters.Clear()
            .SqlParameters.Add(zb_pid)
            .QueryInterfacePara(strSQL, rs1, "查询自定义清单类型表不成功！")
        End With
        If Convert.IsDBNull(rs1.Tables(0).Rows(0).Item(0)) = True Then
            lid = 1
        Else
            lid = CInt(rs1.Tables(0).Rows(0).Item(0)) + 1
        End If
        Getpub_zb_countitem_NextOrderid = lid
    End Function
End Class
