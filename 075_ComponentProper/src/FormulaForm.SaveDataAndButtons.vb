' Handles editing, evaluating and deleting rows in the grdQdDe grid, and writes every change
' through the shared g_db object. Editing starts in grdQdDe_EditingControlShowing, which stores
' the cell's text box in CellEdit and hooks Cells_Keypress. The operator buttons then insert text
' at the caret through Btn_Click, and grdQdDe_CellEndEdit either evaluates the formula in SaveData
' or saves the row's other columns. Each database call clears g_db.SqlParameters and then adds
' values in the order the named SQL constant expects, so the order of the Add calls must match
' that query. Deleting a row renumbers order ids, reloads the grid and restores the selection.
Imports CommonLib.ComInterface
Imports SqlDbOperating.SqlPublicModule

Partial Public Class FormulaForm
    Inherits Form

    ''' <summary>
    ''' Looks up records tied to the current row's id, passing that id twice, and runs the delete
    ''' statement once for the first column of each returned row. Nothing else happens if the query
    ''' fails or returns no rows.
    ''' </summary>
    Private Sub BtnDellte_Click(sender As Object, e As EventArgs) Handles BtnDellte.Click
        If grdQdDe.CurrentRow Is Nothing OrElse GrdGjName.CurrentRow Is Nothing Then Exit Sub

        ' The cell position is captured before the grid is reloaded so the selection can be put
        ' back afterwards.
        Dim rowIdx As Integer = grdQdDe.CurrentCell.RowIndex
        Dim colIdx As Integer = grdQdDe.CurrentCell.ColumnIndex
        Dim ds As DataSet = Nothing
        Dim sql As String = SQL_CLGX_PUB_CPT_FORMULA_2

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
        If g_db.QueryInterfacePara(sql, ds, "CptFormula") Then
            If ds.Tables(0).Rows.Count <> 0 Then
                For idx = 0 To ds.Tables(0).Rows.Count - 1
                    sql = SQL_CLGX_PUB_CPT_FORMULA
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(ds.Tables(0).Rows(idx).Item(0))
                    g_db.ExecSQLPara(sql, True, "删除成功!")
                Next

                ' When CalcModeFlag is 1, the record is not looked up again and ordering is
                ' renumbered by the GrdGjName current row. Otherwise the record's pro value
                ' decides which renumbering routine runs.
                If Me.CalcModeFlag = 1 Then
                    '更新非定额
                    sql = SQL_UPDATE_CLGX_PUB_CPT_FORMULA_BY_ID
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                    g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                    g_db.ExecSQLPara(sql, True, "删除成功!")
                    Call Updatepub_cpt_formula_Orderid(CInt(GrdGjName.CurrentRow.Cells(0).Value))
                Else
                    '检查是否为定额计算
                    sql = SQL_CLGX_PUB_CPT_FORMULA_BY_ID
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                    ' ds is reused for this lookup. If the lookup fails or finds nothing, the
                    ' method leaves before load_pub_cpt_formula, so the grid is not reloaded.
                    If g_db.QueryInterfacePara(sql, ds, "CptFormula") = False OrElse ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

                    Dim pro As String = ds.Tables(0).Rows(0)("pro")
                    ' For "de" or "zm" the renumbering is keyed by the GrdGjName current row. Any
                    ' other pro value is keyed by the record's is_cs value.
                    If pro = "de" OrElse pro = "zm" Then
                        sql = SQL_UPDATE_CLGX_PUB_CPT_FORMULA_BY_ID
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                        g_db.ExecSQLPara(sql, True, "删除成功!")
                        Call Updateqd_pub_cpt_formula_Orderid(CInt(GrdGjName.CurrentRow.Cells(0).Value))
                    Else
                        '更新非定额
                        sql = SQL_UPDATE_CLGX_PUB_CPT_FORMULA_BY_ID
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                        g_db.SqlParameters.Add(CStr(grdQdDe.CurrentRow.Cells(0).Value))
                        g_db.ExecSQLPara(sql, True, "删除成功!")
                        Call Updateqd_pub_cpt_formula_de_Orderid(CInt(ds.Tables(0).Rows(0)("is_cs")))
                    End If
                End If

                Call load_pub_cpt_formula()

                ' Rows.Count is used as a Boolean, so any nonzero count passes. For example, with
                ' five rows where the last (index 4) was deleted, four rows remain, and because 4
                ' > 3 the selection moves to row 3 in the same column.
                If grdQdDe.Rows.Count Then
                    If rowIdx <= grdQdDe.Rows.Count - 1 Then
                        grdQdDe.CurrentCell = grdQdDe.Rows(rowIdx).Cells(colIdx)
                    Else
                        grdQdDe.CurrentCell = grdQdDe.Rows(grdQdDe.Rows.Count - 1).Cells(colIdx)
                    End If

                    Call UpdateOrder()
                End If

            End If


        End If

    End Sub

    ''' <summary>
    ''' Edits to column 9, or to a row whose column 10 is 0, go to SaveData for formula evaluation.
    ''' Any other edit fills empty columns 3 and 4 and saves the row's descriptive fields.
    ''' </summary>
    Private Sub grdQdDe_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdQdDe.CellEndEdit
        If grdQdDe.CurrentCell Is Nothing OrElse grdQdDe.CurrentRow Is Nothing Then Exit Sub

        If grdQdDe.CurrentRow.Cells(10).Value = 0 Then
            Call SaveData()
            Exit Sub
        End If

        If grdQdDe.CurrentCell.ColumnIndex = 9 Then
            Call SaveData()
            Exit Sub
        End If


        ' Both Nothing and an empty string count as blank, and blank cells are filled with BH.
        If grdQdDe.CurrentRow.Cells(3).Value Is Nothing OrElse grdQdDe.CurrentRow.Cells(3).Value = "" Then
            grdQdDe.CurrentRow.Cells(3).Value = BH
        End If

        '清单专业
        If grdQdDe.CurrentRow.Cells(4).Value Is Nothing OrElse grdQdDe.CurrentRow.Cells(4).Value = "" Then
            grdQdDe.CurrentRow.Cells(4).Value = MC
        End If

        Dim id As Integer = grdQdDe.CurrentRow.Cells(0).Value
        Dim cpt_type As String = grdQdDe.CurrentRow.Cells(3).Value
        Dim profession As String = grdQdDe.CurrentRow.Cells(4).Value
        Dim qd_no As String = grdQdDe.CurrentRow.Cells(7).Value
        Dim qd_name As String = grdQdDe.CurrentRow.Cells(8).Value
        Dim qd_dw As String = grdQdDe.CurrentRow.Cells(9).Value
        Dim pro As String = grdQdDe.CurrentRow.Cells(5).Value
        ' is_cs is 1 when column 6 holds the text "False" and 0 for any other value. An unchecked
        ' cell showing "False" therefore stores 1.
        Dim is_cs As Integer = CInt(IIf(grdQdDe.CurrentRow.Cells(6).Value = "False", 1, 0))
        '获取父节点no
        Dim parentNo As String = GetParentNo(id, pro)

        ' The values are passed by position into the nine-parameter overload, which adds them to
        ' SqlParameters in the same order.
        Call Updatepub_cpt_formula(id, cpt_type, profession, qd_no, qd_name, qd_dw, pro, is_cs, parentNo)
    End Sub

    ''' <summary>
    ''' Evaluates the current cell's text. Empty text clears columns 8 and 9 and stores an empty
    ''' formula and result. Text containing "$" is left unevaluated and unsaved, and only the error
    ''' display and color are reset.
    ''' </summary>
    Private Sub SaveData()
        Dim str As String = grdQdDe.CurrentCell.Value
        If str Is Nothing OrElse str.Length = 0 Then
            grdQdDe.CurrentRow.Cells(8).Value = ""
            grdQdDe.CurrentRow.Cells(9).Value = ""
            Call Updatepub_cpt_formula(grdQdDe.CurrentRow.Cells(0).Value, "", "")
            ' Copying column 3's back color clears any earlier red error marking.
            grdQdDe.CurrentCell.Style.BackColor = grdQdDe.CurrentRow.Cells(3).Style.BackColor
            TextWrong.Text = ""
            Exit Sub
        End If

        If str.Contains("$") Then
            TextWrong.Text = ""
            grdQdDe.CurrentCell.Style.BackColor = grdQdDe.CurrentRow.Cells(3).Style.BackColor
            Exit Sub
        End If

        Call CutStr(str)

        ' Removes brackets and collapses sign pairs in this order. For example, "[5]-+2" becomes
        ' "[5-+2", then "[5-2", then "5-2". Because "-+-" is replaced before "-+", "4-+-1" becomes
        ' "4+1".
        str = str.Replace("]", "").Replace("+-+", "+").Replace("-+-", "+").Replace("-++", "-").Replace("-+", "-").Replace("+-", "-").Replace("[", "")
        ' Text made only of brackets, such as "[]", is empty after the replacements and is handled
        ' like an empty cell.
        If str Is Nothing OrElse str.Length = 0 Then
            grdQdDe.CurrentRow.Cells(8).Value = ""
            grdQdDe.CurrentRow.Cells(9).Value = ""
            Call Updatepub_cpt_formula(grdQdDe.CurrentRow.Cells(0).Value, "", "")
            grdQdDe.CurrentCell.Style.BackColor = grdQdDe.CurrentRow.Cells(3).Style.BackColor
            TextWrong.Text = ""
            Exit Sub
        End If


        ' A full-width plus becomes ASCII "+", "把" becomes "[", and the text is lower-cased before
        ' evaluation.
        str = str.Replace("＋", "+")
        str = str.Replace("把", "[")
        str = str.ToLower()
        Dim dblResault As Double
        Dim msg As String = ""
        ' A false return from CountStr marks the cell red, and a true return restores the normal
        ' color. The message is shown in TextWrong either way.
        With New RaldaZa.NetExtension.FormalCount
            If Not .CountStr(str, dblResault, msg) Then
                grdQdDe.CurrentCell.Style.BackColor = Color.Red
            Else
                grdQdDe.CurrentCell.Style.BackColor = grdQdDe.CurrentRow.Cells(3).Style.BackColor
            End If
        End With

        TextWrong.Text = msg

        ' dblResault starts at 0, so a failed evaluation that does not set it still writes a
        ' formatted 0 into column 8.
        Dim result As String = GraphicsMathLib.ComponentMath.CTDbl(dblResault)

        grdQdDe.CurrentRow.Cells(8).Value = result

        ' The stored formula is the cell's original text, not the normalized string that was
        ' evaluated.
        Call Updatepub_cpt_formula(CInt(grdQdDe.CurrentRow.Cells(0).Value), CStr(grdQdDe.CurrentCell.Value), result)
    End Sub

    '获取parent_no
    Private Function GetParentNo(id As Integer, pro As String) As String
        ' Only pro values containing "zm" have a parent. Any other value, or any failed or empty
        ' lookup below, returns "".
        If String.IsNullOrWhiteSpace(pro) Then
            Return ""
        End If

        If pro.Contains("zm") = False Then
            Return ""
        End If

        Dim sql As String
        Dim ds As DataSet
        Dim is_cs As String

        ' The first lookup reads the record's is_cs value, and the second uses that value as the
        ' key for the row whose column is returned.
        sql = SQL_CLGX_PUB_CPT_FORMULA_BY_ID
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        ds = Nothing
        If g_db.QueryInterfacePara(sql, ds) = False OrElse ds.Tables.Count <= 0 Then Return ""

        is_cs = CStr(ds.Tables(0).Rows(0)("is_cs"))

        '获取cpt_id
        If String.IsNullOrWhiteSpace(is_cs) Then
            Return ""
        End If

        sql = SQL_CPT_FORMULA_BY_ID
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(is_cs)
        ds = Nothing
        If g_db.QueryInterfacePara(sql, ds) = False OrElse ds.Tables.Count <= 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return ""

        Return CStr(ds.Tables(0).Rows(0)("EWrqwSFwxPJ112O"))
    End Function

    ''' <summary>
    ''' The editing control is made multiline with word wrap, its width is set to column 7's width,
    ''' and the caret is moved to the end of the text so long formulas scroll into view. num keeps
    ''' the caret position from before the move.
    ''' </summary>
    Private Sub grdQdDe_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdQdDe.EditingControlShowing
        CellEdit = e.Control
        CellEdit.Width = grdQdDe.Columns(7).Width
        CellEdit.Multiline = True
        CellEdit.WordWrap = True
        num = CellEdit.SelectionStart
        CellEdit.Focus()
        CellEdit.Select(CellEdit.Text.Length, 0) '光标移动到文本末尾
        CellEdit.ScrollToCaret() '设置滚动光标可用,此句很重要
        CellEdit.Focus()

        ' DataGridView reuses its editing control, so the handler is removed before it is added to
        ' avoid firing twice per key.
        RemoveHandler CellEdit.KeyPress, AddressOf Cells_Keypress
        AddHandler CellEdit.KeyPress, AddressOf Cells_Keypress
    End Sub
    ''' <summary>
    ''' Only column 3 is filtered. Any character whose Asc value falls outside 0 to 127 is replaced
    ''' with ChrW(0), so only ASCII characters get through.
    ''' </summary>
    Private Sub Cells_Keypress(sender As Object, e As KeyPressEventArgs)
        If CellEdit Is Nothing Then Exit Sub

        If grdQdDe.CurrentCell.ColumnIndex <> 3 Then Exit Sub

        If Asc(e.KeyChar) < 0 OrElse Asc(e.KeyChar) > 127 Then
            e.KeyChar = ChrW(0)
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Inserts the button text at the caret of a column 9 cell. For example, with value "a+b",
    ''' caret 1 and text "sin", the cell becomes "asin+b" and the caret moves to 4.
    ''' </summary>
    Private Sub Btn_Click(text As String)
        If CellEdit Is Nothing Then Exit Sub

        Dim begin As Integer = CellEdit.SelectionStart
        Dim length As Integer = CellEdit.SelectionLength

        If grdQdDe.CurrentRow Is Nothing OrElse grdQdDe.CurrentCell.ColumnIndex <> 9 Then Exit Sub
        If CStr(grdQdDe.CurrentCell.Value) Is Nothing OrElse CStr(grdQdDe.CurrentCell.Value) = "" Then
            grdQdDe.CurrentCell.Value = text
        Else
            ' The caret is clamped to the text length so Insert cannot run past the end of the
            ' string.
            begin = Math.Min(begin, CStr(grdQdDe.CurrentCell.Value).Length)
            grdQdDe.CurrentCell.Value = CStr(grdQdDe.CurrentCell.Value).Insert(begin, text)
        End If

        ' Edit mode is entered again so the caret can be placed just after the inserted text.
        grdQdDe.BeginEdit(False)
        DirectCast(grdQdDe.EditingControl, DataGridViewTextBoxEditingControl).SelectionStart = begin + text.Length
    End Sub

    ''' <summary>
    ''' Each operator button passes its own caption, so the inserted text is whatever the button
    ''' displays.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BtnSin.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles BtnCos.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles BtnTan.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles BtnCot.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles BtnReduction.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles BtnMultiply.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles BtnDivide.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles BtnSqrt.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles BtnBracketsLeft.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles BtnBracketsRight.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles BtnLeftZ.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles BtnRightZ.Click
        Btn_Click(DirectCast(sender, Button).Text)
    End Sub

    ''' <summary>
    ''' Works only on column 9. If the current record's pro is "zm", it reads the result of the
    ''' record keyed by its is_cs value. It then writes Button15's caption into the cell and the
    ''' edit box, copies that result into column 8 and saves both.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If CellEdit Is Nothing OrElse grdQdDe.CurrentRow Is Nothing Then Exit Sub
        Dim begin As Integer = CellEdit.SelectionStart

        If grdQdDe.CurrentCell.ColumnIndex = 9 Then

            Dim sql As String = SQL_CLGX_PUB_CPT_FORMULA_RESULT
            Dim ds As DataSet = Nothing

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(grdQdDe.CurrentRow.Cells(0).Value))
            If g_db.QueryInterfacePara(sql, ds, "CptFormulaResult") = False Then Exit Sub
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            If CStr(ds.Tables(0).Rows(0)("pro")) = "zm" Then

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(ds.Tables(0).Rows(0)("is_cs"))
                ' The same result query is reused with is_cs as its key, and ds is overwritten
                ' with the linked record.
                If g_db.QueryInterfacePara(sql, ds, "CptFormulaResult") = False OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

                grdQdDe.CurrentCell.Value = Button15.Text

                CellEdit.Text = Button15.Text

                grdQdDe.CurrentRow.Cells(8).Value = CStr(ds.Tables(0).Rows(0)("result"))
                Call Updatepub_cpt_formula(CInt(grdQdDe.CurrentRow.Cells(0).Value), Button15.Text, CStr(ds.Tables(0).Rows(0)("result")))
            End If

            grdQdDe.BeginEdit(False)
            DirectCast(grdQdDe.EditingControl, DataGridViewTextBoxEditingControl).SelectionStart = begin + Button15.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Parameter order is result, formula, id, which must match
    ''' SQL_UPDATE_CLGX_PUB_CPT_FORMULA_DETAIL.
    ''' </summary>
    Private Sub Updatepub_cpt_formula(id As Integer, formula As String, result As String)
        Dim sql As String = SQL_UPDATE_CLGX_PUB_CPT_FORMULA_DETAIL
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(result)
        g_db.SqlParameters.Add(formula)
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新计算公式成功!")
    End Sub

    ''' <summary>
    ''' Adds nine parameters in declaration order with id last, which must match
    ''' SQL_UPDATE_CLGX_PUB_CPT_FORMULA_LR_QD_DE.
    ''' </summary>
    Private Sub Updatepub_cpt_formula(id As Integer, qd_no As String, qd_name As String, qd_dw As String, result As String, formula As String, pro As String, is_cs As Integer, parentNo As String)
        Dim sql As String = SQL_UPDATE_CLGX_PUB_CPT_FORMULA_LR_QD_DE
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        g_db.SqlParameters.Add(qd_name)
        g_db.SqlParameters.Add(qd_dw)
        g_db.SqlParameters.Add(result)
        g_db.SqlParameters.Add(formula)
        g_db.SqlParameters.Add(pro)
        g_db.SqlParameters.Add(is_cs)
        g_db.SqlParameters.Add(parentNo)
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新计算公式成功!")
    End Sub

    ''' <summary>
    ''' After the delete, the remaining rows are renumbered so their order ids stay consecutive.
    ''' </summary>
    Private Sub delete_pub_cpt_gj(id As Integer)
        Dim sql As String = SQL_DELETE_CLGX_PUB_CPT_GJ_BY_ID
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "删除计算公式成功!")
        Call UpdatePub_cpt_gj_Orderid()
    End Sub

    ''' <summary>
    ''' Assigns order ids 1, 2, 3 and so on in the row order returned by SQL_GET_CLGX_PUB_CPT_GJ,
    ''' matching each row by its "mc" value. With three rows, they get 1, 2 and 3.
    ''' </summary>
    Private Sub UpdatePub_cpt_gj_Orderid()
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = SQL_GET_CLGX_PUB_CPT_GJ
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Exit Sub
        If ds Is Nothing Then Exit Sub

        sql = SQL_UPDATE_CLGX_PUB_CPT_GJ_ORDERID
        For idx = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(idx + 1)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(idx).Item("mc"))
            g_db.ExecSQLPara(sql, True, "更新排序成功!")
        Next
    End Sub

End Class
