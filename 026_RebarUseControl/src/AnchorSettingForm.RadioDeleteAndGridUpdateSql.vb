' Shows one of six settings tables in a DevExpress banded grid, chosen by radio buttons, and
' writes each edited cell back to its ins_cpt_item_rebar_* table through the shared g_db helper.
' Each grid has a pair of handlers. CustomDrawCell tints a cell RosyBrown when its value differs
' from that mode's default Collection, and CellValueChanged builds the row's name, caption and
' classify keys and runs a parameterized UPDATE. DataTableColumnChanging checks proposed values
' against a numeric range, using the same mode checks and default collections. Button1 empties the
' selected mode's whole table and then reruns that mode's radio handler to reload its grid.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Base
Imports RebarEngine
Imports SqlDbOperating

Partial Public Class AnchorSettingForm
    Inherits UserControl

    ''' <summary>  
    '''  查看datatable的值是否修改。  
    ''' </summary>  
    ''' <param name="e"></param>  
    ''' <remarks></remarks>  
    Public Sub DataTableColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' Each checked mode picks its default collection and builds the lookup key s in its own
        ' layout. If no mode is checked, defaultCol stays an empty Collection and s stays empty,
        ' so no original value is found.
        Dim updateTable As DataRow = e.Row
        '取原来的值，同时与修改后的值集合表现在里面的    
        Dim s As String = ""
        Dim defaultCol As Collection = New Collection()
        If Me.rabLab.Checked Then
            defaultCol = LabDefalutCol
            ' Lab mode keys on the first column's text plus the column caption, e.g. "X" and "Y"
            ' give "XY".
            s = updateTable.Item(0).ToString() + e.Column.Caption
        End If
        If Me.rabLabE.Checked Then
            defaultCol = LabeDefalutCol
            s = updateTable.Item("Classify").ToString() + e.Column.Caption
        End If
        If Me.rabLa.Checked Then
            defaultCol = LaDefalutCol
            s = e.Row("ClassIfy").ToString() + e.Column.Caption
        End If
        If Me.rabLaE.Checked Then
            ' LaE keys put a comma between classify and level, e.g. classify 2, level 3 and
            ' caption "Z" give "2,3Z".
            s = e.Row("ClassIfy").ToString() + "," + e.Row("level").ToString() + e.Column.Caption
            defaultCol = LaeDefalutCol
        End If
        If Me.rabll.Checked Then
            ' The Ll and LLE branches read the view's focused column rather than e.Column, so the
            ' key assumes the edit is in the focused cell. The band caption comes from that
            ' column's OwnerBand.
            Dim column As BandedGridColumn = CType(Me.BandedGridViewLl.FocusedColumn, BandedGridColumn)
            ' The key is Classify, field name, bfl and band caption, joined in that order.
            s = updateTable.Item("Classify").ToString() + Me.BandedGridViewLl.FocusedColumn.FieldName + updateTable.Item("bfl").ToString() + column.OwnerBand.Caption
            defaultCol = LlDefalutCol
        End If


        Dim original As String = ""
        If Me.rabllE.Checked Then
            Dim classify = updateTable.Item("classify").ToString()
            Dim level = updateTable.Item("level").ToString()
            Dim column As BandedGridColumn = CType(Me.BandedGridViewLLE.FocusedColumn, BandedGridColumn)
            ' LLE puts level first and classify last, e.g. "2" + "F" + "A" + "B" + "3" gives
            ' "2FAB3".
            s = level + Me.BandedGridViewLLE.FocusedColumn.FieldName + updateTable.Item("bfl").ToString() + column.OwnerBand.Caption + classify
            defaultCol = LleDefalutCol
        End If

        ' original stays empty unless the key exists. It is used only by the "-" exception below.
        If defaultCol.Contains(s) Then
            original = defaultCol.Item(s).ToString()
        End If

        Dim current As String = e.ProposedValue.ToString()
        Try
            ' An empty entry is rejected. Setting e.ProposedValue back to the row's stored value
            ' cancels the edit.
            If IsNothing(current) OrElse current.ToString().Length = 0 Then
                MsgBox("输入的值应不为空值！", MsgBoxStyle.Information, "提示")
                e.ProposedValue = e.Row(e.Column)
                Exit Sub
            End If
            ' value is only a working copy for the checks. The proposed value itself is never
            ' rewritten here, so the cleanup and rounding below affect only the test.
            Dim value As String = current.ToString()
            ExpressValueUtility.RemoveValueParentheses(value)

            If IsNumeric(value) Then
                ' Numbers are formatted to two decimals and trailing zeros are trimmed, e.g.
                ' "7.10" becomes "7.1" and "12" stays "12".
                value = RemoveTail0(Format(CDbl(value), "0.00"))
            End If
            Dim msg As String = "请输入[0,5000]范围内的数字。"

            ' Any number in the closed range 0 to 5000 is accepted, so 5000 passes and 5000.01
            ' fails.
            If IsNumeric(value) _
                    AndAlso CDbl(value) >= 0 _
                    AndAlso CDbl(value) <= 5000 Then
                Return
            End If
            ' A lone "-" is allowed only when the default for that cell is also "-". A dash typed
            ' into a cell with a numeric default falls through to the message.
            If (original.Equals("-") AndAlso value.Equals("-")) Then
                Return
            End If
            ' Every other input shows the range message and reverts the cell to its stored value.
            MsgBox(msg, MsgBoxStyle.Information, "提示")
            e.ProposedValue = e.Row(e.Column)
        Catch ex As Exception
            ' Exceptions are shown in full rather than rethrown, and in that case the proposed
            ' value is left as typed.
            MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Recursively drops trailing zeros after a decimal point, then a bare trailing point: "5.00"
    ''' goes to "5.0", then "5.", then "5", and "2.50" gives "2.5". Strings without "." are returned
    ''' unchanged, so "100" keeps its zeros and an empty string comes back as-is.
    ''' </summary>
    Public Shared Function RemoveTail0(ByVal value As String) As String
        If value.Contains(".") = False Then Return value
        If value.Substring(value.Length - 1, 1).Equals("0") Then
            Return RemoveTail0(value.Substring(0, value.Length - 1))
        Else
            If value.Substring(value.Length - 1, 1).Equals(".") Then
                value = value.Substring(0, value.Length - 1)
            End If
            Return value
        End If
    End Function

    ''' <summary>
    ''' Hides all six grids, so only the grid a radio handler shows next stays visible.
    ''' </summary>
    Public Sub HideGrid()
        Me.GridControlLl.Visible = False
        Me.GridControlLLE.Visible = False
        Me.GridControlLa.Visible = False
        Me.GridControlLae.Visible = False
        Me.GridControlLabe.Visible = False
        Me.GridControlLab.Visible = False
    End Sub

    ''' <summary>
    ''' Each radio handler acts only when its button becomes checked, since CheckedChanged also
    ''' fires on unchecking. It clears the remark label, hides every grid, loads its data and shows
    ''' its own grid docked to fill the control.
    ''' </summary>
    Public Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles rabll.CheckedChanged
        If Me.rabll.Checked Then
            labRemak.Text = ""
            HideGrid()
            loadLL()
            Me.GridControlLl.Visible = True
            Me.GridControlLl.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles rabllE.CheckedChanged
        If Me.rabllE.Checked Then
            labRemak.Text = ""
            HideGrid()
            loadJbmgsz()
            Me.GridControlLLE.Visible = True
            Me.GridControlLLE.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles rabLab.CheckedChanged
        If Me.rabLab.Checked Then
            labRemak.Text = ""
            HideGrid()
            loadLab()
            Me.GridControlLab.Visible = True
            Me.GridControlLab.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles rabLabE.CheckedChanged
        If Me.rabLabE.Checked Then
            labRemak.Text = ""
            HideGrid()
            loadLabE()
            Me.GridControlLabe.Visible = True
            Me.GridControlLabe.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles rabLa.CheckedChanged
        If Me.rabLa.Checked Then
            labRemak.Text = ""
            ' This handler loads before hiding the grids; its grid is made visible afterwards all
            ' the same.
            loadLa()
            HideGrid()
            Me.GridControlLa.Visible = True
            Me.GridControlLa.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles rabLaE.CheckedChanged
        If Me.rabLaE.Checked Then
            labRemak.Text = ""
            HideGrid()
            loadLaE()
            Me.GridControlLae.Dock = DockStyle.Fill
            Me.GridControlLae.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the table of whichever mode is checked, then reruns that mode's radio handler to
    ''' reload and show its grid. Passing Nothing works because the handlers read neither argument.
    ''' Nothing happens when no mode is checked.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Me.rabll.Checked Then
            DeleteStellTableLL()
            RadioButton1_CheckedChanged(Nothing, Nothing)
        ElseIf Me.rabllE.Checked Then
            DeleteStellJbmgsz()
            RadioButton2_CheckedChanged(Nothing, Nothing)
        ElseIf Me.rabLab.Checked Then
            DeleteStellTableLab()
            RadioButton3_CheckedChanged(Nothing, Nothing)
        ElseIf Me.rabLa.Checked Then
            DeleteStellLa()
            RadioButton4_CheckedChanged(Nothing, Nothing)
        ElseIf Me.rabLabE.Checked Then
            DeleteStellLabe()
            RadioButton5_CheckedChanged(Nothing, Nothing)
        ElseIf Me.rabLaE.Checked Then
            DeleteStellLaE()
            RadioButton6_CheckedChanged(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellTableLab()
        Try
            Dim strsql As String = ""
            ' The DELETE has no WHERE clause, so every row in the table is removed, not just the
            ' displayed ones.
            strsql = "delete from ins_cpt_item_rebar_lab"
            ' g_db.SqlParameters is a shared list, and clearing it keeps values added by an
            ' earlier update from going out with this parameterless statement.
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strsql, True, "删除出错！", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellTableLL()
        Try
            Dim strsql As String = ""
            strsql = "delete from ins_cpt_item_rebar_ll"
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            ' This delete and the jbmgsz one pass an empty error text where the other deletes pass
            ' "删除出错！".
            g_db.ExecSQLPara(strsql, True, "", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellLabe()
        Try
            Dim strsql As String = ""
            strsql = "delete from ins_cpt_item_rebar_labe"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strsql, True, "删除出错！", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellLaE()
        Try

            Dim strsql As String = ""
            strsql = "delete from ins_cpt_item_rebar_lae"

            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strsql, True, "删除出错！", CommandType.Text)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellLa()
        Try

            Dim strsql As String = ""
            strsql = "delete from ins_cpt_item_rebar_la"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strsql, True, "删除出错！", CommandType.Text)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

    End Sub

    ''' <summary>  
    ''' 删除结构搭接表  
    ''' </summary>  
    ''' <remarks></remarks>  
    Private Sub DeleteStellJbmgsz()
        Try

            Dim strsql As String = ""
            strsql = "delete from ins_cpt_item_rebar_jbmgsz"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strsql, True, "", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub BandedGridLab_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridLab.CellValueChanged
        ' Negative handles are DevExpress special rows with no data row behind them, so they are
        ' skipped.
        If e.RowHandle < 0 Then Return
        Dim updateTable As DataRow = Me.BandedGridLab.GetDataRow(e.RowHandle)
        If IsNothing(updateTable) Then Return
        ' The edit is saved under the row's Classify as name and the column caption as caption.
        Dim name As String = updateTable.Item("Classify").ToString()
        Dim caption As String = e.Column.Caption
        Dim value As String = e.Value.ToString()
        updateSteLabszSql(name, caption, value)
    End Sub

    ''' <summary>
    ''' The ? placeholders are positional, so parameters are added in their order: value, name,
    ''' caption. Any change to the SQL needs the Add calls reordered to match.
    ''' </summary>
    Private Shared Sub updateSteLabszSql(name As String, caption As String, value As String)
        Try
            Dim strsql As String = ""
            strsql = "update ins_cpt_item_rebar_lab set value=? where name=? and caption=?"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(caption, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

    End Sub

    Private Sub BandedGridLab_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridLab.CustomDrawCell
        ' Skips the first visible column and hidden columns. Other cells turn RosyBrown only when
        ' LabDefalutCol holds a different value for first-column text plus caption; cells with no
        ' default keep their normal colour.
        If e.Column.VisibleIndex = 0 OrElse Not e.Column.Visible Then Return
        Dim value As String = e.CellValue.ToString()
        Dim updateTable As DataRow = Me.BandedGridLab.GetDataRow(e.RowHandle)
        Dim key As String = updateTable(0).ToString() + e.Column.Caption
        If LabDefalutCol.Contains(key) AndAlso LabDefalutCol.Item(key).ToString() <> value Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridViewLabe_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridViewLabe.CellValueChanged
        If e.RowHandle < 0 Then Return
        Dim updateTable As DataRow = Me.BandedGridViewLabe.GetDataRow(e.RowHandle)
        If IsNothing(updateTable) Then Return
        ' CInt requires Classify to hold an integer string. The saved name is nameValue + "JBMG" +
        ' caption, e.g. "A" and "B" give "AJBMGB".
        Dim classify = CInt(updateTable.Item("Classify").ToString())
        Dim name As String = updateTable.Item("nameValue").ToString() + "JBMG" + e.Column.Caption
        updateLabeSql(classify, name, e.Value.ToString())
    End Sub

    Private Shared Sub updateLabeSql(classify As Integer, name As String, value As String)
        Try

            Dim strsql As String = ""
            ' classify is bound as an Integer and added after name, matching the order of the
            ' WHERE placeholders.
            strsql = "update ins_cpt_item_rebar_labE set value=? where name=? and classify=?"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(classify, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub BandedGridViewLabe_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridViewLabe.CustomDrawCell
        If e.RowHandle < 0 Then Return
        Dim updateTable As DataRow = Me.BandedGridViewLabe.GetDataRow(e.RowHandle)
        If IsNothing(updateTable) Then Return
        ' The highlight key is Classify plus caption, which is a different string from the name
        ' this grid saves under.
        Dim key As String = updateTable.Item("Classify").ToString() + e.Column.Caption
        If LabeDefalutCol.Contains(key) AndAlso LabeDefalutCol.Item(key).ToString() <> e.CellValue.ToString() Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridViewLa_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridViewLa.CustomDrawCell
        Dim updateTable As DataRow = Me.BandedGridViewLa.GetDataRow(e.RowHandle)
        ' La highlights key on the column's field name, where DataTableColumnChanging keys this
        ' mode on the caption.
        Dim key As String = updateTable.Item("ClassIfy").ToString() + e.Column.FieldName
        If LaDefalutCol.Contains(key) AndAlso LaDefalutCol.Item(key).ToString() <> e.CellValue.ToString() Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridViewLa_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridViewLa.CellValueChanged
        Dim col As BandedGridColumn = CType(e.Column, BandedGridColumn)
        Dim updateTable As DataRow = Me.BandedGridViewLa.GetDataRow(e.RowHandle)
        ' The saved name is ClassIfy plus field name, and the caption is the owning band's
        ' caption. Columns with the same field name in different bands therefore update different
        ' rows.
        updateLaSql(updateTable.Item("ClassIfy").ToString() + col.FieldName, col.OwnerBand.Caption, e.Value.ToString())
    End Sub

    Private Sub updateLaSql(name As String, caption As String, value As String)
        Try
            Dim strsql As String = ""
            strsql = "update ins_cpt_item_rebar_la set value=? where name=? and caption=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(caption, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub BandedGridViewLae_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridViewLae.CustomDrawCell
        Dim updateTable As DataRow = Me.BandedGridViewLae.GetDataRow(e.RowHandle)
        ' The key follows the comma layout used in DataTableColumnChanging, with the field name in
        ' place of the caption.
        Dim key As String = updateTable.Item("classify").ToString() + "," + updateTable.Item("level").ToString() + e.Column.FieldName
        If LaeDefalutCol.Contains(key) AndAlso LaeDefalutCol.Item(key).ToString() <> e.CellValue.ToString() Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridViewLae_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridViewLae.CellValueChanged
        Dim updateTable As DataRow = Me.BandedGridViewLae.GetDataRow(e.RowHandle)
        ' Skips the save unless classify is non-empty and numeric, so the CInt below cannot fail
        ' on it.
        If Not (updateTable("classify") IsNot Nothing AndAlso updateTable("classify").ToString() <> "") OrElse Not IsNumeric(updateTable("classify").ToString()) Then Return
        ' The name is level plus field name, e.g. level "2" and field "F" give "2F".
        updateLaeSql(CInt(updateTable("classify").ToString()), updateTable("level").ToString() + e.Column.FieldName, e.Value.ToString())
    End Sub

    Private Sub updateLaeSql(classify As Integer, name As String, value As String)
        Try
            Dim strsql As String = ""
            strsql = "update ins_cpt_item_rebar_laE set value=? where name=? and classify=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(classify, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub BandedGridViewLl_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridViewLl.CustomDrawCell
        ' The first two visible columns are never tinted.
        If e.Column.VisibleIndex = 0 OrElse e.Column.VisibleIndex = 1 Then Return
        Dim col As BandedGridColumn = CType(e.Column, BandedGridColumn)
        Dim updateTable As DataRow = Me.BandedGridViewLl.GetDataRow(e.RowHandle)
        Dim caption As String = updateTable.Item("bfl").ToString() + col.OwnerBand.Caption
        ' Every "≥" is removed from bfl plus band caption, e.g. bfl "A" and band "≥B" give "AB".
        caption = caption.Replace("≥", "")
        If (updateTable.Item("钢筋种类").ToString() = "冷轧带肋") OrElse (updateTable.Item("钢筋种类").ToString() = "冷轧扭") Then
            ' For the two listed 钢筋种类 values, & turns 100 into the text prefix "100", so "AB"
            ' becomes "100AB".
            caption = 100 & caption
        End If
        ' The key is Classify, field name and the adjusted caption, e.g. "1" + "F" + "AB" gives
        ' "1FAB".
        Dim key As String = updateTable.Item("Classify").ToString() + e.Column.FieldName + caption
        If LlDefalutCol.Contains(key) AndAlso LlDefalutCol.Item(key).ToString() <> e.CellValue.ToString() Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridViewLl_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridViewLl.CellValueChanged

        Dim updateTable As DataRow = Me.BandedGridViewLl.GetDataRow(e.RowHandle)
        Dim level As String = updateTable("level").ToString()
        ' Returns unless level is a non-empty number. Level, not classify, is what gets bound to
        ' the classify parameter below.
        If Not (level IsNot Nothing AndAlso level <> "") OrElse Not IsNumeric(level) Then Return
        ' The name uses the classify column and the caption gets the same "≥" removal and "100"
        ' prefix as the draw handler, so the row updated and the cell highlighted share one key.
        Dim name As String = updateTable("classify").ToString() + e.Column.FieldName
        Dim caption As String = updateTable("bfl").ToString() + CType(e.Column, BandedGridColumn).OwnerBand.Caption
        caption = caption.Replace("≥", "")
        If (updateTable.Item("钢筋种类").ToString() = "冷轧带肋") OrElse (updateTable.Item("钢筋种类").ToString() = "冷轧扭") Then
            caption = 100 & caption
        End If
        updateStellszSql(CInt(level), name, caption, e.Value.ToString())
    End Sub

    Private Sub updateStellszSql(classify As Integer, name As String, caption As String, value As String)
        Try

            Dim strsql As String = ""
            ' There are four positional placeholders, bound in the order value, name, classify,
            ' caption.
            strsql = "update ins_cpt_item_rebar_ll set value=? where name=? and classify=? and caption=?"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(classify, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(caption, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub BandedGridViewLLE_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridViewLLE.CustomDrawCell
        ' Read-only columns are never tinted, and rows whose classify is empty or non-numeric are
        ' skipped.
        If e.Column.ReadOnly Then Return
        Dim updateTable As DataRow = Me.BandedGridViewLLE.GetDataRow(e.RowHandle)
        Dim classify = updateTable.Item("classify").ToString()
        If Not (classify IsNot Nothing AndAlso classify <> "") OrElse Not IsNumeric(classify) Then Return
        Dim level As String = updateTable.Item("level").ToString()
        Dim col As BandedGridColumn = CType(e.Column, BandedGridColumn)
        Dim caption As String = updateTable.Item("bfl").ToString() + col.OwnerBand.Caption
        caption = caption.Replace("≥", "")
        If (updateTable.Item("钢筋种类").ToString = "冷轧带肋") OrElse (updateTable.Item("钢筋种类").ToString() = "冷轧扭") Then
            ' This mode prefixes "50" where the Ll grid prefixes "100", so the two modes' captions
            ' differ for the same band.
            caption = 50 & caption
        End If
        ' The key is level, field name, caption and classify, e.g. "2" + "F" + "AB" + "3" gives
        ' "2FAB3", which is the same order DataTableColumnChanging uses for this mode.
        Dim key As String = level + e.Column.FieldName + caption + classify
        If LleDefalutCol.Contains(key) AndAlso LleDefalutCol.Item(key).ToString() <> e.CellValue.ToString() Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub


    Private Sub BandedGridViewLLE_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridViewLLE.CellValueChanged
        Dim updateTable As DataRow = Me.BandedGridViewLLE.GetDataRow(e.RowHandle)
        Dim col As BandedGridColumn = CType(e.Column, BandedGridColumn)
        Dim classify = updateTable.Item("classify").ToString()
        ' The save is skipped unless classify is a non-empty number, which keeps the CInt below
        ' from throwing.
        If Not (classify IsNot Nothing AndAlso classify <> "") OrElse Not IsNumeric(classify) Then Return
        Dim level As String = updateTable.Item("level").ToString()
        Dim caption As String = updateTable.Item("bfl").ToString() + col.OwnerBand.Caption
        caption = caption.Replace("≥", "")
        If ((updateTable.Item("钢筋种类").ToString = "冷轧带肋") OrElse (updateTable.Item("钢筋种类").ToString() = "冷轧扭")) Then
            caption = 50 & caption
        End If
        ' The name is level plus field name, and the caption uses the "50" rule from the draw
        ' handler, so the saved row matches the highlighted cell.
        updateStellJbmgszSql(CInt(classify), level + e.Column.FieldName, caption, CStr(e.Value))
    End Sub

    Private Sub updateStellJbmgszSql(classify As Integer, name As String, caption As String, value As String)
        Try
            Dim strsql As String = ""
            ' The placeholders bind in the order value, name, classify, caption, and the Add calls
            ' follow that order.
            strsql = "update ins_cpt_item_rebar_jbmgsz set value=? where name=? and classify=? and caption=?"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(classify, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(caption, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "错误", CommandType.Text)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
End Class
