' Validates edits to the axis grids, relabels them, and draws the rectangular axis layout onto the
' form's bitmap from the grids' spacing and repeat-count rows. Each CellEndEdit handler rejects a
' zero or non-numeric spacing or count, then relabels through AxesOrder, either by its ordering
' routine or by chaining each row's end label into the next row's start. It redraws only when that
' succeeds and records the outcome in IsOK. GeneralPic reads the rotation and angle text boxes,
' calls CalParam, then draws all four sides onto bmp rotated about the panel centre; every step is
' a spacing divided by Rate, and XSpace, YSpace, OffsetValue and OffsetRate are shared by all
' drawing. Every sum and drawing loop stops at RowCount - 2, so each grid's final row never
' contributes, and the angle and length grids redraw through GeneralPicAcr instead.
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

#Region "全局变量声明"
    '插入点X数
    '插入点Y数
    '插入点X数arc
    '插入点Y数arc
    '最大的X
    '最大的Y
    '放大倍数
    '单元格的像素大小

    '竖直线偏移距离

    '选项的ListBox的访问类
    '选择方向生成的画笔
#End Region


#Region "grdchange"
    '点击回车后排序
    Private Sub grdLeft_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLeft.CellEndEdit
        ' Column 1 is the spacing and column 2 the repeat count, the two values the drawing code
        ' multiplies and steps by; other columns skip this check.
        If grdLeft.CurrentCell.ColumnIndex = 1 Or grdLeft.CurrentCell.ColumnIndex = 2 Then
            ' CInt rounds before the zero test, so "0.4" and "0.5" (banker's rounding gives 0) are
            ' rejected while "0.6" rounds to 1 and is accepted; OrElse keeps CInt from running on
            ' text that is not numeric.
            If Not IsNumeric(grdLeft.CurrentCell.Value) OrElse CInt(grdLeft.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                ' The bad entry is replaced by the form's stored CellValue and nothing is
                ' reordered or redrawn, and IsOK keeps its previous value.
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        ' Both branches fetch the previous and initial label through GetPreValue from the left
        ' grid's first start label, and any failure there reverts the edit.
        If LineAutoOrder.Checked = True Then
            '只有在LineAutoOrder时才需要初始化
            If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If

            ' If LRInitValue is still empty after the left grid's call, the same call is tried
            ' with the right grid's first start label, so left and right share one label sequence.
            If AxesOrder.LRInitValue = "" AndAlso Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If
            '改变原排序表中的排序
            '调用排序函数排序
            If AxesOrder.LR_AxesOrder(grdLeft, grdRight) Then
                ' The plan is redrawn only after LR_AxesOrder has accepted the new labels on both
                ' grids.
                GeneralPic()
                ' LRPreValue is cleared only on the success path; a failed ordering leaves it as
                ' the calls above set it.
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                ' IsOK records that the last edit could not be ordered, and the picture is left as
                ' it was.
                IsOK = False
            End If
        Else
            ' Manual mode: the edited row's end label (column 4) is copied into the next row's
            ' start label (column 3). Rows.Count - 2 is the last row the loops in this file read,
            ' so the copy happens only when a following row exists; for example, editing row 0 of
            ' three rows copies into row 1.
            If grdLeft.CurrentRow.Index < grdLeft.Rows.Count - 2 Then
                grdLeft.Rows(grdLeft.CurrentRow.Index + 1).Cells(3).Value = grdLeft.CurrentRow.Cells(4).Value
            End If

            If Not GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If

            If AxesOrder.LRInitValue = "" AndAlso Not GetPreValue(grdRight.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue) Then
                grdLeft.CurrentCell.Value = CellValue
                Exit Sub
            End If

            If AxesOrder.UnOrderLR(grdLeft, grdRight) Then
                ' When the left and right axis counts differ, the handler exits with no redraw and
                ' IsOK unchanged.
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesLeft, AxesOrder.AxesRight) Then Exit Sub
                GeneralPic()
                AxesOrder.LRPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the left grid's handler, but for the single angle grid: there is no right-grid
    ''' fallback, and the redraw goes through GeneralPicAcr.
    ''' </summary>
    Private Sub grdAngle_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdAngle.CellEndEdit

        If grdAngle.CurrentCell.ColumnIndex = 1 Or grdAngle.CurrentCell.ColumnIndex = 2 Then
            If Not IsNumeric(grdAngle.CurrentCell.Value) OrElse CInt(grdAngle.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                grdAngle.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        ' Angle and length edits are both governed by ArcAutoOrder rather than LineAutoOrder.
        If ArcAutoOrder.Checked = True Then
            If Not GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then
                grdAngle.CurrentCell.Value = CellValue
                Exit Sub
            End If
            '改变原排序表中的排序
            '调用排序函数排序
            If AxesOrder.AngleAxesOrder(grdAngle) Then
                GeneralPicAcr()
                AxesOrder.AngPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            ' Chains the edited row's end label into the next row's start label, under the same
            ' bounds rule as the left grid.
            If grdAngle.CurrentRow.Index < grdAngle.Rows.Count - 2 Then
                grdAngle.Rows(grdAngle.CurrentRow.Index + 1).Cells(3).Value = grdAngle.CurrentRow.Cells(4).Value
            End If

            If Not GetPreValue(grdAngle.Rows(0).Cells(3).Value, AxesOrder.AngPreValue, AxesOrder.AngInitValue) Then
                grdAngle.CurrentCell.Value = CellValue
                Exit Sub
            End If

            If AxesOrder.UnOrderAngle(grdAngle) Then
                ' A mismatched axis count stops here, with no redraw and IsOK left as it was.
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesAngle) Then Exit Sub
                GeneralPicAcr()
                AxesOrder.AngPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the angle handler for the length grid, sharing the ArcAutoOrder switch and the
    ''' GeneralPicAcr redraw.
    ''' </summary>
    Private Sub grdLength_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLength.CellEndEdit
        If grdLength.CurrentCell.ColumnIndex = 1 Or grdLength.CurrentCell.ColumnIndex = 2 Then
            If Not IsNumeric(grdLength.CurrentCell.Value) OrElse CInt(grdLength.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法")
                grdLength.CurrentCell.Value = CellValue
                Exit Sub
            End If
        End If

        If ArcAutoOrder.Checked = True Then
            If Not GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then
                grdLength.CurrentCell.Value = CellValue
                Exit Sub
            End If
            '改变原排序表中的排序
            '调用排序函数排序
            If AxesOrder.LengthAxesOrder(grdLength) Then
                GeneralPicAcr()
                AxesOrder.LenPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        Else
            If grdLength.CurrentRow.Index < grdLength.Rows.Count - 2 Then
                grdLength.Rows(grdLength.CurrentRow.Index + 1).Cells(3).Value = grdLength.CurrentRow.Cells(4).Value
            End If

            If Not GetPreValue(grdLength.Rows(0).Cells(3).Value, AxesOrder.LenPreValue, AxesOrder.LenInitValue) Then
                grdLength.CurrentCell.Value = CellValue
                Exit Sub
            End If

            If AxesOrder.UnOrderLength(grdLength) Then
                ' Exits without redraw when AxesOrder.IsSameAxesNum rejects the length axes.
                If Not AxesOrder.IsSameAxesNum(AxesOrder.AxesLength) Then Exit Sub
                GeneralPicAcr()
                AxesOrder.LenPreValue = ""
                IsOK = True
            Else
                IsOK = False
            End If
        End If

    End Sub
#End Region

#Region "图"

#Region "初始化函数"
    '初始化
    Private Sub Initgrd()
        ' Seeds one row in four grids with a row number, a spacing (30 for angle, 3000 otherwise),
        ' count 1, and start/end labels: numbers 1→2 for down and length, letters A→B for left and
        ' angle. grdUp and grdRight receive no row here.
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
    End Sub

    Public Sub GeneralPic()
        Dim e As Integer
        Dim Ang As Integer
        ' The rotation e defaults to 0. Empty or unparsable text gives 0, and text beginning with
        ' "-" whose remainder is numeric gives the negated remainder, e.g. "-15" gives -15.
        e = 0
        If Not IsNumeric(txtEddy.Text) Then
            If txtEddy.Text = "" Then
                e = 0
            ElseIf txtEddy.Text.Length >= 2 AndAlso txtEddy.Text.Substring(0, 1) = "-" Then
                If IsNumeric(txtEddy.Text.Substring(1, txtEddy.Text.Length - 1)) Then
                    e = -CInt(txtEddy.Text.Substring(1, txtEddy.Text.Length - 1))
                Else
                    e = 0
                End If
            Else
                e = 0
            End If
        Else
            e = CInt(txtEddy.Text)
        End If

        ' Empty or unparsable angle text gives 90. Text beginning with "-" takes the digits after
        ' the sign without negating them, so "-60" gives 60.
        Ang = 0
        If Not IsNumeric(txtAngle.Text) Then
            If txtAngle.Text = "" Then
                Ang = 90
            ElseIf txtAngle.Text.Length >= 2 AndAlso txtAngle.Text.Substring(0, 1) = "-" Then
                If IsNumeric(txtAngle.Text.Substring(1, txtAngle.Text.Length - 1)) Then
                    Ang = CInt(txtAngle.Text.Substring(1, txtAngle.Text.Length - 1))
                Else
                    Ang = 90
                End If
            Else
                Ang = 90
            End If
        Else
            Ang = CInt(txtAngle.Text)
        End If
        ' CalParam receives the parsed values before the bitmap check, so it runs even when there
        ' is nothing to draw on.
        CalParam(e, Ang)

        If bmp Is Nothing Then
            Exit Sub
        End If
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim trans As New Drawing2D.Matrix
        ' Rotates by -e degrees about the panel centre, so all four sides turn together; e = 10
        ' turns the whole layout 10 degrees counter-clockwise on screen.
        trans.RotateAt(-e, New PointF(CSng(pnlShow.Width / 2), CSng(pnlShow.Height / 2)))
        g.Transform = trans
        ' Clear runs under the transform, so the whole bitmap is blackened before the sides are
        ' drawn over it.
        g.Clear(Color.Black)
        Try
            '绘制向下的X轴
            DrawDown(g)
            DrawUp(g)
            DrawLeft(g)
            DrawRight(g)
            DrawInsertLineLab(g)
            pnlShow.Refresh()
        Finally
            ' The matrix and Graphics are disposed in Finally, so a failure in any Draw method
            ' still releases them.
            trans.Dispose()
            trans = Nothing
            g.Dispose()
            g = Nothing
        End Try

    End Sub

    '获取X的最大值
    Private Function GetXMax() As Single
        Dim i As Integer
        Dim nYValue As Single
        Dim nXValue As Single
        nXValue = 0.0
        nYValue = 0.0
        ' Sums spacing times count for the down and up grids and keeps the larger total. The down
        ' spacing goes through CInt and the up spacing through CSng. For example, down rows
        ' (3000,2),(6000,1) give 12000 and up rows (4000,2) give 8000, so 12000 is returned.
        For i = 0 To grdDown.RowCount - 2
            nXValue += CInt(grdDown.Rows(i).Cells(1).Value) * CInt(grdDown.Rows(i).Cells(2).Value)
        Next
        nYValue = 0.0
        For i = 0 To grdUp.RowCount - 2
            nYValue += CSng(grdUp.Rows(i).Cells(1).Value) * CInt(grdUp.Rows(i).Cells(2).Value)
        Next
        If nYValue > nXValue Then
            nXValue = nYValue
        End If
        Return nXValue
    End Function

    '获取Y的最大值
    Private Function GetYMax() As Single
        Dim i As Integer
        Dim nYValue As Single
        Dim nXValue As Single
        nXValue = 0.0
        nYValue = 0.0
        ' Same as GetXMax but over the left and right grids, with both spacings read as Single.
        For i = 0 To grdLeft.RowCount - 2
            nXValue += CSng(grdLeft.Rows(i).Cells(1).Value) * CInt(grdLeft.Rows(i).Cells(2).Value)
        Next
        nYValue = 0.0
        For i = 0 To grdRight.RowCount - 2
            nYValue += CSng(grdRight.Rows(i).Cells(1).Value) * CInt(grdRight.Rows(i).Cells(2).Value)
        Next
        If nYValue > nXValue Then
            nXValue = nYValue
        End If
        Return nXValue
    End Function

    '获取倍数
    Private Function GetRate(ByVal XMax As Single, ByVal YMax As Single) As Double
        Dim RateX As Double
        Dim RateY As Single
        ' A 150-pixel margin is reserved in each direction, and the larger of the two ratios is
        ' kept so both extents fit. For example, XMax 12000 on a 750-wide panel gives 20, and YMax
        ' 9000 on a 450-high panel gives 30, so Rate is 30.
        RateX = XMax / (pnlShow.Width - 150)
        RateY = YMax / (pnlShow.Height - 150)
        If RateY > RateX Then
            RateX = RateY
        End If
        Return RateX
    End Function

    '获取最大的累加值
    Private Function GetMax(ByVal grd As DataGridView) As Integer
        Dim i As Integer
        Dim nValue As Integer
        ' Integer total of spacing times count, used for the overall dimension labels. For
        ' example, rows (3000,2),(1500,1) give 7500. nValue starts at 0, so a grid with only its
        ' final row returns 0.
        For i = 0 To grd.RowCount - 2
            nValue += CInt(grd.Rows(i).Cells(1).Value) * CInt(grd.Rows(i).Cells(2).Value)
        Next
        Return nValue
    End Function

    Private Sub DrawInsertLineLab(ByVal g As Graphics)
        ' Draws a 20-pixel red circle centred on one corner of the layout: (0,1) is bottom-left,
        ' (0,0) is top-left, and (-1,1) is top-right, with both top corners shifted by
        ' OffsetValue. Any other combination marks bottom-right.
        If (InsertX = 0 And InsertY = 1) Then
            g.DrawArc(Pens.Red, XSpace - 10, pnlShow.Height - YSpace - 10, 20, 20, 0, 360)
        ElseIf (InsertX = 0 And InsertY = 0) Then
            g.DrawArc(Pens.Red, XSpace - 10 + OffsetValue, YSpace - 10, 20, 20, 0, 360)
        ElseIf (InsertX = -1 And InsertY = 1) Then
            g.DrawArc(Pens.Red, pnlShow.Width - XSpace - 10 + OffsetValue, YSpace - 10, 20, 20, 0, 360)
        Else
            g.DrawArc(Pens.Red, pnlShow.Width - XSpace - 10, pnlShow.Height - YSpace - 10, 20, 20, 0, 360)
        End If
    End Sub

    Private Sub DrawInsertArcLab(ByVal g As Graphics, ByVal xOrig As Single, ByVal yOrig As Single, ByVal r As Double, ByVal Len As Double)
        ' Marks the arc origin, the point r to its right, or the point Len to its right for
        ' InsertarcX 0, 1 or 2; any other combination draws no marker.
        If (InsertarcX = 0 And InsertarcY = 0) Then
            g.DrawArc(Pens.Red, CSng(xOrig - 10), CSng(yOrig - 10), 20.0F, 20.0F, 0.0F, 360.0F)
        ElseIf (InsertarcX = 1 And InsertarcY = 0) Then
            g.DrawArc(Pens.Red, CSng(xOrig + r - 10), CSng(yOrig - 10), 20.0F, 20.0F, 0.0F, 360.0F)
        ElseIf (InsertarcX = 2 And InsertarcY = 0) Then
            g.DrawArc(Pens.Red, CSng(xOrig + Len - 10), CSng(yOrig - 10), 20.0F, 20.0F, 0.0F, 360.0F)
        End If
    End Sub
#End Region

    Private Sub DrawDown(ByVal g As Graphics)

        ' A grid whose only row is the final one draws nothing.
        If grdDown.RowCount <= 1 Then Return
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        '文本格式
        Dim fm As New StringFormat
        Dim x As Single
        Dim fontstring As New Font("arial", 10)
        '初始坐标
        x = XSpace
        i = 0
        '画第一条线上的A标号
        '画上的L
        g.DrawLine(UDPen, x + OffsetValue, YSpace, x, pnlShow.Height - YSpace)

        ' Centred text hanging below its point, so each label sits just under the bottom end of
        ' its line. Every line runs from x + OffsetValue at the top to x at the bottom, so the
        ' lines lean by OffsetValue.
        fm.LineAlignment = StringAlignment.Near
        fm.Alignment = StringAlignment.Center
        ' The first label always comes from AxesOrder.Down, whatever RadioZX says; only the later
        ' labels switch to FxDown.
        g.DrawString(AxesOrder.Down(i), fontstring, UDBrush, x, pnlShow.Height - YSpace, fm)
        i += 1

        For j = 0 To grdDown.RowCount - 2
            For k = 0 To CInt(grdDown.Rows(j).Cells(2).Value) - 1
                x = x + CSng(CSng(grdDown.Rows(j).Cells(1).Value) / Rate)
                g.DrawLine(UDPen, x + OffsetValue, YSpace, x, pnlShow.Height - YSpace)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.Down(i), fontstring, UDBrush, x, pnlShow.Height - YSpace, fm)
                Else
                    g.DrawString(AxesOrder.FxDown(i), fontstring, UDBrush, x, pnlShow.Height - YSpace, fm)
                End If
                i += 1
            Next
        Next

        ' The dimension line is drawn at half of YSpace above the bottom edge from XSpace to the
        ' last x, with 10-pixel ticks at both ends.
        If CheckBoxDown.Checked Then
            g.DrawLine(UDPen, XSpace, pnlShow.Height - CSng(YSpace / 2), x, pnlShow.Height - CSng(YSpace / 2))
            g.DrawLine(UDPen, XSpace, pnlShow.Height - CSng(YSpace / 2) - 5, XSpace, pnlShow.Height - CSng(YSpace / 2) + 5)
            g.DrawLine(UDPen, x, pnlShow.Height - CSng(YSpace / 2) - 5, x, pnlShow.Height - CSng(YSpace / 2) + 5)

            fm.LineAlignment = StringAlignment.Center
            ' The printed total is GetMax's integer sum, while the line length comes from the
            ' Single steps above.
            str = CStr(GetMax(grdDown))
            g.DrawString(str, fontstring, UDBrush, XSpace + CSng((x - XSpace) / 2), pnlShow.Height - CSng(YSpace / 2), fm)
        End If

        fm.Dispose()
        fontstring.Dispose()

    End Sub

    Private Sub DrawUp(ByVal g As Graphics)
        ' Same layout as DrawDown, with labels above the top ends. Every top coordinate, including
        ' the labels and the dimension line, carries OffsetValue so it follows the leaning lines.
        If grdUp.RowCount <= 1 Then Return
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        '文本格式
        Dim fm As New StringFormat
        Dim x As Single
        Dim fontstring As New Font("arial", 10)
        '初始坐标
        x = XSpace
        i = 0
        x = XSpace
        ' LineAlignment Far puts the text's bottom on YSpace, so labels sit above the lines.
        fm.LineAlignment = StringAlignment.Far
        fm.Alignment = StringAlignment.Center

        '画上的L
        g.DrawLine(UDPen, x + OffsetValue, YSpace, x, pnlShow.Height - YSpace)
        '// 注意。画上面方向的文字A1时附加偏移量
        g.DrawString(AxesOrder.Up(i), fontstring, UDBrush, x + OffsetValue, YSpace, fm)
        i += 1

        For j = 0 To grdUp.RowCount - 2
            For k = 0 To CInt(grdUp.Rows(j).Cells(2).Value) - 1
                ' Uses the up grid's own spacings, so its lines can fall away from the down grid's
                ' when the two grids differ.
                x = x + CSng(CSng(grdUp.Rows(j).Cells(1).Value) / Rate)
                g.DrawLine(UDPen, x + OffsetValue, YSpace, x, pnlShow.Height - YSpace)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.Up(i), fontstring, UDBrush, x + OffsetValue, YSpace, fm)
                Else
                    g.DrawString(AxesOrder.FxUp(i), fontstring, UDBrush, x + OffsetValue, YSpace, fm)
                End If
                i += 1
            Next
        Next
        ' The dimension line sits at half of YSpace from the top and is shifted by OffsetValue to
        ' match the top ends.
        If CheckBoxUp.Checked Then
            g.DrawLine(UDPen, XSpace + OffsetValue, CSng(YSpace / 2), x + OffsetValue, CSng(YSpace / 2))
            g.DrawLine(UDPen, XSpace + OffsetValue, CSng(YSpace / 2) - 5, XSpace + OffsetValue, CSng(YSpace / 2) + 5)
            g.DrawLine(UDPen, x + OffsetValue, CSng(YSpace / 2) - 5, x + OffsetValue, CSng(YSpace / 2) + 5)

            fm.LineAlignment = StringAlignment.Center
            str = CStr(GetMax(grdUp))
            g.DrawString(str, fontstring, UDBrush, XSpace + CSng((x - XSpace) / 2) + OffsetValue, CSng(YSpace / 2), fm)
        End If

        fm.Dispose()
        fontstring.Dispose()
    End Sub

    Private Sub DrawLeft(ByVal g As Graphics)
        ' Draws horizontal lines upward from the base line at Height - YSpace.
        If grdLeft.RowCount <= 1 Then Return
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        Dim x As Single
        Dim y As Single
        Dim LeftValue As Single

        '文本格式
        Dim fm As New StringFormat
        Dim fontstring As New Font("arial", 10)

        '初始坐标
        x = XSpace
        i = 0
        y = pnlShow.Height - YSpace

        ' Far alignment right-aligns each label so it ends at the line's left end.
        fm.Alignment = StringAlignment.Far
        fm.LineAlignment = StringAlignment.Center
        ' The base line is unshifted. DrawRight draws this same line again.
        g.DrawLine(LRpen, XSpace, y, pnlShow.Width - XSpace, y)
        g.DrawString(AxesOrder.AxesLeft(i), fontstring, LRBrush, XSpace, pnlShow.Height - YSpace, fm)
        i += 1
        LeftValue = 0
        For j = 0 To grdLeft.RowCount - 2
            For k = 0 To CInt(grdLeft.Rows(j).Cells(2).Value) - 1
                y = y - CSng(CSng(grdLeft.Rows(j).Cells(1).Value) / Rate)
                LeftValue = LeftValue + CSng(CSng(grdLeft.Rows(j).Cells(1).Value) / Rate)

                g.DrawLine(LRpen, XSpace + CSng(OffsetRate * LeftValue), y, pnlShow.Width - XSpace + CSng(OffsetRate * LeftValue), y)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.AxesLeft(i), fontstring, LRBrush, XSpace + CSng(OffsetRate * LeftValue), y, fm)
                Else
                    g.DrawString(AxesOrder.FxAxesLeft(i), fontstring, LRBrush, XSpace + CSng(OffsetRate * LeftValue), y, fm)
                End If
                i += 1
            Next
        Next

        If CheckboxLeft.Checked Then
            ' The dimension line runs from the base at XSpace/2 up to the top line, slanted by the
            ' same accumulated shift, with horizontal 10-pixel ticks at both ends.
            g.DrawLine(LRpen, CSng(XSpace / 2), pnlShow.Height - YSpace, CSng(XSpace / 2) + CSng(OffsetRate * LeftValue), y)
            g.DrawLine(LRpen, CSng(XSpace / 2) - 5, pnlShow.Height - YSpace, CSng(XSpace / 2) + 5, pnlShow.Height - YSpace)
            g.DrawLine(LRpen, CSng(XSpace / 2) + CSng(OffsetRate * LeftValue) - 5, y, CSng(XSpace / 2) + CSng(OffsetRate * LeftValue) + 5, y)

            fm.Alignment = StringAlignment.Center
            str = CStr(GetMax(grdLeft))
            ' The total is centred on the slanted dimension line: half the final shift across, and
            ' half of GetMax/Rate up from the base.
            g.DrawString(str, fontstring, LRBrush, CSng(XSpace / 2) + CSng(OffsetRate * LeftValue / 2), pnlShow.Height - YSpace - CSng(GetMax(grdLeft) / Rate / 2), fm)
        End If

        fm.Dispose()
        fontstring.Dispose()
    End Sub

    Private Sub DrawRight(ByVal g As Graphics)
        ' Mirror of DrawLeft for the right grid, with labels placed past the right end of each
        ' shifted line.
        If grdRight.RowCount <= 1 Then Return
        Dim i As Integer
        Dim j As Integer
        Dim str As String
        Dim x As Single
        Dim y As Single
        Dim RightValue As Single

        '文本格式
        Dim fm As New StringFormat
        Dim fontstring As New Font("arial", 10)

        '初始坐标
        x = XSpace
        i = 0
        y = pnlShow.Height - YSpace

        ' Near alignment starts each label at the line's right end, so the text extends outward.
        fm.Alignment = StringAlignment.Near
        fm.LineAlignment = StringAlignment.Center
        g.DrawLine(LRpen, XSpace, y, pnlShow.Width - XSpace, y)
        ' The base line is drawn again here, so it appears even when the left grid has no rows.
        g.DrawString(AxesOrder.AxesRight(i), fontstring, LRBrush, pnlShow.Width - XSpace, y, fm)
        i += 1
        RightValue = 0
        For j = 0 To grdRight.RowCount - 2
            For k = 0 To CInt(grdRight.Rows(j).Cells(2).Value) - 1
                y = y - CSng(CSng(grdRight.Rows(j).Cells(1).Value) / Rate)
                RightValue = RightValue + CSng(CSng(grdRight.Rows(j).Cells(1).Value) / Rate)

                ' RightValue shears each line by OffsetRate times its height above the base, the
                ' same rule DrawLeft applies with LeftValue.
                g.DrawLine(LRpen, XSpace + CSng(OffsetRate * RightValue), y, pnlShow.Width - XSpace + CSng(OffsetRate * RightValue), y)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.AxesRight(i), fontstring, LRBrush, pnlShow.Width - XSpace + CSng(OffsetRate * RightValue), y, fm)
                Else
                    g.DrawString(AxesOrder.FxAxesRight(i), fontstring, LRBrush, pnlShow.Width - XSpace + CSng(OffsetRate * RightValue), y, fm)
                End If
                i += 1
            Next
        Next

        If CheckBoxRight.Checked Then
            ' The slanted dimension line sits at XSpace/2 inside the right edge and rises to the
            ' top line, using the same shift as the grid lines.
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2), pnlShow.Height - YSpace, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * RightValue), y)
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2) - 5, pnlShow.Height - YSpace, CInt(CSng(pnlShow.Width - XSpace / 2)) + 5, pnlShow.Height - YSpace)
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * RightValue) - 5, y, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * RightValue) + 5, y)

            fm.Alignment = StringAlignment.Center
            fm.LineAlignment = StringAlignment.Center
            str = CStr(GetMax(grdRight))
            g.DrawString(str, fontstring, LRBrush, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * RightValue / 2), pnlShow.Height - YSpace - CSng(GetMax(grdRight) / Rate / 2), fm)
        End If
        fm.Dispose()
        fontstring.Dispose()
    End Sub

#End Region

End Class
