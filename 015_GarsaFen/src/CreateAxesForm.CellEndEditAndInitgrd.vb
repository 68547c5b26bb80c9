' Checks and acts on edits in the form's axis grids, and fills those grids when the form loads.
' Each CellEndEdit handler first checks a value typed into column 1 or 2. On bad input it either
' puts back the form field CellValue or writes a default. It then has AxesOrder recompute the
' grid, either in automatic order or as typed, and redraws through GeneralPic or GeneralPicAcr
' when that succeeds. The left and right grids share AxesOrder's LR fields and are always passed
' together, while the angle and length grids each use their own fields and both follow the
' ArcAutoOrder box. Initgrd rebuilds six grids from one JSON string, or seeds default rows when
' nothing is stored.
Imports Newtonsoft.Json

Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form


#Region "窗体事件"


    ''' <summary>
    ''' Only columns 1 and 2 are checked, and the first failing test sets the message. Column 1 may
    ''' hold any non-zero number within ±9144000. Column 2 must be at most six characters long and
    ''' must round to a value from 1 to 100.
    ''' </summary>
    Private Sub grdRight_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdRight.CellEndEdit
        If grdRight.CurrentCell.ColumnIndex = 1 Or grdRight.CurrentCell.ColumnIndex = 2 Then
            Dim Information As String = ""
            If Not IsNumeric(grdRight.CurrentCell.Value) Then
                Information = "输入不合法"
            ElseIf grdRight.CurrentCell.ColumnIndex = 1 AndAlso Math.Abs(CDbl(grdRight.CurrentCell.Value)) > 9144000 Then
                Information = "请输入±9144000间的数字！"
            ElseIf grdRight.CurrentCell.ColumnIndex <> 1 AndAlso grdRight.CurrentCell.Value.ToString.Length > 6 Then
                Information = "超出运算范围"
            ElseIf CInt(grdRight.CurrentCell.Value) = 0 Then
                Information = "输入不合法"

            ElseIf grdRight.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdRight.CurrentCell.Value) > 100 OrElse CInt(grdRight.CurrentCell.Value) <= 0) Then
                Information = "请输入1到100间的数字！"
            End If
            If Information <> "" Then
                MsgBox(Information, vbOKOnly, "提示")
                ' With no CellValue to fall back on, the cell gets a default ("3000" for column 1,
                ' "1" for column 2) and processing goes on, so the grids are reordered with that
                ' default. When CellValue exists it is put back and the handler stops without
                ' reordering.
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdRight.CurrentCell.ColumnIndex = 1 Then
                        grdRight.CurrentCell.Value = "3000"
                    ElseIf grdRight.CurrentCell.ColumnIndex = 2 Then
                        grdRight.CurrentCell.Value = "1"
                    End If
                Else
                    grdRight.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If
        End If
        ' An edit to any column except 1, on a numbered row whose column 1 is still empty, fills
        ' column 1 in. The value is copied from the row above, or set to "3000" on the first row.
        If grdRight.CurrentCell.ColumnIndex <> 1 AndAlso grdRight.Rows(grdRight.CurrentCell.RowIndex).Cells(0).Value IsNot Nothing AndAlso grdRight.Rows(grdRight.CurrentCell.RowIndex).Cells(1).Value Is Nothing Then
            If grdRight.CurrentCell.RowIndex > 0 Then
                grdRight.Rows(grdRight.CurrentCell.RowIndex).Cells(1).Value = grdRight.Rows(grdRight.CurrentCell.RowIndex - 1).Cells(1).Value
            Else
                grdRight.Rows(grdRight.CurrentCell.RowIndex).Cells(1).Value = "3000"
            End If
        End If
        ' In automatic mode both side grids go to AxesOrder together, so an edit in the right grid
        ' can reorder the left grid as well.
        If LineAutoOrder.Checked Then
            '如果勾选了自动排序
            If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdRight.CurrentCell.Value = CellValue
                Exit Sub
            End If
            ' If LRInitValue is still empty after reading this grid's first row, the left grid's
            ' first row is tried too, so either side grid can supply the starting value.
            If AxesOrder.LRInitValue = "" Then
                If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    grdRight.CurrentCell.Value = CellValue

                    Exit Sub
                End If
            End If

            '开始排序
            If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                ' After a successful reorder the drawing is refreshed, LRPreValue is emptied
                ' before the next edit, and IsOK is set. A failed reorder only clears IsOK.
                GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            '如果未勾选自动排序
            If grdRight.CurrentRow.Index < grdRight.Rows.Count - 2 Then
                ' In manual mode the current row's column 4 value is copied into the next row's
                ' column 3, so consecutive rows chain end to start. The test against Rows.Count -
                ' 2 keeps the last row from being written: with 5 rows, editing row 2 writes row
                ' 3, but editing row 3 writes nothing.
                grdRight.Rows(grdRight.CurrentRow.Index + 1).Cells(3).Value = grdRight.CurrentRow.Cells(4).Value
            End If
            '如果是修改初始值
            If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdRight.CurrentCell.Value = CellValue
                Exit Sub
            End If

            ' Same fallback to the left grid's first row as in automatic mode.
            If AxesOrder.LRInitValue = "" Then
                If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    grdRight.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If

            '开始排序
            If AxesOrder.UnOrderLR(grdLeft, grdRight) Then
                '有一个为false时
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesLeft, AxesOrder.AxesRight) Then
                    ' When UnOrderLR succeeds but IsSameAxesNum reports that AxesLeft and
                    ' AxesRight differ, the handler returns without redrawing and leaves IsOK as
                    ' it was.
                    Exit Sub '轴号数量不一致
                End If
                GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors grdRight_CellEndEdit with the roles swapped. This grid's first row is read first and
    ''' the right grid's first row is the fallback, but both grids still go to the same LR ordering
    ''' calls and shared LR fields.
    ''' </summary>
    Private Sub grdLeft_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdLeft.CellEndEdit
        If grdLeft.CurrentCell.ColumnIndex = 1 Or grdLeft.CurrentCell.ColumnIndex = 2 Then
            Dim Information As String = ""
            If Not IsNumeric(grdLeft.CurrentCell.Value) Then
                Information = "输入不合法"
            ElseIf grdLeft.CurrentCell.ColumnIndex = 1 AndAlso Math.Abs(CDbl(grdLeft.CurrentCell.Value)) > 9144000 Then
                Information = "请输入±9144000间的数字！"
            ElseIf grdLeft.CurrentCell.ColumnIndex <> 1 AndAlso grdLeft.CurrentCell.Value.ToString.Length > 6 Then
                Information = "超出运算范围"
            ElseIf CInt(grdLeft.CurrentCell.Value) = 0 Then
                Information = "输入不合法"

            ElseIf grdLeft.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdLeft.CurrentCell.Value) > 100 OrElse CInt(grdLeft.CurrentCell.Value) <= 0) Then
                Information = "请输入1到100间的数字！"
            End If
            If Information <> "" Then
                MsgBox(Information, vbOKOnly, "提示")
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdLeft.CurrentCell.ColumnIndex = 1 Then
                        grdLeft.CurrentCell.Value = "3000"
                    ElseIf grdLeft.CurrentCell.ColumnIndex = 2 Then
                        grdLeft.CurrentCell.Value = "1"
                    End If
                Else
                    grdLeft.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If
        End If
        ' The same column 1 fill as the right grid: copy from the row above, or "3000" on the
        ' first row.
        If grdLeft.CurrentCell.ColumnIndex <> 1 AndAlso grdLeft.Rows(grdLeft.CurrentCell.RowIndex).Cells(0).Value IsNot Nothing AndAlso grdLeft.Rows(grdLeft.CurrentCell.RowIndex).Cells(1).Value Is Nothing Then
            If grdLeft.CurrentCell.RowIndex > 0 Then
                grdLeft.Rows(grdLeft.CurrentCell.RowIndex).Cells(1).Value = grdLeft.Rows(grdLeft.CurrentCell.RowIndex - 1).Cells(1).Value
            Else
                grdLeft.Rows(grdLeft.CurrentCell.RowIndex).Cells(1).Value = "3000"
            End If
        End If
        If LineAutoOrder.Checked Then
            '如果勾选了自动排序
            If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If
            If AxesOrder.LRInitValue = "" Then
                ' The fallback reads grdRight's first row, the reverse of the right-grid handler.
                If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    grdLeft.CurrentCell.Value = CellValue

                    Exit Sub
                End If
            End If

            '开始排序
            If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            '如果未勾选自动排序
            If grdLeft.CurrentRow.Index < grdLeft.Rows.Count - 2 Then
                ' Same end-to-start chaining as the right grid, skipping the last row.
                grdLeft.Rows(grdLeft.CurrentRow.Index + 1).Cells(3).Value = grdLeft.CurrentRow.Cells(4).Value
            End If
            '如果是修改初始值
            If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If
            If AxesOrder.LRInitValue = "" Then
                If Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                    grdLeft.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If
            '开始排序
            If AxesOrder.UnOrderLR(grdLeft, grdRight) Then
                '有一个为false时
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesLeft, AxesOrder.AxesRight) Then
                    ' A mismatch between the two side grids stops here with no redraw and IsOK
                    ' untouched.
                    Exit Sub '轴号数量不一致
                End If
                GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checked like the side grids but without the ±9144000 bound, so the six-character limit
    ''' applies to column 1 too. For example "1234567" in column 1 is rejected as out of range,
    ''' while "-12345" passes. Unlike the side grids, this handler and the length handler never fill
    ''' an empty column 1 from the row above.
    ''' </summary>
    Private Sub grdAngle_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdAngle.CellEndEdit
        If grdAngle.CurrentCell.ColumnIndex = 1 Or grdAngle.CurrentCell.ColumnIndex = 2 Then
            Dim Information As String = ""
            If Not IsNumeric(grdAngle.CurrentCell.Value) Then
                Information = "输入不合法"
            ElseIf grdAngle.CurrentCell.Value.ToString.Length > 6 Then
                Information = "超出运算范围"
            ElseIf CInt(grdAngle.CurrentCell.Value) = 0 Then
                Information = "输入不合法"
            ElseIf grdAngle.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdAngle.CurrentCell.Value) > 100 OrElse CInt(grdAngle.CurrentCell.Value) <= 0) Then
                Information = "请输入1到100间的数字！"
            End If
            If Information <> "" Then
                MsgBox(Information, vbOKOnly, "提示")
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdAngle.CurrentCell.ColumnIndex = 1 Then
                        ' The column 1 default here is "30" rather than "3000", matching the 30
                        ' that Initgrd seeds for this grid.
                        grdAngle.CurrentCell.Value = "30"
                    ElseIf grdAngle.CurrentCell.ColumnIndex = 2 Then
                        grdAngle.CurrentCell.Value = "1"
                    End If
                Else
                    grdAngle.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If
        End If

        ' This grid is reordered on its own through AxesOrder's Ang fields. No other grid is
        ' consulted for the starting value, and the ArcAutoOrder box, not LineAutoOrder, picks the
        ' mode.
        If ArcAutoOrder.Checked Then
            '如果勾选了自动排序
            If Not GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then
                grdAngle.CurrentCell.Value = CellValue
                Exit Sub
            End If
            ' AngleAxesOrder takes only this grid, and success redraws through GeneralPicAcr and
            ' empties AngPreValue.
            If AxesOrder.AngleAxesOrder(grdAngle) Then
                GeneralPicAcr()
                AxesOrder.AngPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            '如果未勾选自动排序
            If grdAngle.CurrentRow.Index < grdAngle.Rows.Count - 2 Then
                ' Same end-to-start chaining of column 4 into the next row's column 3, again
                ' leaving the last row alone.
                grdAngle.Rows(grdAngle.CurrentRow.Index + 1).Cells(3).Value = grdAngle.CurrentRow.Cells(4).Value
            End If
            If Not GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then
                grdAngle.CurrentCell.Value = CellValue
                Exit Sub
            End If

            '开始排序
            If AxesOrder.UnOrderAngle(grdAngle) Then
                ' IsSameAxesNum is given AxesAngle alone here, where the side grids pass two
                ' lists. A False result again returns without redrawing and leaves IsOK unchanged.
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesAngle) Then
                    Exit Sub '轴号数量不一致
                End If
                GeneralPicAcr()
                AxesOrder.AngPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same checks as the angle handler except that the column 1 default is "3000". It uses
    ''' AxesOrder's Len fields and shares GeneralPicAcr and the ArcAutoOrder box with the angle
    ''' grid.
    ''' </summary>
    Private Sub grdLength_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grdLength.CellEndEdit
        If grdLength.CurrentCell.ColumnIndex = 1 Or grdLength.CurrentCell.ColumnIndex = 2 Then
            Dim Information As String = ""
            If Not IsNumeric(grdLength.CurrentCell.Value) Then
                Information = "输入不合法"
            ElseIf grdLength.CurrentCell.Value.ToString.Length > 6 Then
                Information = "超出运算范围"
            ElseIf CInt(grdLength.CurrentCell.Value) = 0 Then
                Information = "输入不合法"

            ElseIf grdLength.CurrentCell.ColumnIndex = 2 AndAlso (CInt(grdLength.CurrentCell.Value) > 100 OrElse CInt(grdLength.CurrentCell.Value) <= 0) Then
                Information = "请输入1到100间的数字！"
            End If
            If Information <> "" Then
                MsgBox(Information, vbOKOnly, "提示")
                If CellValue Is Nothing OrElse CellValue = "" Then
                    If grdLength.CurrentCell.ColumnIndex = 1 Then
                        grdLength.CurrentCell.Value = "3000"
                    ElseIf grdLength.CurrentCell.ColumnIndex = 2 Then
                        grdLength.CurrentCell.Value = "1"
                    End If
                Else
                    grdLength.CurrentCell.Value = CellValue
                    Exit Sub
                End If
            End If
        End If

        If ArcAutoOrder.Checked Then
            '如果勾选了自动排序
            If Not GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then
                grdLength.CurrentCell.Value = CellValue
                Exit Sub
            End If
            '开始排序
            If AxesOrder.LengthAxesOrder(grdLength) Then
                GeneralPicAcr()
                AxesOrder.LenPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            '如果未勾选自动排序
            If grdLength.CurrentRow.Index < grdLength.Rows.Count - 2 Then
                ' Chains this row's column 4 into the next row's column 3, skipping the last row
                ' as the other grids do.
                grdLength.Rows(grdLength.CurrentRow.Index + 1).Cells(3).Value = grdLength.CurrentRow.Cells(4).Value
            End If
            If Not GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then
                grdLength.CurrentCell.Value = CellValue
                Exit Sub
            End If
            '开始排序
            If AxesOrder.UnOrderLength(grdLength) Then
                ' IsSameAxesNum checks AxesLength alone; on False the handler returns before any
                ' redraw.
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesLength) Then
                    Exit Sub '轴号数量不一致
                End If
                GeneralPicAcr()
                AxesOrder.LenPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

#End Region

#Region "窗体方法"
    ''' <summary>
    ''' 初始化数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initgrd()
        Dim strvalue As String
        ' The grids are rebuilt from one JSON string read under the key "绘制轴网". An empty string
        ' skips deserialisation and leads to the default rows in the Else branch.
        strvalue = m_data.GetProperValue("绘制轴网")
        Dim tb_data As Tb_createaxe_data = Nothing
        If strvalue <> "" Then
            tb_data = JsonConvert.DeserializeObject(Of Tb_createaxe_data)(strvalue)
        End If
        ' Each grid is stored as four comma-separated strings, one for each of columns 1 to 4,
        ' whose items line up by position. Column 0 is rebuilt as the 1-based position.
        If tb_data IsNot Nothing Then '说明有存储过此轴网数据


            Dim p_up1 As String = tb_data.UpJ
            Dim p_up1_kj() As String = Split(p_up1, ",")

            Dim p_up2 As String = tb_data.UpKs
            Dim p_up2_ks() As String = Split(p_up2, ",")

            Dim p_up3 As String = tb_data.UpS
            Dim p_up3_s() As String = Split(p_up3, ",")

            Dim p_up4 As String = tb_data.UpE
            Dim p_up4_e() As String = Split(p_up4, ",")
            ' The first list drives the loop, so the other three lists must have at least as many
            ' items. An empty item, such as the last one left by a trailing comma, adds no row;
            ' for example "3000,6000," yields two rows numbered 1 and 2.
            For j = 0 To p_up1_kj.Count - 1
                If p_up1_kj(j) = "" Then
                    Continue For
                End If
                ' Cells are addressed by the loop index j, so the grid must start empty for the
                ' row just added to sit at index j.
                grdUp.Rows.Add()
                grdUp.Rows(j).Cells(0).Value = j + 1
                grdUp.Rows(j).Cells(1).Value = p_up1_kj(j)
                grdUp.Rows(j).Cells(2).Value = p_up2_ks(j)
                grdUp.Rows(j).Cells(3).Value = p_up3_s(j)
                grdUp.Rows(j).Cells(4).Value = p_up4_e(j)
            Next

            ' The Down fields fill grdDown the same way.
            Dim p_down1 As String = tb_data.DownJ
            Dim p_down1_kj() As String = Split(p_down1, ",")

            Dim p_down2 As String = tb_data.DownKs
            Dim p_down2_ks() As String = Split(p_down2, ",")

            Dim p_down3 As String = tb_data.DownS
            Dim p_down3_s() As String = Split(p_down3, ",")

            Dim p_down4 As String = tb_data.DownE
            Dim p_down4_e() As String = Split(p_down4, ",")

            For j = 0 To p_down1_kj.Count - 1
                If p_down1_kj(j) = "" Then
                    Continue For
                End If
                grdDown.Rows.Add()
                grdDown.Rows(j).Cells(0).Value = j + 1
                grdDown.Rows(j).Cells(1).Value = p_down1_kj(j)
                grdDown.Rows(j).Cells(2).Value = p_down2_ks(j)
                grdDown.Rows(j).Cells(3).Value = p_down3_s(j)
                grdDown.Rows(j).Cells(4).Value = p_down4_e(j)
            Next

            ' The Left fields fill grdLeft.
            Dim p_left1 As String = tb_data.LeftJ
            Dim p_left1_kj() As String = Split(p_left1, ",")

            Dim p_left2 As String = tb_data.LeftKs
            Dim p_left2_ks() As String = Split(p_left2, ",")

            Dim p_left3 As String = tb_data.LeftS
            Dim p_left3_s() As String = Split(p_left3, ",")

            Dim p_left4 As String = tb_data.LeftE
            Dim p_left4_e() As String = Split(p_left4, ",")

            For j = 0 To p_left1_kj.Count - 1
                If p_left1_kj(j) = "" Then
                    Continue For
                End If
                grdLeft.Rows.Add()
                grdLeft.Rows(j).Cells(0).Value = j + 1
                grdLeft.Rows(j).Cells(1).Value = p_left1_kj(j)
                grdLeft.Rows(j).Cells(2).Value = p_left2_ks(j)
                grdLeft.Rows(j).Cells(3).Value = p_left3_s(j)
                grdLeft.Rows(j).Cells(4).Value = p_left4_e(j)
            Next

            ' The right fields fill grdRight.
            Dim p_right1 As String = tb_data.rightJ
            Dim p_right1_kj() As String = Split(p_right1, ",")

            Dim p_right2 As String = tb_data.rightKs
            Dim p_right2_ks() As String = Split(p_right2, ",")

            Dim p_right3 As String = tb_data.rightS
            Dim p_right3_s() As String = Split(p_right3, ",")

            Dim p_right4 As String = tb_data.rightE
            Dim p_right4_e() As String = Split(p_right4, ",")
            For j = 0 To p_right1_kj.Count - 1
                If p_right1_kj(j) = "" Then
                    Continue For
                End If
                grdRight.Rows.Add()
                grdRight.Rows(j).Cells(0).Value = j + 1
                grdRight.Rows(j).Cells(1).Value = p_right1_kj(j)
                grdRight.Rows(j).Cells(2).Value = p_right2_ks(j)
                grdRight.Rows(j).Cells(3).Value = p_right3_s(j)
                grdRight.Rows(j).Cells(4).Value = p_right4_e(j)
            Next

            ' The yx fields fill the angle grid.
            Dim p_yx1 As String = tb_data.yxJ
            Dim p_yx1_kj() As String = Split(p_yx1, ",")

            Dim p_yx2 As String = tb_data.yxKs
            Dim p_yx2_ks() As String = Split(p_yx2, ",")

            Dim p_yx3 As String = tb_data.yxS
            Dim p_yx3_s() As String = Split(p_yx3, ",")

            Dim p_yx4 As String = tb_data.yxE
            Dim p_yx4_e() As String = Split(p_yx4, ",")

            For j = 0 To p_yx1_kj.Count - 1
                If p_yx1_kj(j) = "" Then
                    Continue For
                End If
                grdAngle.Rows.Add()
                grdAngle.Rows(j).Cells(0).Value = j + 1
                grdAngle.Rows(j).Cells(1).Value = p_yx1_kj(j)
                grdAngle.Rows(j).Cells(2).Value = p_yx2_ks(j)
                grdAngle.Rows(j).Cells(3).Value = p_yx3_s(j)
                grdAngle.Rows(j).Cells(4).Value = p_yx4_e(j)
            Next

            ' The js fields fill the length grid.
            Dim p_js1 As String = tb_data.jsJ
            Dim p_js1_kj() As String = Split(p_js1, ",")

            Dim p_js2 As String = tb_data.jsKs
            Dim p_js2_ks() As String = Split(p_js2, ",")

            Dim p_js3 As String = tb_data.jsS
            Dim p_js3_s() As String = Split(p_js3, ",")

            Dim p_js4 As String = tb_data.jsE
            Dim p_js4_e() As String = Split(p_js4, ",")

            For j = 0 To p_js1_kj.Count - 1
                If p_js1_kj(j) = "" Then
                    Continue For
                End If
                grdLength.Rows.Add()
                grdLength.Rows(j).Cells(0).Value = j + 1
                grdLength.Rows(j).Cells(1).Value = p_js1_kj(j)
                grdLength.Rows(j).Cells(2).Value = p_js2_ks(j)
                grdLength.Rows(j).Cells(3).Value = p_js3_s(j)
                grdLength.Rows(j).Cells(4).Value = p_js4_e(j)
            Next
        Else

            ' Without stored data, one default row is seeded in the down, left, angle and length
            ' grids only, so grdUp and grdRight start empty. Down and length rows run 1 to 2, left
            ' and angle rows run "A" to "B", and each has a count of 1.
            grdDown.Rows.Add()
            grdDown.Rows(0).Cells(0).Value = 1
            grdDown.Rows(0).Cells(1).Value = 3000
            grdDown.Rows(0).Cells(2).Value = 1
            grdDown.Rows(0).Cells(3).Value = 1
            grdDown.Rows(0).Cells(4).Value = 2

            grdLeft.Rows.Add()
            grdLeft.Rows(0).Cells(0).Value = 1
            grdLeft.Rows(0).Cells(1).Value = 3000
            grdLeft.Rows(0).Cells(2).Value = 1
            grdLeft.Rows(0).Cells(3).Value = "A"
            grdLeft.Rows(0).Cells(4).Value = "B"

            grdAngle.Rows.Add()
            grdAngle.Rows(0).Cells(0).Value = 1
            ' The angle grid's first value is 30, the same default its edit handler writes.
            grdAngle.Rows(0).Cells(1).Value = 30
            grdAngle.Rows(0).Cells(2).Value = 1
            grdAngle.Rows(0).Cells(3).Value = "A"
            grdAngle.Rows(0).Cells(4).Value = "B"

            grdLength.Rows.Add()
            grdLength.Rows(0).Cells(0).Value = 1
            grdLength.Rows(0).Cells(1).Value = 3000
            grdLength.Rows(0).Cells(2).Value = 1
            grdLength.Rows(0).Cells(3).Value = 1
            grdLength.Rows(0).Cells(4).Value = 2
        End If
    End Sub

#End Region

End Class
