''' <summary>
''' Lets the user edit a list of length ranges, each with a lower bound, an upper bound and a chosen
''' lintel; it then validates the list, hands the rows to AGClass and rewrites the prj_AutoGGrider
''' table. Grid rows and the values list are kept parallel: row i has an XLKValues entry in
''' values(i) holding that row's candidate lower bounds, upper bounds, and lintel names with ids.
''' Add_Click appends a row with a matching entry built by a GetXLKValue overload, and Delete_Click
''' removes both and renumbers. The SetItemsVal/CheckVal pairs fill and check the editing combo
''' boxes from the current row's entry, and OK_Click reads grid and values together by index. A
''' single space " " marks an empty cell throughout.
''' </summary>
Public Class AutoGriderForm
    ''' <summary>
    ''' One XLKValues per grid row, at the same index; each GetXLKValue overload appends exactly one
    ''' entry on every path, which keeps this in step with rows added by Add_Click.
    ''' </summary>
    Private values As New ArrayList
    ''' <summary>
    ''' Row number shown in column 0 and saved as the first insert parameter; Add_Click increments
    ''' it before adding, and Delete_Click resets it to 0 and counts it up to the number of rows
    ''' left.
    ''' </summary>
    Private id As Integer = 1
    ''' <summary>
    ''' Receives the validated rows in OK_Click through its values collection, and KeyPress(0) when
    ''' OK is pressed on an empty grid.
    ''' </summary>
    Public AGClass As AutoGirderClass

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf AutoGriderForm_Load
    End Sub

    Private Sub AutoGriderForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub
    ''' <summary>
    ''' Column 0 gets id, columns 1 and 2 get the second lower and upper candidate of the new entry,
    ''' and column 3 gets the blank " " lintel.
    ''' </summary>
    Private Sub Add_Click(sender As Object, e As EventArgs) Handles Add.Click
        ' Incremented before the row is added, so starting from the initial 1 the first added row
        ' is numbered 2.
        id = id + 1
        If (values Is Nothing OrElse values.Count = 0) Then ' 没有数据或者第一次
            ' With no previous row the defaults are used; candidates sit in 1-based Collections
            ' with " " at position 1, so position 2 gives the first row lower 0 and upper 1200.
            Call GetXLKValue()
            If Not values Is Nothing Then
                If values.Count = 0 Then Exit Sub

                DataGridView1.Rows.Add(id, CType(values(0), XLKValues).minValue(2), CType(values(0), XLKValues).maxValue(2), " ")
            End If

        Else
            ' The previous row's upper bound (column 2) seeds the new entry, so the new lower
            ' bound equals it: "1200" gives lower 1200 and upper 1500, which passes OK_Click's
            ' rule that a lower bound is not below the previous upper bound.
            Call GetXLKValue(CType(DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value, String))
            If Not values Is Nothing Then
                If values.Count = 0 Then Exit Sub

                ' A blank " " previous upper bound makes GetXLKValue(String) store only the blank
                ' candidate, so Count is 1 and the row is added with blank bounds.
                If CType(values(values.Count - 1), XLKValues).minValue.Count > 1 Then
                    DataGridView1.Rows.Add(id, CType(values(values.Count - 1), XLKValues).minValue(2), CType(values(values.Count - 1), XLKValues).maxValue(2), " ")
                Else
                    DataGridView1.Rows.Add(id, CType(values(values.Count - 1), XLKValues).minValue(1), CType(values(values.Count - 1), XLKValues).maxValue(1), " ")
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the current row and its values entry, then rebuilds the grid from the remaining rows
    ''' so ids run 1, 2, ... again; this depends on values and rows having the same count and order.
    ''' </summary>
    Private Sub Delete_Click(sender As Object, e As EventArgs) Handles Delete.Click

        Me.id = 0
        If values.Count = 0 Then
            Exit Sub
        End If
        ' With a single entry the grid is just cleared, leaving Me.id at 0 so the next Add numbers
        ' from 1.
        If values.Count = 1 Then
            values.RemoveAt(DataGridView1.CurrentRow.Index)
            DataGridView1.Rows.Clear()
            Exit Sub
        End If
        Dim Index As Integer
        Index = DataGridView1.CurrentRow.Index
        values.RemoveAt(DataGridView1.CurrentRow.Index)
        Dim minArray As String() = Nothing
        Dim maxArray As String() = Nothing
        Dim gripArray As String() = Nothing
        ' Local loop variable that shadows the field; row numbers below go through Me.id.
        Dim id As Integer
        ' Copies columns 1 to 3 of every row except the deleted one, growing the arrays by one
        ' element per kept row.
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If Not i = Index Then
                If minArray Is Nothing Then
                    ReDim minArray(0)
                    ReDim maxArray(0)
                    ReDim gripArray(0)
                Else
                    ReDim Preserve minArray(minArray.Length)
                    ReDim Preserve maxArray(maxArray.Length)
                    ReDim Preserve gripArray(gripArray.Length)
                End If
                minArray(minArray.Length - 1) = DataGridView1.Rows(i).Cells(1).Value
                maxArray(maxArray.Length - 1) = DataGridView1.Rows(i).Cells(2).Value
                gripArray(gripArray.Length - 1) = DataGridView1.Rows(i).Cells(3).Value
            End If
        Next
        DataGridView1.Rows.Clear()
        ' values has already lost the deleted entry, so its count equals the number of kept rows
        ' copied into the arrays.
        For id = 0 To values.Count - 1
            Me.id = Me.id + 1
            DataGridView1.Rows.Add(Me.id, minArray(id), maxArray(id), gripArray(id))
        Next
        ' Selects the row above the deleted one, or the new first row when the first was deleted,
        ' so a current row stays selected for the editing methods.
        If Index = 0 Then
            If DataGridView1.Rows.Count <> 0 Then DataGridView1.CurrentCell = DataGridView1.Rows(0).Cells(0)
        Else
            DataGridView1.CurrentCell = DataGridView1.Rows(Index - 1).Cells(0)
        End If

    End Sub
    ''' <summary>
    ''' Validates every row first; a failing rule shows a message and returns without saving or
    ''' touching AGClass. Bounds are compared as integers and a check is skipped when a bound it
    ''' needs is blank, but a blank bound at the boundary between two rows is itself rejected.
    ''' </summary>
    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        If DataGridView1.RowCount = 0 Then
            ' An empty grid is reported to AGClass with KeyPress(0), and the form closes without
            ' setting DialogResult.
            AGClass.KeyPress(0)
            Me.Close()
            Exit Sub
        End If
        Dim szSQL As String
        Dim j As Integer
        Dim pending As New ArrayList
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If (i = 0) Then ' 第一行
                If Not CType(DataGridView1.Rows(i).Cells(1).Value, String) = " " AndAlso Not CType(DataGridView1.Rows(i).Cells(2).Value, String) = " " Then
                    If CType(DataGridView1.Rows(i).Cells(1).Value, Integer) >= CType(DataGridView1.Rows(i).Cells(2).Value, Integer) Then
                        MsgBox("第1行数据有误！ 【下限值应小于该行上限值】")
                        Exit Sub
                    End If
                End If
                ' The first row may have a blank lower bound, but the next row's lower bound may
                ' not be blank.
                If Not DataGridView1.RowCount = 1 Then
                    If CType(DataGridView1.Rows(1 + i).Cells(1).Value, String) = " " Then
                        MsgBox("第1行数据有误！ 【该行与其下一行有交集】")
                        Exit Sub
                    End If
                End If
            Else
                If Not CType(DataGridView1.Rows(i).Cells(1).Value, String) = " " AndAlso Not CType(DataGridView1.Rows(i).Cells(2).Value, String) = " " Then
                    If CType(DataGridView1.Rows(i).Cells(1).Value, Integer) >= CType(DataGridView1.Rows(i).Cells(2).Value, Integer) Then
                        MsgBox("第" & i + 1 & "行数据有误！ 【下限值应小于该行上限值】")
                        Exit Sub
                    End If
                End If
                ' Only the first row's lower bound and the last row's upper bound can stay blank;
                ' a blank upper bound on the row above is rejected here.
                If CType(DataGridView1.Rows(i - 1).Cells(2).Value, String) = " " Then
                    MsgBox("第" & i + 1 & "行数据有误！ 【该行与其上一行有交集】")
                    Exit Sub
                End If

                If Not CType(DataGridView1.Rows(i).Cells(1).Value, String) = " " Then
                    ' Ranges may touch but not overlap: with a previous upper bound of 1200, a
                    ' lower bound of 1200 passes and 1100 fails.
                    If CType(DataGridView1.Rows(i).Cells(1).Value, Integer) < CType(DataGridView1.Rows(i - 1).Cells(2).Value, Integer) Then
                        MsgBox("第" & i + 1 & "行数据有误！ 【下限值应大于或等于上一行的上限值】")
                        Exit Sub
                    End If
                End If
            End If
            ' buf holds the lower bound, the upper bound, the lintel text and, when found, the
            ' matching lintel id, in that order.
            Dim buf As New Collection
            buf.Add(DataGridView1.Rows(i).Cells(1).Value)
            buf.Add(DataGridView1.Rows(i).Cells(2).Value)
            buf.Add(DataGridView1.Rows(i).Cells(3).Value)
            ' Grider and id are parallel Collections, so the matching position j gives the
            ' lintel's id; the blank " " at position 1 maps to "-1".
            For j = 1 To CType(values(i), XLKValues).Grider.Count
                If CType(DataGridView1.Rows(i).Cells(3).Value, String) = CType(CType(values(i), XLKValues).Grider(j), String) Then
                    buf.Add(CType(values(i), XLKValues).id(j))
                    Exit For
                End If
            Next
            ' j ends past Count only when no name matched, so a row whose lintel text is not in
            ' its entry is left out of pending.
            If j <= CType(values(i), XLKValues).Grider.Count Then pending.Add(buf)
        Next
        ' Rows are collected first and handed to AGClass only after every row has passed
        ' validation, so an early exit adds nothing.
        For Each b As Collection In pending
            AGClass.values.Add(b)
        Next
        ' The table is emptied and then refilled from every grid row, including rows left out of
        ' pending; a failed delete returns before any insert and before DialogResult is set.
        szSQL = "delete from prj_AutoGGrider "
        g_db.SqlParameters.Clear()
        If False = g_db.ExecSQLPara(szSQL, True, "更新数据出错！", System.Data.CommandType.Text) Then
            Exit Sub
        End If
        For I As Integer = 0 To Me.DataGridView1.Rows.Count - 1
            ' Parameters in order are the row number, lower bound, upper bound and lintel text,
            ' filling the table's four columns by position.
            szSQL = "insert into prj_AutoGGrider values(?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CType(Me.DataGridView1.Rows(I).Cells(0).Value, Integer))
            g_db.SqlParameters.Add(CType(Me.DataGridView1.Rows(I).Cells(1).Value, String))
            g_db.SqlParameters.Add(CType(Me.DataGridView1.Rows(I).Cells(2).Value, String))
            g_db.SqlParameters.Add(CType(Me.DataGridView1.Rows(I).Cells(3).Value, String))
            g_db.ExecSQLPara(szSQL, True, "更新数据出错", System.Data.CommandType.Text)
        Next
        ' DialogResult becomes OK only once the delete has succeeded and the inserts have run.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Close_Click(sender As Object, e As EventArgs) Handles Cancle.Click
        Me.Close()
    End Sub
#Region "编辑"
    ''' <summary>
    ''' Offers every lower-bound candidate of the row holding the current cell, including the blank
    ''' " " at position 1.
    ''' </summary>
    Private Sub MinSetItemsVal(ByVal row As Integer, ByVal col As Integer)
        Me.MinBox.Items.Clear()
        For I As Integer = 1 To CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).minValue.Count
            Me.MinBox.Items.Add(CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).minValue(I))
        Next
    End Sub
    ''' <summary>
    ''' Accepts an unchanged value, a blank " ", or anything numeric after trimming; otherwise it
    ''' warns and puts the cell's current value back into MinBox.
    ''' </summary>
    Private Sub MinCheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)
        If CType(Me.DataGridView1.CurrentCell.Value, String) = strVal Then Exit Sub
        If Not strVal = " " Then
            If Not IsNumeric(Trim(strVal)) Then
                MsgBox("输入数据有误！") : CType(Me.MinBox, ComboBox).Text = CType(Me.DataGridView1.CurrentCell.Value, String)
                Exit Sub
            End If
        End If

    End Sub
    Private Sub MaxSetItemsVal(ByVal row As Integer, ByVal col As Integer)
        Me.MaxBox.Items.Clear()
        For I As Integer = 1 To CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).maxValue.Count
            Me.MaxBox.Items.Add(CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).maxValue(I))
        Next
    End Sub
    ''' <summary>
    ''' Same rule as MinCheckVal, applied to MaxBox.
    ''' </summary>
    Private Sub MaxCheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)
        If CType(Me.DataGridView1.CurrentCell.Value, String) = strVal Then Exit Sub
        If Not strVal = " " Then
            If Not IsNumeric(Trim(strVal)) Then
                MsgBox("输入数据有误！") : CType(Me.MaxBox, ComboBox).Text = CType(Me.DataGridView1.CurrentCell.Value, String)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists the current row's lintel names, each in the name(value) form built by GetXLKValue.
    ''' </summary>
    Private Sub GriderSetItemsVal(ByVal row As Integer, ByVal col As Integer)
        Me.GriderBox.Items.Clear()
        For I As Integer = 1 To CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).Grider.Count
            Me.GriderBox.Items.Add(CType(values(Me.DataGridView1.CurrentCell.RowIndex), XLKValues).Grider(I))
        Next
    End Sub
    ''' <summary>
    ''' Accepts only text equal to one of the current row's lintel names, so OK_Click can later find
    ''' its id; otherwise it warns and restores GriderBox.
    ''' </summary>
    Private Sub GriderCheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)
        If CType(Me.DataGridView1.CurrentCell.Value, String) = strVal Then Exit Sub

        Dim issearch As Boolean = False
        For i As Integer = 1 To CType(values(Me.DataGridView1.CurrentRow.Index), XLKValues).Grider.Count
            If strVal = CType(CType(values(Me.DataGridView1.CurrentRow.Index), XLKValues).Grider(i), String) Then
                issearch = True
                Exit For
            End If
        Next
        If Not issearch Then MsgBox("输入格式错误【格式：过梁名(过梁厚度)】 或 本层无此过梁！") : CType(Me.GriderBox, ComboBox).Text = CType(Me.DataGridView1.CurrentCell.Value, String)
    End Sub
#End Region
    ''' <summary>
    ''' Appends one default entry: lower candidates " ", 0, 900, 1200, ... 2400, upper candidates "
    ''' ", 1200, 1500, ... 3000, and the lintel list read from the database.
    ''' </summary>
    Private Sub GetXLKValue()
        Dim xlkValue As New XLKValues ' 创建一个过梁对象
        xlkValue.minValue = New Collection
        xlkValue.maxValue = New Collection
        xlkValue.Grider = New Collection
        xlkValue.id = New Collection
        ' Position 1 of each Collection is the blank " ", so position 2 holds the default that
        ' Add_Click shows.
        For i As Integer = 0 To 7
            If i = 0 Then
                xlkValue.minValue.Add(" ")
            ElseIf i = 1 Then
                xlkValue.minValue.Add(0)
            Else
                xlkValue.minValue.Add((i + 1) * 300)
            End If
            If i = 0 Then
                xlkValue.maxValue.Add(" ")
            Else
                xlkValue.maxValue.Add((i + 3) * 300)
            End If
        Next
        ' The blank lintel and id "-1" are added first, and later pairs are added in the same
        ' loop, so position j in Grider and id refers to the same lintel.
        xlkValue.Grider.Add(" ")
        xlkValue.id.Add("-1")
        ' 读取构件数据
        Dim ds As DataSet = Nothing, sql As String = ""
        Dim tmp As String = ""
        ' Reads the items whose pid is the parameter below, each with the value from its parameter
        ' rows, in Orderid order.
        sql = "select a.id,a.name,c.value from pub_cpt_item a,pub_cpt_item b,pub_cpt_item_param c where a.pid=b.pid and a.id=b.id and b.id=c.pid and b.pid=? order by a.Orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(16)    ' 过梁ID
        ' On a failed query or no rows the entry is still appended, with only the blank lintel, so
        ' values keeps one entry per row.
        If False = g_db.QueryInterfacePara(sql, ds, "查询构件数据出错！") Then
            values.Add(xlkValue)
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            values.Add(xlkValue)
            Exit Sub
        End If
        tmp = ""
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' The display text is name(value), the form GriderCheckVal requires and OK_Click
            ' matches against.
            tmp = CType(ds.Tables(0).Rows(i)("name"), String) & "(" & CType(ds.Tables(0).Rows(i)("value"), String) & ")"
            xlkValue.Grider.Add(tmp)
            xlkValue.id.Add(CType(ds.Tables(0).Rows(i)("id"), String))
        Next
        values.Add(xlkValue)
        ds.Dispose() : ds = Nothing
    End Sub
    ''' <summary>
    ''' Builds candidates from the previous row's upper bound str, which must be " " or convertible
    ''' to Integer.
    ''' </summary>
    Private Sub GetXLKValue(ByVal str As String)
        Dim xlkValue As New XLKValues ' 创建一个过梁对象
        xlkValue.minValue = New Collection
        xlkValue.maxValue = New Collection
        xlkValue.Grider = New Collection
        xlkValue.id = New Collection
        If str = " " Then
            xlkValue.minValue.Add(" ")
            xlkValue.maxValue.Add(" ")
        Else
            For i As Integer = 0 To 7
                If i = 0 Then
                    xlkValue.minValue.Add(" ")
                ElseIf i = 1 Then
                    xlkValue.minValue.Add(CType(str, Integer))
                Else
                    ' Later lower candidates start from str rounded to hundreds by CInt, which
                    ' rounds halves to even: "1260" gives 1260, 1600, 1900, ... 3100, while "1250"
                    ' rounds down to 1200.
                    xlkValue.minValue.Add(CInt(CType(str, Integer) / 100) * 100 + (i - 1) * 300)
                End If
                If i = 0 Then
                    xlkValue.maxValue.Add(" ")
                Else
                    ' minValue(i + 1) is the lower candidate just added for this i, so each upper
                    ' candidate is that lower candidate rounded to hundreds plus 300; for "1260"
                    ' the first one is 1600.
                    xlkValue.maxValue.Add(CInt(CType(xlkValue.minValue(i + 1), Integer) / 100) * 100 + 300)
                End If
            Next
        End If
        xlkValue.Grider.Add(" ")
        xlkValue.id.Add("-1")
        ' 读取构件数据
        Dim ds As DataSet = Nothing, sql As String = ""
        Dim tmp As String = ""
        sql = "select a.id,a.name,c.value from pub_cpt_item a,pub_cpt_item b,pub_cpt_item_param c where a.pid=b.pid and a.id=b.id and b.id=c.pid and b.pid=? order by a.Orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(16)    ' 过梁ID
        If False = g_db.QueryInterfacePara(sql, ds, "查询构件数据出错！") Then
            values.Add(xlkValue)
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            values.Add(xlkValue)
            Exit Sub
        End If
        tmp = ""
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            tmp = CType(ds.Tables(0).Rows(i)("name"), String) & "(" & CType(ds.Tables(0).Rows(i)("value"), String) & ")"
            xlkValue.Grider.Add(tmp)
            xlkValue.id.Add(CType(ds.Tables(0).Rows(i)("id"), String))
        Next
        values.Add(xlkValue)
        ds.Dispose() : ds = Nothing
    End Sub
    ''' <summary>
    ''' Builds the entry for an existing row: rowdate(1) is the lower bound and rowdate(2) the upper
    ''' bound, each " " or an integer.
    ''' </summary>
    Private Sub GetXLKValue(ByVal rowdate As DataRow)
        Dim xlkValue As New XLKValues ' 创建一个过梁对象 
        xlkValue.minValue = New Collection
        xlkValue.maxValue = New Collection
        xlkValue.Grider = New Collection
        xlkValue.id = New Collection
        For i As Integer = 0 To 7
            If i = 0 Then
                xlkValue.minValue.Add(" ")
            ElseIf i = 1 Then
                ' A given lower bound of 600 yields candidates 600, 900, 1200, ... 2400; a blank
                ' one yields 900, 1200, ... 2700.
                If CType(rowdate(1), String) <> " " Then
                    xlkValue.minValue.Add(CType(rowdate(1), Integer))
                Else
                    xlkValue.minValue.Add((i + 2) * 300)
                End If
            Else
                If CType(rowdate(1), String) <> " " Then
                    xlkValue.minValue.Add(CInt(CType(rowdate(1), Integer) / 100) * 100 + (i - 1) * 300)
                Else
                    xlkValue.minValue.Add((i + 2) * 300)
                End If

            End If
            If i = 0 Then
                xlkValue.maxValue.Add(" ")
            ElseIf i = 1 Then
                ' Upper candidates follow the same pattern from rowdate(2); a blank upper bound
                ' yields 1500, 1800, ... 3300.
                If CType(rowdate(2), String) <> " " Then
                    xlkValue.maxValue.Add(CType(rowdate(2), Integer))
                Else
                    xlkValue.maxValue.Add((i + 4) * 300)
                End If
            Else
                If CType(rowdate(2), String) <> " " Then
                    xlkValue.maxValue.Add(CInt(CType(rowdate(2), Integer) / 100) * 100 + (i - 1) * 300)
                Else
                    xlkValue.maxValue.Add((i + 4) * 300)
                End If

            End If
        Next
        xlkValue.Grider.Add(" ")
        xlkValue.id.Add("-1")
        ' 读取构件数据
        Dim ds As DataSet = Nothing, sql As String = ""
        Dim tmp As String = ""
        sql = "select a.id,a.name,c.value from pub_cpt_item a,pub_cpt_item b,pub_cpt_item_param c where a.pid=b.pid and a.id=b.id and b.id=c.pid and b.pid=? order by a.Orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(16)    ' 过梁ID
        ' The query and the fallback of appending the entry with only the blank lintel match the
        ' other two overloads.
        If False = g_db.QueryInterfacePara(sql, ds, "查询构件数据出错！") Then
            values.Add(xlkValue)
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            values.Add(xlkValue)
            Exit Sub
        End If
        tmp = ""
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            tmp = CType(ds.Tables(0).Rows(i)("name"), String) & "(" & CType(ds.Tables(0).Rows(i)("value"), String) & ")"
            xlkValue.Grider.Add(tmp)
            xlkValue.id.Add(CType(ds.Tables(0).Rows(i)("id"), String))
        Next
        values.Add(xlkValue)
        ds.Dispose() : ds = Nothing
    End Sub
End Class
