' Reads a rotation and an angle from two text boxes and passes them to CalParam. It then redraws
' the shared bitmap bmp as a grid of axis lines, rotated about the centre of pnlShow. Four grids
' (down, up, left, right) hold rows whose second cell is a spacing and whose third cell is a
' repeat count, and each repeat moves the drawing position by spacing divided by Rate. Down and up
' lines run vertically, with their top ends shifted by OffsetValue. Left and right lines run
' horizontally and slide sideways by OffsetRate times the height already climbed. Optional
' dimension lines show each grid's total, and a red circle marks the corner picked by InsertX and
' InsertY.
Imports System.Math
Imports System.Windows.Forms
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

#Region "主程序"
    ''' <summary>
    ''' 生成图形
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GeneralPic()
        ' Empty or non-numeric rotation text falls back to 0. The exception is text starting with
        ' "-" whose remainder is numeric, which is parsed and negated. A numeric value too large
        ' for Integer shows a message and resets the box to "0".
        Dim Eddy As Integer = 0
        Dim Angle As Integer = 0
        If IsNumeric(txtEddy.Text) = False Then
            If txtEddy.Text = "" Then
                Eddy = 0
            Else
                If txtEddy.Text.Length >= 2 Then
                    If txtEddy.Text.Substring(0, 1) = "-" Then
                        If IsNumeric(txtEddy.Text.Substring(1, txtEddy.Text.Length - 1)) = False Then
                            Eddy = 0
                        Else
                            Eddy = -CInt(txtEddy.Text.Substring(1, txtEddy.Text.Length - 1))
                        End If
                    Else
                        Eddy = 0
                    End If
                Else
                    Eddy = 0
                End If
            End If
        Else
            Try
                Eddy = CInt(txtEddy.Text)
            Catch ex As Exception
                MsgBox("超出运算范围", , "提示")
                txtEddy.Text = "0"
            End Try
        End If

        Angle = 0
        ' The angle uses the same parsing but falls back to 90 for empty or unparseable text.
        If IsNumeric(txtAngle.Text) = False Then
            If txtAngle.Text = "" Then
                Angle = 90
            Else
                If txtAngle.Text.Length >= 2 Then
                    If txtAngle.Text.Substring(0, 1) = "-" Then
                        If IsNumeric(txtAngle.Text.Substring(1, txtAngle.Text.Length - 1)) = False Then
                            Angle = 90
                        Else
                            Angle = CInt(txtAngle.Text.Substring(1, txtAngle.Text.Length - 1))
                        End If
                    Else
                        Angle = 90
                    End If
                Else
                    Angle = 90
                End If
            End If
        Else
            Try
                Angle = CInt(txtAngle.Text)
            Catch ex As Exception
                MsgBox("超出运算范围", , "提示")
                txtAngle.Text = "90"
            End Try
        End If
        CalParam(Eddy, Angle)
        ' Without a bitmap there is nothing to draw on, so the method ends once CalParam has run.
        If bmp Is Nothing Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim mx As New System.Drawing.Drawing2D.Matrix()
        ' Every later drawing call is turned by -Eddy degrees about the panel centre; because
        ' screen y points down, a positive Eddy turns the picture counter-clockwise.
        mx.RotateAt(-Eddy, New PointF(pnlShow.Width / 2, pnlShow.Height / 2))
        g.Transform = mx
        ' Clear ignores the transform and fills the whole bitmap black, erasing the previous
        ' picture before the grids are redrawn.
        g.Clear(Color.Black)

        ' Later calls paint over earlier ones, so the red marker is drawn last to stay visible.
        ' The Finally block releases the matrix and Graphics even if a draw call throws.
        Try
            DrawDown(g)
            DrawUp(g)
            DrawLeft(g)
            DrawRight(g)
            DrawInsertLineLab(g)
            pnlShow.Refresh()
        Finally
            mx.Dispose()
            mx = Nothing
            g.Dispose()
            g = Nothing
        End Try
    End Sub
    ''' <summary>
    '''  获取x最大值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetXMax() As Single
        Dim xTotal As Single = 0
        Dim xTotal2 As Single = 0
        ' Each row adds spacing times count, and the loop stops at RowCount - 2, so the last grid
        ' row is left out. Example: rows (3000, 2) and (6000, 1) give 12000; the wider of the down
        ' and up totals is returned.
        For i As Integer = 0 To grdDown.RowCount - 2
            xTotal += CSng(grdDown.Rows(i).Cells(1).Value) * CInt(grdDown.Rows(i).Cells(2).Value)
        Next
        xTotal2 = 0
        For i As Integer = 0 To grdUp.RowCount - 2
            xTotal2 += CSng(grdUp.Rows(i).Cells(1).Value) * CInt(grdUp.Rows(i).Cells(2).Value)
        Next
        If xTotal2 > xTotal Then xTotal = xTotal2
        Return xTotal
    End Function
    ''' <summary>
    ''' 获取Y最大值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetYMax() As Single
        Dim yTotal As Single = 0
        Dim yTotal2 As Single = 0
        ' Same sum as GetXMax, over the left and right grids; the taller total is returned.
        For i As Integer = 0 To grdLeft.RowCount - 2
            yTotal += CSng(grdLeft.Rows(i).Cells(1).Value) * CInt(grdLeft.Rows(i).Cells(2).Value)
        Next
        yTotal2 = 0
        For i As Integer = 0 To grdRight.RowCount - 2
            yTotal2 += CSng(grdRight.Rows(i).Cells(1).Value) * CInt(grdRight.Rows(i).Cells(2).Value)
        Next
        If yTotal2 > yTotal Then yTotal = yTotal2
        Return yTotal
    End Function
    ''' <summary>
    '''  获取比例
    ''' </summary>
    ''' <param name="XMax"></param>
    ''' <param name="YMax"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRate(ByVal XMax As Single, ByVal YMax As Single) As Double
        ' Leaves a 150-pixel margin on each axis and keeps the larger units-per-pixel ratio so
        ' both extents fit. Example: XMax 30000 on a 750-wide panel gives 50, and YMax 24000 on a
        ' 550-high panel gives 60, so 60 is returned.
        Dim maxRate As Double = CSng(XMax / (pnlShow.Width - 150))
        Dim xrate As Single = CSng(YMax / (pnlShow.Height - 150))
        If xrate > maxRate Then maxRate = xrate
        Return maxRate
    End Function

    ''' <summary>
    ''' 获取合计
    ''' </summary>
    ''' <param name="grd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMax(ByVal grd As DataGridView) As Integer
        Dim Max1 As Integer
        For i As Integer = 0 To grd.RowCount - 2
            ' CInt rounds each spacing before multiplying, so the total shown on a dimension line
            ' is built from whole-number spacings.
            Max1 += CInt(grd.Rows(i).Cells(1).Value) * CInt(grd.Rows(i).Cells(2).Value)
        Next
        Return Max1
    End Function

    Private Sub DrawInsertLineLab(ByVal g As Graphics)
        ' Draws a 20-pixel red circle centred on a grid corner: bottom-left for (0,1), top-left
        ' for (0,0), top-right for (-1,1), and bottom-right otherwise. Top corners add OffsetValue
        ' to follow the shifted top ends of the vertical lines.
        If InsertX = 0 And InsertY = 1 Then
            g.DrawArc(Pens.Red, CSng(XSpace - 10), CSng(pnlShow.Height - YSpace - 10), 20, 20, 0, 360)
        ElseIf InsertX = 0 And InsertY = 0 Then
            g.DrawArc(Pens.Red, CSng(XSpace - 10) + OffsetValue, CSng(YSpace - 10), 20, 20, 0, 360)
        ElseIf InsertX = -1 And InsertY = 1 Then
            g.DrawArc(Pens.Red, pnlShow.Width - XSpace - 10 + OffsetValue, CSng(YSpace - 10), 20, 20, 0, 360)
        Else
            g.DrawArc(Pens.Red, pnlShow.Width - XSpace - 10, pnlShow.Height - YSpace - 10, 20, 20, 0, 360)
        End If
    End Sub

    Private Sub DrawInsertArcLab(ByVal g As Graphics, ByVal xOrig As Single, ByVal yOrig As Single, ByVal r As Double, ByVal Len As Double)
        ' Centres the 20-pixel circle on the origin, at distance r along x, or at distance Len
        ' along x. Other InsertarcX/InsertarcY pairs draw nothing.
        If InsertarcX = 0 And InsertarcY = 0 Then
            g.DrawArc(Pens.Red, xOrig - 10, yOrig - 10, 20, 20, 0, 360)
        ElseIf InsertarcX = 1 And InsertarcY = 0 Then
            g.DrawArc(Pens.Red, CSng(xOrig + r - 10), yOrig - 10, 20, 20, 0, 360)
        ElseIf InsertarcX = 2 And InsertarcY = 0 Then
            g.DrawArc(Pens.Red, CSng(xOrig + Len - 10), yOrig - 10, 20, 20, 0, 360)
        End If
    End Sub
    ''' <summary>
    ''' 绘制下部
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawDown(ByVal g As Graphics)
        ' The last row is always skipped, so with one row or none there is nothing to draw.
        If grdDown.RowCount <= 1 Then Exit Sub
        Dim sf As New System.Drawing.StringFormat() ''文字对齐格式  
        Dim fx As Single = XSpace
        Dim fon As New Font("arial", 10)
        Dim fxIndex As Integer = 0
        ' The top end is shifted by OffsetValue and the bottom end is not, so a nonzero
        ' OffsetValue slants every vertical line the same way.
        g.DrawLine(UDPen, fx + OffsetValue, YSpace, fx, pnlShow.Height - YSpace)
        sf.LineAlignment = StringAlignment.Near '' 垂直对齐方式
        sf.Alignment = StringAlignment.Center '' 水平对齐方式
        g.DrawString(AxesOrder.Down(fxIndex), fon, UDBrush, fx, pnlShow.Height - YSpace, sf)
        fxIndex = fxIndex + 1
        For i As Integer = 0 To grdDown.RowCount - 2
            For j As Integer = 0 To CInt(grdDown.Rows(i).Cells(2).Value) - 1
                fx = fx + CSng(CSng(grdDown.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(UDPen, fx + OffsetValue, YSpace, fx, pnlShow.Height - YSpace)
                ' fxIndex counts lines drawn, so label n belongs to line n; index 0 went to the
                ' first line. RadioZX picks between the Down and FxDown label lists.
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.Down(fxIndex), fon, UDBrush, fx, pnlShow.Height - YSpace, sf)
                Else
                    g.DrawString(AxesOrder.FxDown(fxIndex), fon, UDBrush, fx, pnlShow.Height - YSpace, sf)
                End If
                fxIndex = fxIndex + 1
            Next
        Next

        If CheckBoxDown.Checked Then
            ' The dimension line sits half a bottom margin below the grid and spans from the first
            ' line to the last, with 5-pixel end ticks.
            g.DrawLine(UDPen, XSpace, CSng(pnlShow.Height - YSpace / 2), fx, CSng(pnlShow.Height - YSpace / 2))
            g.DrawLine(UDPen, XSpace, CSng(pnlShow.Height - YSpace / 2) - 5, XSpace, CSng(pnlShow.Height - YSpace / 2) + 5)
            g.DrawLine(UDPen, fx, CSng(pnlShow.Height - YSpace / 2) - 5, fx, CSng(pnlShow.Height - YSpace / 2) + 5)
            sf.LineAlignment = StringAlignment.Center '' 垂直对齐方式
            ' The total is centred on the dimension line's midpoint.
            g.DrawString(GetMax(grdDown), fon, UDBrush, XSpace + CSng((fx - XSpace) / 2), CSng(pnlShow.Height - YSpace / 2), sf)
        End If

        sf.Dispose()
        fon.Dispose()

    End Sub
    ''' <summary>
    ''' 绘制上部
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawUp(ByVal g As Graphics)
        If grdUp.RowCount <= 1 Then Exit Sub
        Dim sf As New System.Drawing.StringFormat() ''文字对齐格式 
        Dim fx As Single = XSpace
        Dim fon As New Font("arial", 10)
        Dim fxIndex As Integer = 0

        fx = XSpace
        sf.LineAlignment = StringAlignment.Far  '' 垂直对齐方式
        sf.Alignment = StringAlignment.Center  '' 水平对齐方式
        g.DrawLine(UDPen, fx + OffsetValue, YSpace, fx, pnlShow.Height - YSpace)
        ' Top labels use Far line alignment so they sit above YSpace, and they are shifted by
        ' OffsetValue to match the line tops.
        g.DrawString(AxesOrder.Up(fxIndex), fon, UDBrush, fx + OffsetValue, CSng(YSpace), sf)
        fxIndex = fxIndex + 1

        For i As Integer = 0 To grdUp.RowCount - 2
            For j As Integer = 0 To CInt(grdUp.Rows(i).Cells(2).Value) - 1
                fx = fx + CSng(CSng(grdUp.Rows(i).Cells(1).Value) / Rate)
                g.DrawLine(UDPen, fx + OffsetValue, YSpace, fx, pnlShow.Height - YSpace)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.Up(fxIndex), fon, UDBrush, fx + OffsetValue, CSng(YSpace), sf)
                Else
                    g.DrawString(AxesOrder.FxUp(fxIndex), fon, UDBrush, fx + OffsetValue, CSng(YSpace), sf)
                End If

                fxIndex = fxIndex + 1
            Next
        Next

        If CheckBoxUp.Checked Then
            ' The top dimension line sits half a margin above the grid and carries the same
            ' OffsetValue shift as the line tops.
            g.DrawLine(UDPen, XSpace + OffsetValue, CSng(YSpace / 2), fx + OffsetValue, CSng(YSpace / 2))
            g.DrawLine(UDPen, XSpace + OffsetValue, CSng(YSpace / 2) - 5, XSpace + OffsetValue, CSng(YSpace / 2) + 5)
            g.DrawLine(UDPen, fx + OffsetValue, CSng(YSpace / 2) - 5, fx + OffsetValue, CSng(YSpace / 2) + 5)
            sf.LineAlignment = StringAlignment.Center  '' 垂直对齐方式
            g.DrawString(GetMax(grdUp), fon, UDBrush, XSpace + CSng((fx - XSpace) / 2) + OffsetValue, CSng(YSpace / 2), sf)
        End If

        sf.Dispose()
        fon.Dispose()

    End Sub
    ''' <summary>
    ''' 绘制左部
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawLeft(ByVal g As Graphics)
        If grdLeft.RowCount <= 1 Then Exit Sub
        Dim sf As New System.Drawing.StringFormat() ''文字对齐格式 
        Dim fx As Single = XSpace
        Dim fon As New Font("arial", 10)
        Dim fxIndex As Integer = 0
        ' Here fx holds a y coordinate; it starts at the bottom margin and decreases as lines are
        ' added upward.
        fx = pnlShow.Height - YSpace
        sf.Alignment = StringAlignment.Far               '' 水平对齐方式
        sf.LineAlignment = StringAlignment.Center

        g.DrawLine(LRpen, XSpace, fx, pnlShow.Width - XSpace, fx)
        g.DrawString(AxesOrder.AxesLeft(fxIndex), fon, LRBrush, XSpace, CSng(pnlShow.Height - YSpace), sf)
        fxIndex = fxIndex + 1

        Dim offset As Single = 0
        For i As Integer = 0 To grdLeft.RowCount - 2
            For j As Integer = 0 To CInt(grdLeft.Rows(i).Cells(2).Value) - 1
                fx = fx - CSng(CSng(grdLeft.Rows(i).Cells(1).Value) / Rate)
                ' offset is the total height climbed so far in pixels. Multiplied by OffsetRate,
                ' it shifts each horizontal line sideways, so a column of lines leans. Example:
                ' after 300 pixels with OffsetRate 0.5, a line moves 150 pixels right.
                offset = offset + CSng(CSng(grdLeft.Rows(i).Cells(1).Value) / Rate)

                ' Each line spans the full inner width, shifted as a whole rather than slanted.
                g.DrawLine(LRpen, XSpace + CSng(OffsetRate * offset), fx, pnlShow.Width - XSpace + CSng(OffsetRate * offset), fx)
                If RadioZX.Checked Then
                    ' Left labels are right-aligned so they end at the shifted left edge of their
                    ' line.
                    g.DrawString(AxesOrder.AxesLeft(fxIndex), fon, LRBrush, XSpace + CSng(OffsetRate * offset), fx, sf)
                Else
                    g.DrawString(AxesOrder.FxAxesLeft(fxIndex), fon, LRBrush, XSpace + CSng(OffsetRate * offset), fx, sf)
                End If

                fxIndex = fxIndex + 1
            Next
        Next
        If CheckboxLeft.Checked Then
            ' The left dimension line runs from the base line to the top line, leaning by the same
            ' total shift as the grid lines.
            g.DrawLine(LRpen, CSng(XSpace / 2), pnlShow.Height - YSpace, CSng(XSpace / 2) + CSng(OffsetRate * offset), fx)
            g.DrawLine(LRpen, CSng(XSpace / 2) - 5, pnlShow.Height - YSpace, CSng(XSpace / 2) + 5, pnlShow.Height - YSpace)
            g.DrawLine(LRpen, CSng(XSpace / 2) + CSng(OffsetRate * offset) - 5, fx, CSng(XSpace / 2) + CSng(OffsetRate * offset) + 5, fx)
            sf.Alignment = StringAlignment.Center  '' 水平对齐方式
            ' The total's label is placed halfway up the grid's height and halfway along the lean.
            g.DrawString(GetMax(grdLeft), fon, LRBrush, CSng(XSpace / 2) + CSng(OffsetRate * offset / 2), pnlShow.Height - YSpace - CSng(GetMax(grdLeft) / Rate / 2), sf)
        End If
        sf.Dispose()
        fon.Dispose()

    End Sub
    ''' <summary>
    ''' 绘制右部
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawRight(ByVal g As Graphics)
        If grdRight.RowCount <= 1 Then Exit Sub
        Dim sf As New System.Drawing.StringFormat() ''文字对齐格式 
        Dim fx As Single = XSpace
        Dim fon As New Font("arial", 10)
        Dim fxIndex As Integer = 0

        fx = pnlShow.Height - YSpace
        sf.Alignment = StringAlignment.Near     '' 水平对齐方式
        sf.LineAlignment = StringAlignment.Center      '' 垂直对齐方式

        g.DrawLine(LRpen, XSpace, fx, pnlShow.Width - XSpace, fx)
        ' Right labels are left-aligned so they start at the right end of each line.
        g.DrawString(AxesOrder.AxesRight(fxIndex), fon, LRBrush, pnlShow.Width - XSpace, fx, sf)
        fxIndex = fxIndex + 1

        Dim offset As Single = 0
        For i As Integer = 0 To grdRight.RowCount - 2
            For j As Integer = 0 To CInt(grdRight.Rows(i).Cells(2).Value) - 1
                fx = fx - CSng(CSng(grdRight.Rows(i).Cells(1).Value) / Rate)
                offset = offset + CSng(CSng(grdRight.Rows(i).Cells(1).Value) / Rate)
                ' Right lines use the same span and shift rule as DrawLeft and are drawn after it;
                ' only the label side and label lists differ.
                g.DrawLine(LRpen, XSpace + CSng(OffsetRate * offset), fx, pnlShow.Width - XSpace + CSng(OffsetRate * offset), fx)
                If RadioZX.Checked Then
                    g.DrawString(AxesOrder.AxesRight(fxIndex), fon, LRBrush, pnlShow.Width - XSpace + CSng(OffsetRate * offset), fx, sf)
                Else
                    g.DrawString(AxesOrder.FxAxesRight(fxIndex), fon, LRBrush, pnlShow.Width - XSpace + CSng(OffsetRate * offset), fx, sf)
                End If

                fxIndex = fxIndex + 1
            Next
        Next

        If CheckBoxRight.Checked Then
            ' The right dimension line mirrors the left one, half a margin outside the right edge,
            ' and leans with the grid.
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2), pnlShow.Height - YSpace, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * offset), fx)
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2) - 5, pnlShow.Height - YSpace, CInt(pnlShow.Width - XSpace / 2) + 5, pnlShow.Height - YSpace)
            g.DrawLine(LRpen, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * offset) - 5, fx, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * offset) + 5, fx)
            sf.Alignment = StringAlignment.Center  '' 水平对齐方式
            sf.LineAlignment = StringAlignment.Center      '' 垂直对齐方式
            g.DrawString(GetMax(grdRight), fon, LRBrush, CSng(pnlShow.Width - XSpace / 2) + CSng(OffsetRate * offset / 2), pnlShow.Height - YSpace - CSng(GetMax(grdRight) / Rate / 2), sf)
        End If
        sf.Dispose()
        fon.Dispose()

    End Sub
#End Region
End Class
