' Handles the project form's four paper grids (grdPaper, grdpaper1, grdpaper2, grdpaper3): adding
' and deleting rows, choosing start and end floors through the shared ComboFloor control, checking
' floor ranges for overlap, and re-sorting rows by start floor. In each grid, column 1 holds the
' start floor and column 2 the end floor, and column 3 moves with them when rows are reordered;
' the "基础层" label is read as floor -100 throughout. grdpaper2 is the exception in format: its
' floor cells carry a metre value in parentheses, so it has its own parsing branches and its own
' copy of the sort. ComboFloor_SelectedIndexChanged sets the form's IsRight flag and labMsg text,
' and btnSave_Click writes everything through the Save* methods, then removes stored compute
' results for floor groups that no longer exist.
Imports System.Windows.Forms
Imports Func
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saving goes ahead only when both validation checks pass. The Save* calls then run in a fixed
    ''' sequence before stale compute results are deleted, and the dialog closes with OK only after
    ''' all of that has finished.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Me.IsRightData() = False Then Exit Sub
        If Me.IsRightPaper() = False Then Exit Sub

        SaveProModeDel()
        SavePrj_Project()
        Saveprj_floor()
        SavePrj_Paper()
        SavePrj_cpt_TQD()
        SavePrj_cpt_TQD2()
        SavePrj_cpt_GirderTJ()

        '删除原有但删除的楼层组
        Dim cal As New CalRuleClass
        ' ModifyFloorNums starts as Nothing and is handed to PaperClass.ResoleveCalsFloor. If it
        ' is still Nothing afterwards while OrigFloorNums is set, the Else branch below deletes
        ' every row of ins_compute_result.
        Dim ModifyFloorNums() As String = Nothing
        PaperClass.ResoleveCalsFloor(ModifyFloorNums)

        If OrigFloorNums IsNot Nothing Then
            Dim i As Integer, j As Integer, k As Integer
            Dim IsFound As Boolean
            Dim calfrom As Integer, calto As Integer
            If ModifyFloorNums IsNot Nothing Then
                ' Each original floor-group string is looked up in the new list. A group that is
                ' missing there has its compute results deleted by its from/to floor pair.
                For i = 0 To OrigFloorNums.Length - 1
                    j = 0
                    ' Exit For leaves j at the matching index, while a full pass leaves j equal to
                    ' ModifyFloorNums.Length; the test below reads that as "not found". For
                    ' example, with OrigFloorNums {"A","B"} and ModifyFloorNums {"A"}, "B" ends
                    ' with j = 1 = Length and its results are deleted.
                    For j = 0 To ModifyFloorNums.Length - 1
                        If OrigFloorNums(i) = ModifyFloorNums(j) Then
                            Exit For
                        End If
                    Next
                    If j >= ModifyFloorNums.Length Then
                        ' PaperClass turns the group string back into numeric floor bounds, so the
                        ' delete can match the floorfrom and floorto columns.
                        calfrom = PaperClass.Getlayerfrom(OrigFloorNums(i))
                        calto = PaperClass.Getlayerto(OrigFloorNums(i))
                        Dim sql As String = "delete from ins_compute_result where floorfrom=? and floorto=?"
                        ' The shared parameter list on g_Projectdb is cleared first so values from
                        ' earlier commands do not carry into this positional query. The two values
                        ' then fill the ? placeholders in order.
                        g_Projectdb.SqlParameters.Clear()
                        g_Projectdb.SqlParameters.Add(calfrom)
                        g_Projectdb.SqlParameters.Add(calto)
                        g_Projectdb.ExecSQLPara(sql, True)
                    Else

                    End If
                Next
            Else
                Dim sql As String = "delete from ins_compute_result"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.ExecSQLPara(sql, True)
            End If

        End If

        ' DialogResult is set before Close so that a caller using ShowDialog sees OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPaperdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperDel.Click
        ' Only the row holding the current cell is removed, and only after the user answers Yes.
        ' The same pattern repeats for the other three grids.
        If MsgBox("这张图纸的图层将删除是否确定", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.grdPaper.CurrentRow Is Nothing Then Exit Sub
        Me.grdPaper.Rows.RemoveAt(Me.grdPaper.CurrentRow.Index)
    End Sub

    Private Sub btnPaperdel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperDel1.Click
        If MsgBox("这张图纸的图层将删除是否确定", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.grdpaper1.CurrentRow Is Nothing Then Exit Sub
        Me.grdpaper1.Rows.RemoveAt(Me.grdpaper1.CurrentRow.Index)
    End Sub
    Private Sub btnPaperdel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperDel2.Click
        If MsgBox("这张图纸的图层将删除是否确定", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.grdpaper2.CurrentRow Is Nothing Then Exit Sub
        Me.grdpaper2.Rows.RemoveAt(Me.grdpaper2.CurrentRow.Index)
    End Sub
    Private Sub btnPaperdel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperDel3.Click
        If MsgBox("这张图纸的图层将删除是否确定", MsgBoxStyle.YesNo, "算量") = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.grdpaper3.CurrentRow Is Nothing Then Exit Sub
        Me.grdpaper3.Rows.RemoveAt(Me.grdpaper3.CurrentRow.Index)
    End Sub
    ''' <summary>
    ''' New rows are always inserted at the top. GetMinFloorNum is given the grid and row 0, and its
    ''' floornum result goes into both the start and end columns, so the row begins as a
    ''' single-floor range. Focus then moves to column 3.
    ''' </summary>
    Private Sub btnPaperadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperAdd.Click
        If Me.grdPaper Is Nothing Then Exit Sub
        Me.grdPaper.Rows.Insert(0)
        Dim floornum As String = ""
        Me.GetMinFloorNum(Me.grdPaper, 0, floornum)
        Me.grdPaper.Rows(0).Cells(1).Value = floornum
        Me.grdPaper.Rows(0).Cells(2).Value = floornum
        Me.grdPaper.CurrentCell = Me.grdPaper.Rows(0).Cells(3)
    End Sub

    Private Sub btnPaperadd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperAdd1.Click
        If Me.grdpaper1 Is Nothing Then Exit Sub
        Me.grdpaper1.Rows.Insert(0)
        Dim floornum As String = ""
        Me.GetMinFloorNum(Me.grdpaper1, 0, floornum)
        Me.grdpaper1.Rows(0).Cells(1).Value = floornum
        Me.grdpaper1.Rows(0).Cells(2).Value = floornum

        Me.grdpaper1.CurrentCell = Me.grdpaper1.Rows(0).Cells(3)
    End Sub

    Private Sub btnPaperadd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperAdd2.Click
        If Me.grdpaper2 Is Nothing Then Exit Sub
        Me.grdpaper2.Rows.Insert(0)
        Dim floornum As String = ""
        Me.GetMinFloorNum(Me.grdpaper2, 0, floornum)
        Me.grdpaper2.Rows(0).Cells(1).Value = floornum
        Me.grdpaper2.Rows(0).Cells(2).Value = floornum
        Me.grdpaper2.CurrentCell = Me.grdpaper2.Rows(0).Cells(3)
    End Sub

    Private Sub btnPaperadd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPaperAdd3.Click
        If Me.grdpaper3 Is Nothing Then Exit Sub
        Me.grdpaper3.Rows.Insert(0)
        Dim floornum As String = ""
        Me.GetMinFloorNum(Me.grdpaper3, 0, floornum)
        Me.grdpaper3.Rows(0).Cells(1).Value = floornum
        Me.grdpaper3.Rows(0).Cells(2).Value = floornum
        Me.grdpaper3.CurrentCell = Me.grdpaper3.Rows(0).Cells(3)
    End Sub

    ''' <summary>
    ''' Only the start (1) and end (2) floor columns bring up floor selection through ComboVisible;
    ''' clicks on other columns do nothing here.
    ''' </summary>
    Private Sub grdpaper_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPaper.CellClick
        If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
            ComboVisible(Me.grdPaper, e.RowIndex)
        End If
    End Sub
    Private Sub grdpaper1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper1.CellClick
        If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
            ComboVisible(Me.grdpaper1, e.RowIndex)
        End If
    End Sub
    Private Sub grdpaper2_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper2.CellClick
        If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
            ComboVisible(Me.grdpaper2, e.RowIndex)
        End If
    End Sub
    Private Sub grdpaper3_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper3.CellClick
        If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
            ComboVisible(Me.grdpaper3, e.RowIndex)
        End If
    End Sub


    ''' <summary>
    ''' Returns False when floor falls inside the inclusive start–end range of any other row, and
    ''' True otherwise, including for an empty grid. The row at curIndex and rows with a blank start
    ''' or end are skipped. For example, with another row spanning 2 to 4, floor 4 gives False and
    ''' floor 5 gives True.
    ''' </summary>
    Private Function IsNeedFloor(ByVal grd As DataGridView, ByVal floor As Integer, ByVal curIndex As Integer) As Boolean
        '楼层是否被占用
        If grd.Rows.Count = 0 Then Return True
        Dim Indexfrom As Integer = 0
        Dim Indexto As Integer = 0
        For i As Integer = 0 To grd.Rows.Count - 1
            If i = curIndex Then Continue For
            If grd.Rows(i).Cells(1).Value Is Nothing Or grd.Rows(i).Cells(2).Value Is Nothing Then Continue For
            If CType(grd.Rows(i).Cells(1).Value, String) = "" Or CType(grd.Rows(i).Cells(2).Value, String) = "" Then Continue For
            ' grdpaper2 cells hold a floor followed by a parenthesised metre value, so the number
            ' is taken as the text before "(", and any cell containing "基础层" counts as -100. The
            ' other grids hold the bare floor text.
            If grd.Name = "grdpaper2" Then
                If CType(grd.Rows(i).Cells(1).Value, String).Contains("基础层") Then
                    Indexfrom = -100
                Else
                    Indexfrom = CType(CType(grd.Rows(i).Cells(1).Value, String).Substring(0, CType(grd.Rows(i).Cells(1).Value, String).IndexOf("("c)), Integer)
                End If
                If CType(grd.Rows(i).Cells(2).Value, String).Contains("基础层") Then
                    Indexto = -100
                Else
                    Indexto = CType(CType(grd.Rows(i).Cells(2).Value, String).Substring(0, CType(grd.Rows(i).Cells(2).Value, String).IndexOf("("c)), Integer)
                End If
            Else
                If CType(grd.Rows(i).Cells(1).Value, String) = "基础层" Then
                    Indexfrom = -100
                Else
                    Indexfrom = CType(grd.Rows(i).Cells(1).Value, Integer)
                End If

                If CType(grd.Rows(i).Cells(2).Value, String) = "基础层" Then
                    Indexto = -100
                Else
                    Indexto = CType(grd.Rows(i).Cells(2).Value, Integer)
                End If
            End If

            If floor >= Indexfrom AndAlso floor <= Indexto Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Leaving the combo reruns the selection handler with no sender or args. This way, text typed
    ''' into the combo, and not only a picked item, is validated and written into the cell.
    ''' </summary>
    Private Sub ComboFloor_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFloor.Leave
        ComboFloor_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the combo's choice into the current cell of whichever grid hosts ComboFloor, then
    ''' validates that row's start and end, updating labMsg and IsRight. Each failing check sets
    ''' IsRight to False and exits, so later checks do not run. IsRight becomes True only when every
    ''' check passes and no confirmation is declined.
    ''' </summary>
    Private Sub ComboFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFloor.SelectedIndexChanged
        If ComboFloor.Items.Count = 0 Then Exit Sub
        ' Text that is not one of the combo's items is ignored. This also covers the Leave call
        ' when the user typed an unknown floor.
        If ComboFloor.Items.Contains(ComboFloor.Text) = False Then Exit Sub
        Dim LDMHeight As Double = GetLdmHeight()
        Dim floorfrom As String
        Dim floorto As String
        Dim origvalue As String = ""

        Dim completFloor As String
        ' For grdpaper2, the stored value is the floor text followed by GetfloorJGBG's result for
        ' that floor and the LDM height, in the form floor & "(" & value & "m)". "基础层" is passed
        ' to GetfloorJGBG as -100.
        If ComboFloor.Parent Is grdpaper2 Then
            origvalue = grdpaper2.CurrentCell.Value
            Dim floornum As Integer = 0
            If ComboFloor.Text = "基础层" Then
                floornum = -100
            Else
                floornum = CType(ComboFloor.Text, Integer)
            End If
            grdpaper2.CurrentCell.Value = ComboFloor.Text & "(" & CType(GetfloorJGBG(floornum, LDMHeight), String) & "m)"
            ' Choosing a start floor fills a blank end floor with the same value, so a
            ' single-floor range needs only one pick.
            If grdpaper2.CurrentCell.ColumnIndex = 1 Then
                If grdpaper2.CurrentRow.Cells(2).Value Is Nothing OrElse CType(grdpaper2.CurrentRow.Cells(2).Value, String) = "" Then
                    grdpaper2.CurrentRow.Cells(2).Value = grdpaper2.CurrentCell.Value
                End If
            End If
        Else
            ' Any other host is cast to DataGridView and receives the plain combo text with no
            ' suffix.
            Dim dgv As DataGridView = CType(ComboFloor.Parent, DataGridView)
            origvalue = dgv.CurrentCell.Value
            dgv.CurrentCell.Value = ComboFloor.Text

            If dgv.CurrentCell.ColumnIndex = 1 Then
                If dgv.CurrentRow.Cells(2).Value Is Nothing OrElse CType(dgv.CurrentRow.Cells(2).Value, String) = "" Then
                    dgv.CurrentRow.Cells(2).Value = dgv.CurrentCell.Value
                End If

            End If

        End If
        floorfrom = ""
        floorto = ""

        ' Both ends are read back from the row just written, so the checks below see the new value
        ' together with the row's other end.
        floorfrom = CType(CType(ComboFloor.Parent, DataGridView).CurrentRow.Cells(1).Value, String)
        If floorfrom Is Nothing OrElse floorfrom = "" Then
            Me.labMsg.Text = "请选择起始楼层"
            Me.IsRight = False
            Exit Sub
        End If
        floorto = CType(CType(ComboFloor.Parent, DataGridView).CurrentRow.Cells(2).Value, String)
        If floorto Is Nothing OrElse floorto = "" Then
            Me.labMsg.Text = "请选择终止楼层"
            Me.IsRight = False
            Exit Sub
        End If
        ' Whether the values carry a parenthesised suffix is judged from the start cell alone and
        ' then applied to both ends. The foundation label becomes "-100" in either format; for
        ' example, "3(x m)" and "5(y m)" become "3" and "5".
        If floorfrom.Contains("(") = True Then
            If floorfrom.Contains("基础层") Then
                floorfrom = "-100"
            Else
                floorfrom = floorfrom.Substring(0, floorfrom.IndexOf("("c))
            End If
            If floorto.Contains("基础层") Then
                floorto = "-100"
            Else
                floorto = floorto.Substring(0, floorto.IndexOf("("c))
            End If
        Else
            If floorfrom = "基础层" Then
                floorfrom = "-100"
            End If
            If floorto = "基础层" Then
                floorto = "-100"
            End If
        End If

        ' A start above the end is rejected, for example start 5 with end 3.
        If CType(floorfrom, Integer) > CType(floorto, Integer) Then
            Me.labMsg.Text = "起始楼层不能大于终止楼层"
            Me.IsRight = False
            Exit Sub
        End If

        Me.labMsg.Text = ""


        ' The range is then checked against every other row of the same grid. Ranges that only
        ' touch, such as 3–5 and 5–7, still count as crossing.
        If IsCrossfloor(CType(floorfrom, Integer), CType(floorto, Integer), CType(ComboFloor.Parent, DataGridView), CType(ComboFloor.Parent, DataGridView).CurrentRow.Index) = True Then
            Me.labMsg.Text = "楼层交叉"
            Me.IsRight = False
            Exit Sub
        Else
            Me.labMsg.Text = ""
        End If

        ' strFloor keeps the cell's previous raw text so it can be restored, while origvalue is
        ' reduced to a comparable floor number. An empty previous value becomes the sentinel
        ' "1000", which the test below treats as nothing having been set before.
        Dim strFloor As String = origvalue
        If origvalue = "" Then
            origvalue = "1000"
        Else
            If origvalue.Contains("(") Then
                If origvalue.Contains("基础层") Then
                    origvalue = "-100"
                Else
                    origvalue = origvalue.Substring(0, origvalue.IndexOf("("c))
                End If
            Else
                If origvalue = "基础层" Then
                    origvalue = "-100"
                End If
            End If
        End If
        ' completFloor is the new floor in the same numeric-string form, so for grdpaper2 the bare
        ' combo text compares directly with the parsed previous value.
        completFloor = ComboFloor.Text
        If completFloor = "" Then
            completFloor = "1000"
        Else
            If completFloor = "基础层" Then
                completFloor = "-100"
            End If
        End If
        ' Changing an already-set start floor to a different one asks for confirmation. For
        ' example, a start cell changing from "3" to "5" prompts, while a first choice on an empty
        ' cell or reselecting "3" does not. Declining puts the old text back into the cell and the
        ' combo, and exits without changing IsRight.
        If CType(ComboFloor.Parent, DataGridView).CurrentCell.ColumnIndex = 1 AndAlso Not origvalue Is Nothing AndAlso origvalue <> "" AndAlso origvalue <> "1000" AndAlso completFloor <> origvalue Then
            If MsgBox("这张图纸的图层将删除是否确定", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                If ComboFloor.Parent Is grdPaper Then
                    grdPaper.CurrentCell.Value = strFloor
                ElseIf ComboFloor.Parent Is grdpaper1 Then
                    grdpaper1.CurrentCell.Value = strFloor
                ElseIf ComboFloor.Parent Is grdpaper2 Then
                    grdpaper2.CurrentCell.Value = strFloor
                ElseIf ComboFloor.Parent Is grdpaper3 Then
                    grdpaper3.CurrentCell.Value = strFloor
                End If
                ComboFloor.Text = strFloor
                Exit Sub
            End If

        End If
        IsRight = True
    End Sub

    ''' <summary>
    ''' Reports whether the inclusive range layerfrom..layerto overlaps any other row of grd. The
    ''' row at curIndex and rows with a blank start or end are ignored, and cells are parsed the
    ''' same way as in IsNeedFloor.
    ''' </summary>
    Private Function IsCrossfloor(ByVal layerfrom As Integer, ByVal layerto As Integer, ByVal grd As DataGridView, ByVal curIndex As Integer) As Boolean
        Dim Indexfrom As Integer = 0
        Dim Indexto As Integer = 0
        For i As Integer = 0 To grd.Rows.Count - 1
            If i = curIndex Then Continue For
            If grd.Rows(i).Cells(1).Value Is Nothing Or grd.Rows(i).Cells(2).Value Is Nothing Then Continue For
            If CType(grd.Rows(i).Cells(1).Value, String) = "" Or CType(grd.Rows(i).Cells(2).Value, String) = "" Then Continue For
            If grd.Name = "grdpaper2" Then
                If CType(grd.Rows(i).Cells(1).Value, String).Contains("基础层") Then
                    Indexfrom = -100
                Else
                    Indexfrom = CType(CType(grd.Rows(i).Cells(1).Value, String).Substring(0, CType(grd.Rows(i).Cells(1).Value, String).IndexOf("("c)), Integer)
                End If
                If CType(grd.Rows(i).Cells(2).Value, String).Contains("基础层") Then
                    Indexto = -100
                Else
                    Indexto = CType(CType(grd.Rows(i).Cells(2).Value, String).Substring(0, CType(grd.Rows(i).Cells(2).Value, String).IndexOf("("c)), Integer)
                End If
            Else
                If CType(grd.Rows(i).Cells(1).Value, String) = "基础层" Then
                    Indexfrom = -100
                Else
                    Indexfrom = CType(grd.Rows(i).Cells(1).Value, Integer)
                End If

                If CType(grd.Rows(i).Cells(2).Value, String) = "基础层" Then
                    Indexto = -100
                Else
                    Indexto = CType(grd.Rows(i).Cells(2).Value, Integer)
                End If
            End If

            ' Two ranges miss each other only when one starts above the other's end; in every
            ' other case they overlap. With an existing row 3..5, a new range 6..8 passes, while
            ' 5..7 or 1..3 is reported as crossing.
            If Not (Indexfrom > layerto Or Indexto < layerfrom) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' This overload applies the same inclusive overlap test to the floor-group rows of grdfloor.
    ''' PaperClass.Getlayerfrom and Getlayerto turn each row's column 0 text into bounds, and the
    ''' row at index is skipped.
    ''' </summary>
    Private Function IsCrossfloor(ByVal layerfrom As Integer, ByVal layerto As Integer, ByVal index As Integer) As Boolean
        Dim fromfloor As Integer
        Dim tofloor As Integer
        For i As Integer = 0 To Me.grdfloor.RowCount - 1
            If i = index Then Continue For
            fromfloor = PaperClass.Getlayerfrom(CType(Me.grdfloor.Rows(i).Cells(0).Value, String)) '多个楼列表
            tofloor = PaperClass.Getlayerto(CType(Me.grdfloor.Rows(i).Cells(0).Value, String))
            If Not (fromfloor > layerto Or tofloor < layerfrom) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Leaving any cell hides the shared combo and re-sorts the grid, so rows can reorder as soon
    ''' as a start floor has been entered.
    ''' </summary>
    Private Sub grdPaper_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdPaper.CellLeave
        ComboFloor.Visible = False
        Me.OrderPaperFloor(grdPaper)
    End Sub
    Private Sub grdpaper1_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper1.CellLeave
        ComboFloor.Visible = False
        Me.OrderPaperFloor(grdpaper1)
    End Sub

    ''' <summary>
    ''' grdpaper2 has its own copy of the sort because its start cells carry a parenthesised suffix:
    ''' the key is the text before "(", with "基础层" read as -100. Apart from that parsing, the
    ''' ordering steps match OrderPaperFloor.
    ''' </summary>
    Private Sub grdpaper2_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper2.CellLeave
        Me.ComboFloor.Visible = False
        If grdpaper2.CurrentRow Is Nothing Then Exit Sub
        If CType(grdpaper2.CurrentRow.Cells(1).Value, String) = "" Then Exit Sub
        Dim rowNothing As Integer
        Dim Key As Integer
        Dim MyRowStart As DataGridViewRow = New DataGridViewRow
        ' The outer loop stops at the second-to-last row because the inner scan needs at least one
        ' row after i.
        For i As Integer = 0 To grdpaper2.Rows.Count - 2
            MyRowStart = grdpaper2.Rows(i)
            If CType(MyRowStart.Cells(1).Value, String) = "" Then Continue For
            Dim strFloor As String = CType(MyRowStart.Cells(1).Value, String).Substring(0, CType(MyRowStart.Cells(1).Value, String).IndexOf("("c))
            If strFloor = "基础层" Then
                Key = -100
            Else
                Key = CType(strFloor, Integer)
            End If
            rowNothing = 0
            Dim Index As Integer = System.Int32.MinValue
            Dim MyFloorNumStr As String = Nothing
            Dim MyFloorBeginStr As String = Nothing
            Dim MyFloorEndStr As String = Nothing
            For j As Integer = i + 1 To grdpaper2.Rows.Count - 1
                Dim MyRow0 As DataGridViewRow = grdpaper2.Rows(j)
                If CType(MyRow0.Cells(1).Value, String) = "" Then Continue For
                Dim MyFloorNumStr0 As String = CType(MyRow0.Cells(1).Value, String).Substring(0, CType(MyRow0.Cells(1).Value, String).IndexOf("("c))
                Dim Key0 As Integer
                If MyFloorNumStr0 = "基础层" Then
                    Key0 = -100
                Else
                    Key0 = CInt(MyFloorNumStr0)
                End If
                If Key < Key0 Then
                    If Key0 > Index Then
                        Index = Key0
                        MyFloorNumStr = CType(MyRow0.Cells(1).Value, String)
                        MyFloorBeginStr = CType(MyRow0.Cells(2).Value, String)
                        MyFloorEndStr = CType(MyRow0.Cells(3).Value, String)
                        rowNothing = j
                    End If
                End If
            Next

            If rowNothing > i Then
                grdpaper2.Rows(rowNothing).Cells(1).Value = grdpaper2.Rows(i).Cells(1).Value
                grdpaper2.Rows(rowNothing).Cells(2).Value = grdpaper2.Rows(i).Cells(2).Value
                grdpaper2.Rows(rowNothing).Cells(3).Value = grdpaper2.Rows(i).Cells(3).Value
                grdpaper2.Rows(i).Cells(1).Value = MyFloorNumStr
                grdpaper2.Rows(i).Cells(2).Value = MyFloorBeginStr
                grdpaper2.Rows(i).Cells(3).Value = MyFloorEndStr
            Else
            End If
        Next
    End Sub
    Private Sub grdpaper3_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdpaper3.CellLeave
        ComboFloor.Visible = False
        Me.OrderPaperFloor(grdpaper3)
    End Sub
    ''' <summary>
    ''' grdpaper1 also re-sorts whenever its current cell changes, not only when a cell is left.
    ''' </summary>
    Private Sub grdpaper1_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdpaper1.CurrentCellChanged
        ComboFloor.Visible = False
        Me.OrderPaperFloor(grdpaper1)
    End Sub
    ''' <summary>
    ''' Sorts rows by start floor from highest to lowest with a selection pass. For each row i, it
    ''' finds the highest start floor among later rows that is above row i's, then swaps columns 1
    ''' to 3 between the two rows. For example, start floors 1, 3, 2 become 3, 1, 2 after i = 0 and
    ''' 3, 2, 1 after i = 1. Column 0 and any columns past 3 stay with their row position.
    ''' </summary>
    Private Sub OrderPaperFloor(ByRef grd As DataGridView)
        If grd.CurrentRow Is Nothing Then Exit Sub
        ' No reordering happens while the current row has no start floor yet, such as right after
        ' a blank row has been added.
        If CType(grd.CurrentRow.Cells(1).Value, String) = "" Then Exit Sub
        Dim Key As Integer
        Dim MyRowStart As DataGridViewRow = New DataGridViewRow
        For i As Integer = 0 To grd.Rows.Count - 2
            MyRowStart = grd.Rows(i)
            If CType(MyRowStart.Cells(1).Value, String) = "基础层" Then
                Key = -100
            Else
                If CType(MyRowStart.Cells(1).Value, String) = "" Then Continue For
                ' A non-numeric start floor shows a message. In the outer loop it ends only that
                ' pass, while one found in the inner scan ends the whole sort; rows already
                ' swapped stay as they are.
                If IsNumeric(MyRowStart.Cells(1).Value) = False Then MsgBox("输入不合法！") : Exit For
                Key = CInt(MyRowStart.Cells(1).Value)

            End If

            Dim rowNothing As Integer = 0
            ' Index starts at Int32.MinValue so the first later row whose key exceeds Key becomes
            ' the candidate. rowNothing stays 0 when no later row is higher, and the rowNothing >
            ' i test then skips the swap.
            Dim Index As Integer = System.Int32.MinValue
            Dim MyFloorNumStr As String = Nothing
            Dim MyFloorBeginStr As String = Nothing
            Dim MyFloorEndStr As String = Nothing
            For j As Integer = i + 1 To grd.Rows.Count - 1
                Dim MyRow0 As DataGridViewRow = grd.Rows(j)
                Dim Key0 As Integer
                If CType(MyRow0.Cells(1).Value, String) = "基础层" Then
                    Key0 = -100
                Else
                    If CType(MyRow0.Cells(1).Value, String) = "" Then Continue For
                    If IsNumeric(MyRow0.Cells(1).Value) = False Then MsgBox("输入不合法！") : Exit Sub
                    Key0 = CInt(MyRow0.Cells(1).Value)
                End If
                If Key < Key0 Then
                    If Key0 > Index Then
                        Index = Key0
                        MyFloorNumStr = CType(MyRow0.Cells(1).Value, String)
                        MyFloorBeginStr = CType(MyRow0.Cells(2).Value, String)
                        MyFloorEndStr = CType(MyRow0.Cells(3).Value, String)
                        rowNothing = j
                    End If
                End If
            Next

            ' Values are swapped cell by cell rather than moving row objects, so the current cell
            ' stays at the same grid position while its data may move to another row.
            If rowNothing > i Then
                grd.Rows(rowNothing).Cells(1).Value = grd.Rows(i).Cells(1).Value
                grd.Rows(rowNothing).Cells(2).Value = grd.Rows(i).Cells(2).Value
                grd.Rows(rowNothing).Cells(3).Value = grd.Rows(i).Cells(3).Value
                grd.Rows(i).Cells(1).Value = MyFloorNumStr
                grd.Rows(i).Cells(2).Value = MyFloorBeginStr
                grd.Rows(i).Cells(3).Value = MyFloorEndStr
            Else
            End If
        Next

    End Sub
End Class
