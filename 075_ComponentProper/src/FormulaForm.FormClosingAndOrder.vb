' Handles row ordering, close checks and cell editing for grdQdDe, whose rows map to
' pub_cpt_formula records: column 0 holds the record id, column 1 the gj_id, column 5 text that
' may contain WsPRo_Hy, and column 10 a 0/1 type flag. Marked rows, those containing WsPRo_Hy,
' share the porder of the nearest unmarked row above them, so a move skips over them. Moving down
' swaps porder values in the database, reloads with load_pub_cpt_formula and renumbers through
' UpdateOrder only when the moved record cannot be found again. Cells 6 and 7 of type-1 rows are
' edited through the cboxCS and cboxDw controls that CellClick lays over them. Every g_db call
' clears the shared SqlParameters list first, then adds values in the order of the ? placeholders.
Imports System.Data.SqlClient
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports System.Linq
Imports System.IO.File
Imports CPTCalc.Func
Imports CPTCalc.CptPubFunc
Imports CPTCalc.CptPubStruct
Imports CPTCalc.PubModule
Imports SqlDbOperating.SqlPublicModule
Imports BaseControlLib
Imports CptLib
Imports GraphicsMathLib.PubModule
Imports ReportCommonLib.ConfigClass
Imports CommonLib
Imports ReportCommonLib.TextTempClass
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList.Nodes


Partial Public Class FormulaForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Swaps the selected unmarked row's porder with the next unmarked row below. Nothing happens
    ''' if either grid has no current row, the current row is last, or the current row is marked.
    ''' </summary>
    Private Sub ForDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForDown.Click
        If grdQdDe.CurrentRow Is Nothing OrElse GrdGjName.CurrentRow Is Nothing Then
            Return
        ElseIf grdQdDe.CurrentRow.Index = grdQdDe.RowCount - 1 Then
            Return
        End If
        Dim currRow As Integer = grdQdDe.CurrentCell.RowIndex
        Dim currCol As Integer = grdQdDe.CurrentCell.ColumnIndex
        Dim sOrderH As Integer = grdQdDe.CurrentRow.Cells(0).Value
        Dim sOrderHType As String = grdQdDe.CurrentRow.Cells(3).Value
        Dim sOrderHType5 As String = grdQdDe.CurrentRow.Cells(5).Value
        If sOrderHType5.Contains(WsPRo_Hy) Then
            Return
        End If
        ' sOrderL stays -1 when only marked rows follow, and the move is abandoned. Column 5 must
        ' hold text in each scanned row, because Contains is called on it directly.
        Dim sOrderL As Integer = -1
        For m1 As Integer = currRow + 1 To grdQdDe.Rows.Count - 1
            Dim cellStrL As String = grdQdDe.Rows(m1).Cells(5).Value
            If cellStrL.Contains(WsPRo_Hy) Then
                Continue For
            Else
                sOrderL = m1
                Exit For
            End If
        Next
        If sOrderL = -1 Then
            Return
        End If
        Dim tempStr As String
        Dim sPorderH As Integer
        Dim sPorderL As Integer
        ' Both porder values are read from the database by id, not from the grid; a failed or
        ' empty lookup cancels the move.
        If GetFormulaOrder(sOrderH, sPorderH) = False OrElse GetFormulaOrder(CInt(grdQdDe.Rows(sOrderL).Cells(0).Value), sPorderL) = False Then
            Return
        End If
        ' Three-step swap. The group's rows holding this porder are first parked at -10000, which
        ' UpdateOrder never assigns because it numbers from 1. Then the target row takes the freed
        ' value and the parked rows take the target's old value.
        tempStr = " update pub_cpt_formula set porder=-10000 where porder=? and gj_id=?"
        ' Example: current porder 3 and target porder 4. Rows in this gj_id with porder 3 become
        ' -10000, the target becomes 3, then the parked rows become 4. Marked rows that shared
        ' porder 3 move with the current row, since step one matches on porder, not id.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(sPorderH)
        g_db.SqlParameters.Add(CInt(grdQdDe.CurrentRow.Cells(1).Value))
        If g_db.ExecSQLPara(tempStr, True, "向下 移动", CommandType.Text) Then
            tempStr = " update pub_cpt_formula set porder=" & sPorderH & " where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(grdQdDe.Rows(sOrderL).Cells(0).Value))
            If g_db.ExecSQLPara(tempStr, True, "向下 移动", CommandType.Text) Then
                tempStr = " update pub_cpt_formula set porder=? where porder=-10000 and gj_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(sPorderL)
                g_db.SqlParameters.Add(CInt(grdQdDe.CurrentRow.Cells(1).Value))
                g_db.ExecSQLPara(tempStr, True, "向下 移动", CommandType.Text)
                ' The moved record is found again by its id (sOrderH holds column 0) and the same
                ' column is reselected. Renumbering runs only if that id is missing after the
                ' reload.
                Call load_pub_cpt_formula()
                If grdQdDe.RowCount > 0 Then
                    For i As Integer = 0 To grdQdDe.RowCount - 1
                        If CInt(grdQdDe.Rows(i).Cells(0).Value) = sOrderH Then
                            grdQdDe.CurrentCell = grdQdDe.Rows(i).Cells(currCol)
                            Return
                        End If
                    Next
                    Call UpdateOrder()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads porder for one id into the ByRef argument. Returns False and leaves porder untouched
    ''' when the query fails, returns no row, or returns DBNull.
    ''' </summary>
    Private Function GetFormulaOrder(ByVal id As Integer, ByRef porder As Integer) As Boolean
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(" select porder from pub_cpt_formula where id=?", ds, "查询 顺序") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return False
        End If
        porder = ds.Tables(0).Rows(0).Item(0)
        Return True
    End Function
    ''' <summary>
    ''' Returns CaleMode from the first Pro_Info row, or -1 when the query fails or the table is
    ''' empty.
    ''' </summary>
    Private Function GetProInfoCaleMode() As Integer
        Dim strSQL As String
        strSQL = " select CaleMode from Pro_Info"
        Dim ds_procode As New DataSet
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSQL, ds_procode, "查询Pro_Code") = False Then
            Return -1
        End If
        If ds_procode.Tables(0).Rows.Count = 0 Then
            Return -1
        End If
        Return ds_procode.Tables(0).Rows(0).Item(0)
    End Function
    ''' <summary>
    ''' A False result from IsClose keeps the form open. Otherwise EndEdit commits any cell still
    ''' being edited in both grids.
    ''' </summary>
    Private Sub FormulaForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsClose() = False Then
            e.Cancel = True
            Return
        End If
        GrdGjName.EndEdit()
        grdQdDe.EndEdit()
        ToolTip1.Dispose()
    End Sub
    '检查数据是否合法  编号，项目，符号，尺寸不能为空
    Private Function IsClose() As Boolean
        If grdQdDe.RowCount > 0 Then
            Dim tempRow As DataGridViewRow
            Dim b_row As Boolean = False
            ' Only rows with an empty column 1 are checked. Such a row is bad when column 9 is
            ' empty, or column 8 is empty or equals 0, for example "0". The first bad row ends the
            ' scan. Yes lets the form close and No keeps it open. An empty grid always closes.
            For Each tempRow In grdQdDe.Rows
                If tempRow.Cells(1).Value Is Nothing OrElse tempRow.Cells(1).Value.ToString.Length = 0 Then
                    If tempRow.Cells(9).Value Is Nothing OrElse tempRow.Cells(9).Value.ToString.Length = 0 OrElse tempRow.Cells(8).Value Is Nothing OrElse tempRow.Cells(8).Value.ToString.Length = 0 OrElse tempRow.Cells(8).Value.ToString = 0 Then
                        b_row = True
                        Exit For
                    End If
                End If
            Next
            If b_row Then
                If MessageBox.Show("公式中 有数据列错误，可能无法正确生成表格,是否继续保存？", "CPT计算器", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    'str 字符串
    'width 填充宽度
    'outstr 输出字符串
    Private Sub splitstring(ByVal str As String, ByVal width As Integer, ByRef outstr As String)
        ' Wraps str by measured width. Longer and longer prefixes are measured with graphy in the
        ' form's Font until one exceeds width. The text before the overflowing character is
        ' appended with vbCrLf, and the remainder is wrapped recursively. outstr is only appended
        ' to, so the caller sets its start value; a Nothing or empty str adds nothing.
        If str Is Nothing OrElse str.Length = 0 Then
            Return
        End If
        Dim LeftStr As String
        Dim RightStr As String
        Dim len As Integer = str.Length
        For icnt = 1 To len
            LeftStr = str.Substring(0, icnt)
            stringSize = graphy.MeasureString(LeftStr, Me.Font)
            If (stringSize.Width > width) Then
                ' Max(icnt - 1, 1) keeps at least one character per line, so even a character
                ' wider than width moves on. Example: with "ABCDEF", if "ABCD" fits and "ABCDE"
                ' does not, "ABCD" and a break are appended and "EF" is wrapped next.
                outstr = outstr & str.Substring(0, Max(icnt - 1, 1)) & vbCrLf
                RightStr = str.Substring(Max(icnt - 1, 1))
                Call splitstring(RightStr, width, outstr)
                Return
            End If
        Next
        outstr = outstr & str
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Column 10 sets the row type: 0 locks columns 3 and 4, 1 unlocks them, and other values leave
    ''' them unchanged. A Nothing value converts to 0 and locks them, while DBNull is skipped.
    ''' </summary>
    Private Sub grdQdDe_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdQdDe.SelectionChanged
        If grdQdDe.CurrentRow IsNot Nothing Then
            If grdQdDe.CurrentRow.Cells(10) IsNot Nothing Then
                If IsDBNull(grdQdDe.CurrentRow.Cells(10).Value) = False Then
                    Dim itype As Integer = -1
                    itype = grdQdDe.CurrentRow.Cells(10).Value
                    If itype = 0 Then
                        grdQdDe.CurrentRow.Cells(3).ReadOnly = True
                        grdQdDe.CurrentRow.Cells(4).ReadOnly = True
                    ElseIf itype = 1 Then
                        grdQdDe.CurrentRow.Cells(3).ReadOnly = False
                        grdQdDe.CurrentRow.Cells(4).ReadOnly = False
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the chosen item back only when the current cell is column 7 of a type-1 row, the same
    ''' case in which CellClick shows cboxDw. OrElse stops DBNull from reaching the &lt;&gt; test.
    ''' The column 6 handler below works the same way for cboxCS.
    ''' </summary>
    Private Sub cboxDw_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxDw.SelectedIndexChanged
        If grdQdDe.CurrentCell Is Nothing Then
            Return
        End If
        If grdQdDe.CurrentCell.ColumnIndex <> 7 Then
            Return
        ElseIf grdQdDe.CurrentRow Is Nothing Then
            Return
        ElseIf IsDBNull(grdQdDe.CurrentRow.Cells(10).Value) OrElse grdQdDe.CurrentRow.Cells(10).Value <> 1 Then
            Return
        End If
        grdQdDe.CurrentCell.Value = cboxDw.SelectedItem
    End Sub

    Private Sub cboxCS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxCS.SelectedIndexChanged
        If grdQdDe.CurrentCell Is Nothing Then
            Return
        End If
        If grdQdDe.CurrentCell.ColumnIndex <> 6 Then
            Return
        ElseIf grdQdDe.CurrentRow Is Nothing Then
            Return
        ElseIf IsDBNull(grdQdDe.CurrentRow.Cells(10).Value) OrElse grdQdDe.CurrentRow.Cells(10).Value <> 1 Then
            Return
        End If
        grdQdDe.CurrentCell.Value = cboxCS.SelectedItem

    End Sub
    Private Sub grdQdDe_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdQdDe.CellClick
        If grdQdDe.CurrentCell Is Nothing Then
            Return
        End If
        ' Clicking column 3 or 4 with a value copies it into BH or MC. Columns 6 and 7 of type-1
        ' rows get a control laid over the cell, and other clicks hide both controls.
        If grdQdDe.CurrentCell.ColumnIndex = 3 AndAlso grdQdDe.CurrentRow.Cells(3).Value IsNot Nothing Then
            BH = grdQdDe.CurrentRow.Cells(3).Value
        ElseIf grdQdDe.CurrentCell.ColumnIndex = 4 AndAlso grdQdDe.CurrentRow.Cells(4).Value IsNot Nothing Then
            MC = grdQdDe.CurrentRow.Cells(4).Value
        ElseIf grdQdDe.CurrentCell.ColumnIndex = 6 OrElse grdQdDe.CurrentCell.ColumnIndex = 7 Then
            If grdQdDe.CurrentRow Is Nothing Then
                Return
            ElseIf IsDBNull(grdQdDe.CurrentRow.Cells(10).Value) OrElse grdQdDe.CurrentRow.Cells(10).Value <> 1 Then
                Return
            End If
            Dim currRow As Integer = grdQdDe.CurrentCell.RowIndex
            Dim currCol As Integer = grdQdDe.CurrentCell.ColumnIndex
            Dim currCellValue As String = grdQdDe.CurrentCell.Value
            ' The display rectangle is relative to the grid, so the grid's Location is added to
            ' it; this assumes the controls share the grid's parent. Example: a grid at (10,40)
            ' and a cell at (120,22) put the control at (130,62), sized to the cell.
            Dim rect As System.Drawing.Rectangle = grdQdDe.GetCellDisplayRectangle(currCol, currRow, False)
            Dim X As Integer = grdQdDe.Location.X
            Dim Y As Integer = grdQdDe.Location.Y
            If grdQdDe.CurrentCell.ColumnIndex = 6 Then
                'cboxCS
                Me.cboxCS.Size = New System.Drawing.Size(rect.Width, rect.Height)
                Me.cboxCS.Location = New System.Drawing.Point(X + rect.X, Y + rect.Y)
                Me.cboxCS.Visible = True
                Me.cboxDw.Visible = False
            Else
                'cboxDw
                Me.cboxDw.Size = New System.Drawing.Size(rect.Width, rect.Height)
                Me.cboxDw.Location = New System.Drawing.Point(X + rect.X, Y + rect.Y)
                Me.cboxDw.Visible = True
                Me.cboxCS.Visible = False
            End If
        Else
            Me.cboxDw.Visible = False
            Me.cboxCS.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Renumbers porder for every row in display order. Unmarked rows get 1, 2, 3…, and each marked
    ''' row takes the number of the nearest unmarked row above it, or 1 if none comes before.
    ''' Example: A, B, marked B', C gives 1, 2, 2, 3. A failed update stops the loop and leaves
    ''' later rows unchanged.
    ''' </summary>
    Private Sub UpdateOrder()
        Dim p As Integer = 1
        Dim HLineI As Integer = 1
        For Each dgvr As DataGridViewRow In grdQdDe.Rows
            Dim newId As Integer
            newId = dgvr.Cells(0).Value
            Dim cellStr As String = dgvr.Cells(5).Value
            If cellStr.Contains(WsPRo_Hy) = False Then
                Dim strSQL As String = "update pub_cpt_formula set porder=? where  id= ?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(p)
                g_db.SqlParameters.Add(newId)
                If g_db.ExecSQLPara(strSQL, True, "更新 顺序", CommandType.Text) = False Then
                    Return
                End If
                HLineI = p
                p += 1
            Else
                Dim strSQL As String = "update pub_cpt_formula set porder=? where  id= ?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(HLineI)
                g_db.SqlParameters.Add(newId)
                If g_db.ExecSQLPara(strSQL, True, "更新 顺序", CommandType.Text) = False Then
                    Return
                End If

            End If
        Next
    End Sub

End Class
