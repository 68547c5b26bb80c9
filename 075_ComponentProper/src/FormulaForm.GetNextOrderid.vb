' Helpers that work out the next id, order id and Q/D number by querying pub_cpt_formula and
' pub_cpt_gj through the shared g_db object, renumber order ids, and back a few buttons of the
' form. Every database helper clears g_db.SqlParameters and then adds its own values in the order
' of the ? placeholders, because the parameter list is shared state reused by every call. Most
' "next" helpers take a MAX over a column and add one, falling back to 1 when the query returns no
' row or a NULL. ForUp_Click chains these pieces: it reads two order ids, swaps them, reloads the
' grid and reselects the moved row.
Imports SqlDbOperating
Imports CommonLib
Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

#Region "通用函数"
    ''获取最大的序号条目（删除用户组后新增加用户组使用此函数）
    Private Function GetPub_cpt_gjNextOrderid() As Integer
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select max(orderid) from pub_cpt_gj"

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        ' MAX over an empty table still returns one row holding NULL, so this check is what yields
        ' 1 on a fresh table; with a highest orderid of 7 the result is 8.
        If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows.Item(0).Item(0)) + 1
        End If

    End Function

    ''' <summary>
    ''' Removes every row whose parent_id equals cid; the row whose own id is cid is not touched by
    ''' this statement.
    ''' </summary>
    Private Sub Delete_pub_cpt_formula(cid As Integer)
        Dim strSql As String = "delete from pub_cpt_formula where parent_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cid, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text)
    End Sub

    Private Sub BtnToEidt_Click(sender As Object, e As EventArgs) Handles BtnToEidt.Click
        Dim frm As ListEidt = New ListEidt()
        frm.ShowDialog()

        ' The dialog is modal, so these reloads run only after ListEidt closes, and they pick up
        ' whatever it changed.
        loadpub_cpt_gj()
        Load_ComboFb()
        load_pub_cpt_formula()
    End Sub

#Region "删除算式中【XXX】多余的字符串"
    ''' <summary>
    ''' Cuts out the first 【...】 segment, brackets included, and recurses until none is left;
    ''' "a【x】b【y】c" becomes "ab【y】c" and then "abc". str must not be Nothing. If the first 】 comes
    ''' before the first 【, as in "】a【b】", the string is left unchanged even though a later pair
    ''' exists.
    ''' </summary>
    Private Sub CutStr(ByRef str As String)
        If str.Contains("【") And str.Contains("】") Then
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                str = str.Substring(0, str.IndexOf("【"c)) + str.Substring(str.IndexOf("】"c) + 1)
                CutStr(str)
            End If
        End If
    End Sub
#End Region

#Region "获取下一个放样编号"
    ''' <summary>
    ''' Scans every qd_no with is_query=0 that contains "Q". It drops the first character, parses
    ''' the rest as an integer, keeps the maximum and returns maximum+1 with a "Q" prefix. For
    ''' example, Q01, Q07 and Q12 give "Q13".
    ''' </summary>
    Private Function GetNextQDNo() As String
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select qd_no from pub_cpt_formula where is_query=0"

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        ' An empty result starts the numbering at "Q01".
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return "Q01"
        Else
            Dim maxNum As Integer = 0
            Dim currentNum As Integer = 0
            For Each dr As DataRow In ds.Tables(0).Rows
                If dr IsNot Nothing AndAlso dr("qd_no") IsNot Nothing Then
                    ' CInt on the remaining text throws unless that text is numeric, so a value
                    ' such as "Q1a" stops the whole method.
                    Dim strNo As String = CStr(dr("qd_no"))
                    If Not String.IsNullOrWhiteSpace(strNo) AndAlso strNo.Contains("Q") Then
                        currentNum = CInt(strNo.Substring(1))
                        If IsNumeric(currentNum) AndAlso currentNum > maxNum Then
                            maxNum = currentNum
                        End If
                    End If
                End If
            Next

            maxNum = maxNum + 1
            ' Only a single-digit number gets a leading zero; both other branches just prepend
            ' "Q". So 4 gives "Q04", 13 gives "Q13" and 100 gives "Q100".
            If maxNum.ToString.Length = 1 Then
                Return "Q0" + maxNum.ToString
            ElseIf maxNum.ToString.Length = 2 Then
                Return "Q" + maxNum.ToString
            Else
                Return "Q" + maxNum.ToString
            End If
        End If
    End Function
#End Region

#Region "获取下一个套定额编号"
    ''' <summary>
    ''' Reads the same qd_no column as GetNextQDNo but counts only numbers that contain "D" and no
    ''' "Q". It returns the highest plus one, padded to two digits; D01 and D09 give "D10".
    ''' </summary>
    Private Function GetNextDENo() As String
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select qd_no from pub_cpt_formula where is_query=0"

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        ' With no rows at all the result is "D01", whatever Q numbers exist.
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return "D01"
        Else
            Dim maxNum As Integer = 0
            Dim currentNum As Integer = 0
            For Each dr As DataRow In ds.Tables(0).Rows
                If dr IsNot Nothing AndAlso dr("qd_no") IsNot Nothing Then
                    Dim strNo As String = CStr(dr("qd_no"))
                    ' A value containing both letters, such as "QD3", is left out here.
                    If Not String.IsNullOrWhiteSpace(strNo) AndAlso Not strNo.Contains("Q") AndAlso strNo.Contains("D") Then
                        currentNum = CInt(strNo.Substring(1))
                        If IsNumeric(currentNum) AndAlso currentNum > maxNum Then
                            maxNum = currentNum
                        End If
                    End If
                End If
            Next

            maxNum = maxNum + 1
            If maxNum.ToString.Length = 1 Then
                Return "D0" + maxNum.ToString
            ElseIf maxNum.ToString.Length = 2 Then
                Return "D" + maxNum.ToString
            Else
                Return "D" + maxNum.ToString
            End If
        End If
    End Function
#End Region

#Region "获取Q下面套的D数量，默认为1"
    ''' <summary>
    ''' Counts the rows with is_query=0 under parentId and returns the count as text. Zero children
    ''' and one child both give "1"; three children give "3".
    ''' </summary>
    Private Function GetDeCount(parentId As Integer) As String
        Dim ds As DataSet = Nothing
        ' parentId is an Integer, so it is concatenated into the SQL as plain digits rather than
        ' passed as a parameter.
        Dim strSql As String = "select qd_no from pub_cpt_formula where is_query=0 and parent_id=" + CStr(parentId)

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return CStr(1)
        Else
            Return CStr(ds.Tables(0).Rows.Count)
        End If
    End Function
#End Region

    ''获取序号号
    Private Function GetNextFormalid() As Integer
        ' Next primary key is MAX(id)+1; a highest id of 41 gives 42, and an empty table gives 1.
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select max(id) from pub_cpt_formula"

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
                Return 1
            Else
                Return CInt(ds.Tables(0).Rows.Item(0).Item(0)) + 1
            End If
        End If
    End Function

    ''获取Q+Q的当前序号
    Private Function GetExist_orderid(qd_no As String, qd_name As String) As Integer
        ' Sorting by orderid descending makes the first row the highest orderid among rows that
        ' match both qd_no and qd_name. -1 means no such row exists.
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select orderid from pub_cpt_formula where qd_no=? and qd_name=? and is_query=0 order by orderid desc"

        g_db.SqlParameters.Clear()

        g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(qd_name, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return -1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
                Return -1
            Else
                Return CInt(ds.Tables(0).Rows.Item(0).Item(0))
            End If
        End If
    End Function

    ''添加时获取下一个的序号（同Q+Q的序号，可以重复）
    Private Function GetNextFormal_orderid(pid As Integer) As Integer
        ' Performs no query: the order id handed back is the pid that was passed in.
        Return pid
    End Function

    ''获取相同Q+Q的当前序号
    Private Function GetCurrentFormal_orderid(pid As Integer) As Integer
        ' Reads the orderid of the single row with this id. A missing row and a NULL orderid both
        ' return 1, so neither can be told apart from a real orderid of 1.
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select orderid from pub_cpt_formula where id=? and is_query=0"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
                Return 1
            Else
                Return CInt(ds.Tables(0).Rows.Item(0).Item(0))
            End If
        End If
    End Function

    ''添加时获取同一父级下D的最大序号+1（同Q+Q的序号，可以重复）
    Private Function GetNextFormalDE_orderid(pid As Integer) As Integer
        ' Next orderid among the children of pid: children at 1, 2 and 5 give 6, and no children
        ' gives 1.
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select max(orderid) from pub_cpt_formula where parent_id=? and is_query=0"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
                Return 1
            Else
                Return CInt(ds.Tables(0).Rows.Item(0).Item(0)) + 1
            End If
        End If
    End Function

    ''大放样中添加和移动时获取套的D的最大序号
    Private Function GetNextFormaleQdDe_orderid(parent_id As Integer) As Integer
        ' Same query and fallback as GetNextFormalDE_orderid, keyed on parent_id.
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select max(orderid) from pub_cpt_formula where parent_id=? and is_query=0"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(parent_id, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(strSql, ds, Me.Name)

        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows.Item(0).Item(0)) Then
                Return 1
            Else
                Return CInt(ds.Tables(0).Rows.Item(0).Item(0)) + 1
            End If
        End If
    End Function

    Private Sub Insertpub_cpt_formula(id As Integer, pid As Integer, parentqdno As String, no As String, na As String, dw As String, proname As String, parentid As String, orderid As Integer, is_cs As Integer, is_insert As Boolean)
        ' is_query is written as the literal 0, so there are 14 columns but 13 placeholders. The
        ' Add calls below must follow exactly the placeholder order, because ? parameters bind by
        ' position.
        Dim strSql As String = "Insert into pub_cpt_formula(id,pid,qd_no,qd_name,qd_dw,qd_formula,qd_value,proname,is_query,is_cs,parent_id,parent_qd_no,orderid,is_insert) values(?,?,?,?,?,?,?,?,0,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(na, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(dw, Nothing, Nothing, Nothing)
        ' qd_formula and qd_value start out as empty strings.
        g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(proname, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(is_cs, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(parentid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(parentqdno, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(orderid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(is_insert, Nothing, Nothing, Nothing)

        g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text)
    End Sub

    ''' <summary>
    ''' Selects the rows whose id equals pid, sorted by orderid, and rewrites their orderid as 1, 2,
    ''' 3... with one update per row.
    ''' </summary>
    Private Sub Updatepub_cpt_formula_Orderid(pid As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select * from pub_cpt_formula where id=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        ' If the query fails or returns no DataSet, nothing is renumbered.
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If Not ds Is Nothing Then
                strSql = "update pub_cpt_formula set orderid=? where id=?"
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(i + 1, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"), Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text)
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renumbers all children of pid to 1..n while keeping their current order; orderids 2, 5 and 9
    ''' become 1, 2 and 3.
    ''' </summary>
    Private Sub Updateqd_pub_cpt_formula_Orderid(pid As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select * from pub_cpt_formula where parent_id=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If Not ds Is Nothing Then
                strSql = "update pub_cpt_formula set orderid=? where id=?"
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(i + 1, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"), Nothing, Nothing, Nothing)
                    ' The first failed update ends the loop, so the remaining rows keep their old
                    ' orderids and the DataSet is not disposed on that path.
                    If Not g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text) Then
                        Exit Sub
                    End If
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same renumbering of the children of parent_id, except that a failed update does not stop the
    ''' loop: each later row is still updated.
    ''' </summary>
    Private Sub Updateqd_pub_cpt_formula_de_Orderid(parent_id As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select * from pub_cpt_formula where parent_id=? order by orderid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(parent_id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If Not ds Is Nothing Then
                strSql = "update pub_cpt_formula set orderid=? where id=?"
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(i + 1, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"), Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text)
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If
    End Sub

#End Region


    Private Sub ButQdDeFrom_Click(sender As Object, e As EventArgs) Handles ButQdDeFrom.Click
        Static gc As Integer = 180
        ' The panel state is flipped first, so the caption and cursor below describe the new
        ' state.
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
        ButQdDeFrom.Text = IIf(SplitContainer1.Panel2Collapsed, "自由放样", "往其它放样复制套定额")
        ButQdDeFrom.Cursor = IIf(SplitContainer1.Panel2Collapsed, Cursors.PanWest, Cursors.PanEast)
    End Sub

    ''粘贴测试
    Private Sub FormulaIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New FormulaCopy()
        ' FormulaCopy receives a reference to this form before it is shown modally.
        frm.FForm = Me
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Moves the current grid row above the nearest earlier row whose column 5 does not contain
    ''' "Q". Rows marked with "Q" can neither be moved nor serve as the target.
    ''' </summary>
    Private Sub ForUp_Click(sender As Object, e As EventArgs) Handles ForUp.Click
        If grdQdDe.CurrentRow Is Nothing Then
            Return
        End If
        If grdQdDe.CurrentRow.Index = 0 Then
            Return
        End If

        ' The column index is kept so that the same cell can be selected again after the grid is
        ' reloaded.
        Dim rowMoveFrom As Integer = grdQdDe.CurrentCell.RowIndex
        Dim rowMoveFromColumn As Integer = grdQdDe.CurrentCell.ColumnIndex

        Dim rowMoveFromId As Integer = CInt(grdQdDe.CurrentRow.Cells(0).Value)
        Dim rowMoveFromQdNo As String = CStr(grdQdDe.CurrentRow.Cells(3).Value)

        If CStr(grdQdDe.CurrentRow.Cells(5).Value).Contains("Q") Then
            Return
        End If

        Dim rowMoveToIndex As Integer = -1
        ' Walks upward and skips "Q" rows. With rows 0 (D), 1 (Q) and 2 (D, current), the target
        ' is row 0.
        For r As Integer = rowMoveFrom - 1 To 0 Step -1
            If CStr(grdQdDe.Rows(r).Cells(5).Value).Contains("Q") Then
                Continue For
            End If
            rowMoveToIndex = r
            Exit For
        Next

        If rowMoveToIndex = -1 Then
            Return
        End If

        Dim rowMoveToId As Integer = CInt(grdQdDe.Rows(rowMoveToIndex).Cells(0).Value)
        ' The orderids come from the database rather than from the grid cells, so the swap uses
        ' the stored values.
        Dim fromOrderid As Integer = GetCurrentFormal_orderid(rowMoveFromId)
        Dim toOrderid As Integer = GetCurrentFormal_orderid(rowMoveToId)
        Dim strSql As String = "update pub_cpt_formula set orderid=? where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(toOrderid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(rowMoveFromId, Nothing, Nothing, Nothing)
        ' The move swaps the orderids of the moved row and the target row, so the moved row
        ' sorts ahead of the target. The second update runs only if the first succeeded.
        If g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text) Then
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(fromOrderid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(rowMoveToId, Nothing, Nothing, Nothing)
            If g_db.ExecSQLPara(strSql, True, Me.Name, CommandType.Text) Then
                ' Reloading rebuilds the grid, so the moved row is found again by its id in column
                ' 0 rather than by its old index.
                load_pub_cpt_formula()

                If grdQdDe.RowCount <= 0 Then
                    Return
                End If

                For r As Integer = 0 To grdQdDe.RowCount - 1
                    If CInt(grdQdDe.Rows(r).Cells(0).Value) = rowMoveFromId Then
                        grdQdDe.CurrentCell = grdQdDe.Rows(r).Cells(rowMoveFromColumn)
                        Return
                    End If
                Next

                ' Reached only when the moved id is not found in the reloaded grid.
                UpdateOrder()
            End If
        End If
    End Sub
End Class
