' Draws the arc-grid preview into the shared bitmap bmp and repaints the two preview panels from
' that bitmap. It also wires the form's checkboxes, radio buttons and clear buttons so that most
' changes re-render either the straight preview through GeneralPic or the arc preview through
' GeneralPicAcr. GeneralPicAcr reads the angle grid and the length grid and derives a pixel scale
' held in the form field Rate. It then rotates the drawing about the panel centre and draws rings,
' radial lines and labels, while the Paint handlers only copy bmp to the screen. Most handlers
' return early while bmp is Nothing. BtnOk_Click copies the chosen options and cumulative axis
' positions from the four straight grids into AxesOrder members.
Imports System.Drawing.Drawing2D

Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

#Region "绘制弧形轴网"
    '预览中心弧线
    Public Sub GeneralPicAcr()
        ' radii holds the entered inner radius in model units; dividing by Rate later turns it
        ' into pixels.
        Dim radii As Single = 0 '半径
        Dim Angle As Integer = 0
        Dim XCenter As Single
        Dim YCenter As Single
        Dim InsertRadii As Single
        Dim ArcMargin As Single
        Dim g As Graphics
        Dim TotalWidth As Single = 0

        ' With loose typing the text is compared as a number; blank, non-numeric, zero and
        ' negative radii stop here before anything is drawn, so the preview keeps its previous
        ' image.
        If Not IsNumeric(txtRadius.Text) OrElse txtRadius.Text <= 0 Then
            MsgBox("需输入大于0的正确值", , "提示")
            Return
        End If
        ' CInt rounds to a whole number, so "5000.6" becomes 5001.
        radii = CInt(txtRadius.Text)
        If radii < 0 Then
            radii = 5000
        End If
        TotalWidth = radii
        ' The outer extent is the inner radius plus what GetMax gives for the length grid; Angle
        ' likewise takes GetMax of the angle grid and is later used to place the end line's labels
        ' and dimensions.
        TotalWidth += GetMax(grdLength)
        Angle = GetMax(grdAngle)
        ' Rate converts model units to pixels so that the outermost ring sits 50 px inside half
        ' the panel height. Example: radius 5000, length total 3000, panel height 500 gives Rate =
        ' 8000 / 200 = 40, scaled TotalWidth 200 and an inner ring of 125 px.
        Rate = TotalWidth / (pnlShowArc.Height / 2 - 50)
        TotalWidth = TotalWidth / Rate

        XCenter = pnlShowArc.Width / 2
        YCenter = pnlShowArc.Height / 2
        ' ArcMargin is the gap between the outer ring and half the panel height, 50 px in the
        ' example above; half of it pushes the angle dimension arc further out.
        ArcMargin = pnlShowArc.Height / 2 - TotalWidth


        ' Everything is drawn into the shared bmp that the Paint handlers copy to the screen, so
        ' the image survives repaints without being redrawn.
        g = Graphics.FromImage(bmp)
        g.Clear(Color.Black)
        ' A zero scale leaves nothing to draw; the bitmap is blanked and shown instead of dividing
        ' by zero in radii / Rate.
        If Rate = 0 Then
            g.Clear(Color.Black)
            pnlShowArc.Refresh()
            g.Dispose()
            Return
        End If
        Dim matrix As New Drawing2D.Matrix()
        Dim angle2 As Integer = 0
        If txtAngleArc.Text Is Nothing Then
            angle2 = 0
        End If
        ' Arcs start on the +X axis and sweep upward. GDI+ turns clockwise for positive angles, so
        ' RotateAt(Angle - 360) is a clockwise turn by Angle, which brings the last radial line
        ' down onto the horizontal axis.
        If RadioX.Checked = True Then
            matrix.RotateAt(0 - (360 - Angle), New PointF(XCenter, YCenter))
        ElseIf RadioY.Checked = True Then
            If Angle > 270 Then
                matrix.RotateAt(0 - (90 - (Angle - 270)) - 90, New PointF(XCenter, YCenter))
            ElseIf Angle > 180 Then
                matrix.RotateAt(0 - (90 - (Angle - 180)) - 180, New PointF(XCenter, YCenter))
            ElseIf Angle > 90 Then
                matrix.RotateAt(0 - (90 - (Angle - 90)) + 90, New PointF(XCenter, YCenter))
            Else
                matrix.RotateAt(0 - (90 - Angle), New PointF(XCenter, YCenter))
            End If
        Else
            ' In the free-angle mode the text is read as whole degrees; a leading minus before a
            ' numeric remainder is negated by hand, and any other non-numeric text falls back to
            ' 0.
            If Not IsNumeric(txtAngleArc.Text) Then
                If txtAngleArc.Text = "" Then
                    angle2 = 0
                ElseIf txtAngleArc.Text.Length >= 2 AndAlso txtAngleArc.Text.Substring(0, 1) = "-" Then
                    If Not IsNumeric(txtAngleArc.Text.Substring(1, txtAngleArc.Text.Length - 1)) Then
                        angle2 = 0
                    Else
                        angle2 = 0 - CInt(txtAngleArc.Text.Substring(1, txtAngleArc.Text.Length - 1))
                    End If
                Else
                    angle2 = 0
                End If
            Else
                angle2 = CInt(txtAngleArc.Text)
            End If

            ' A negative GDI+ angle turns counter-clockwise on screen, so a positive entry lifts
            ' the first radial line above the horizontal axis by that many degrees.
            matrix.RotateAt(-1 * angle2, New PointF(XCenter, YCenter))
        End If
        g.Transform = matrix
        g.Clear(Color.Black)
        Dim hudu As Single = 0 '弧度
        Dim hudu2 As Single = 0 '弧度

        Dim MyFont As Font
        Dim MyUDbrush As Drawing.SolidBrush
        Dim fmat As New System.Drawing.StringFormat

        ' Every grid loop here stops before the grid's last row (RowCount - 2), so at least one
        ' other filled row is needed before rings and lines appear.
        If grdAngle.RowCount > 1 Then
            MyFont = New Font("arial", 10)
            Dim count As Integer = 1
            ' 65 is the character code of "A", so Chr of the incremented value gives the letters
            ' after it, one per radial line label.
            Dim countWaichu As Integer = 65
            For i As Integer = 0 To grdAngle.RowCount - 2
                ' Column 1 holds the step angle and column 2 how many times it repeats;
                ' subtracting one makes the loop run exactly that count, and a count of 0 runs no
                ' copies.
                Dim Copies As Integer = CInt(grdAngle.Rows(i).Cells(2).Value) - 1
                For n As Integer = 0 To Copies
                    ' Each radial line restarts at the inner ring and grows outward through the
                    ' length steps below.
                    InsertRadii = radii / Rate '第N根轴线的插入点
                    hudu2 = hudu2 + CSng(grdAngle.Rows(i).Cells(1).Value)
                    ' The same angle in radians. After the loops it holds the final radial line's
                    ' angle, used for the end tick below.
                    hudu = hudu2 * Math.PI / 180
                    ' The inner ring is redrawn from 0 up to the running total angle for every
                    ' copy, so the final pass covers the whole sweep.
                    g.DrawArc(LRpen, XCenter - InsertRadii, YCenter - InsertRadii, InsertRadii * 2, InsertRadii * 2, 0, -hudu2)
                    ' The inner ring is labelled "1": with RadioStar it sits on the horizontal
                    ' axis under the line, otherwise it sits at angle Angle by the last radial
                    ' line.
                    If CheckBoxLength.Checked AndAlso RadioStar.Checked Then
                        fmat.LineAlignment = StringAlignment.Near
                        fmat.Alignment = StringAlignment.Center
                        g.DrawString("1", MyFont, UDBrush, XCenter + InsertRadii, YCenter, fmat)
                    ElseIf CheckBoxLength.Checked AndAlso Not RadioStar.Checked Then
                        fmat.LineAlignment = StringAlignment.Far
                        fmat.Alignment = StringAlignment.Center
                        g.DrawString("1", MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(Angle * Math.PI / 180), YCenter - InsertRadii * Math.Sin(Angle * Math.PI / 180), fmat)

                    End If

                    ' Each length step pushes InsertRadii outward and, at the new radius, draws
                    ' the segment along the first radial line, the ring arc across the whole
                    ' current sweep, and this radial line's piece from the inner ring out.
                    For array_a As Integer = 0 To grdLength.RowCount - 2
                        For array_b As Integer = 0 To CInt(grdLength.Rows(array_a).Cells(2).Value) - 1
                            InsertRadii += CSng(grdLength.Rows(array_a).Cells(1).Value) / Rate '第N根轴线的插入点
                            g.DrawLine(UDPen, CSng(XCenter + radii / Rate), YCenter, XCenter + InsertRadii, YCenter)
                            If CheckBoxLength.Checked Then
                                ' Ring numbers are drawn only on the first pass (first row, first
                                ' copy) so each ring is labelled once; count starts at 2 because
                                ' the inner ring already carries "1".
                                If i = 0 And n = 0 Then
                                    count = count + 1
                                    '弧形轴网横轴上面
                                    If ArcRadioZx.Checked Then
                                        If RadioStar.Checked Then
                                            MyUDbrush = UDBrush '添加样式
                                            fmat.Alignment = StringAlignment.Center
                                            fmat.LineAlignment = StringAlignment.Near
                                            g.DrawString(count, MyFont, MyUDbrush, XCenter + InsertRadii, YCenter, fmat)
                                        Else
                                            fmat.LineAlignment = StringAlignment.Far
                                            fmat.Alignment = StringAlignment.Center
                                            g.DrawString(count, MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(Angle * Math.PI / 180), YCenter - InsertRadii * Math.Sin(Angle * Math.PI / 180), fmat)
                                        End If
                                    Else
                                        If RadioStar.Checked Then
                                            MyUDbrush = UDBrush '添加样式
                                            fmat.Alignment = StringAlignment.Center
                                            fmat.LineAlignment = StringAlignment.Near
                                            ' With ArcRadioZx cleared the ring numbers run
                                            ' negative: count 2, 3, ... gives -1, -2, ...
                                            g.DrawString(0 - count + 1, MyFont, MyUDbrush, XCenter + InsertRadii, YCenter, fmat)
                                        Else
                                            fmat.Alignment = StringAlignment.Center
                                            fmat.LineAlignment = StringAlignment.Near
                                            g.DrawString(0 - count + 1, MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(Angle * Math.PI / 180), YCenter - InsertRadii * Math.Sin(Angle * Math.PI / 180), fmat)
                                        End If

                                    End If

                                End If
                            End If

                            g.DrawArc(LRpen, XCenter - InsertRadii, YCenter - InsertRadii, InsertRadii * 2, InsertRadii * 2, 0, -hudu2)
                            g.DrawLine(UDPen, CSng(XCenter + radii / Rate * Math.Cos(hudu)), CSng(YCenter - radii / Rate * Math.Sin(hudu)), CSng(XCenter + InsertRadii * Math.Cos(hudu)), CSng(YCenter - InsertRadii * Math.Sin(hudu)))

                        Next
                    Next

                    '弧形轴网横轴下面
                    If CheckBoxAngle.Checked Then
                        fmat.LineAlignment = StringAlignment.Far
                        fmat.Alignment = StringAlignment.Near
                        ' Each pass labels the first radial line's outer end "A". The radial line
                        ' just finished gets the next letter, or "-A" plus its index when
                        ' ArcRadioZx is cleared, so the first line gets "-A1" and the second
                        ' "-A2".
                        g.DrawString("A", MyFont, UDBrush, XCenter + InsertRadii, YCenter, fmat)
                        countWaichu = countWaichu + 1


                        '弧形轴网横轴上下面
                        fmat.LineAlignment = StringAlignment.Far
                        If ArcRadioZx.Checked Then
                            ' hudu2 is in degrees and is converted here, placing the label at the
                            ' outer end of the current radial line.
                            g.DrawString(Chr(countWaichu), MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(hudu2 * Math.PI / 180), YCenter - InsertRadii * Math.Sin(hudu2 * Math.PI / 180), fmat)
                        Else
                            g.DrawString("-A" & CStr(countWaichu - 65), MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(hudu2 * Math.PI / 180), YCenter - InsertRadii * Math.Sin(hudu2 * Math.PI / 180), fmat)
                        End If

                    End If


                Next
            Next
            If CheckBoxLength.Checked AndAlso RadioStar.Checked Then
                g.DrawLine(UDPen, CSng(XCenter + radii / Rate), YCenter + 40, XCenter + InsertRadii, YCenter + 40)
                fmat.LineAlignment = StringAlignment.Near
                fmat.Alignment = StringAlignment.Center
                Dim temptotalwidth As Single = 0
                For array_a As Integer = 0 To grdLength.RowCount - 2
                    ' The printed total is the sum of spacing times count over the length grid, in
                    ' model units rather than pixels; for example, rows 3000×2 and 6000×1 print
                    ' 12000.
                    temptotalwidth = temptotalwidth + CSng(grdLength.Rows(array_a).Cells(1).Value) * CInt(grdLength.Rows(array_a).Cells(2).Value)
                Next
                g.DrawString(temptotalwidth, MyFont, UDBrush, (XCenter + radii / Rate + XCenter + InsertRadii) / 2, YCenter + 40, fmat)
                g.DrawLine(UDPen, CSng(XCenter + radii / Rate), YCenter + 35, CSng(XCenter + radii / Rate), YCenter + 45)
                g.DrawLine(UDPen, XCenter + InsertRadii, YCenter + 35, XCenter + InsertRadii, YCenter + 45)
            ElseIf CheckBoxLength.Checked AndAlso Not RadioStar.Checked Then
                ' Without RadioStar the same dimension lies along a ray 10 degrees past Angle,
                ' clear of the last radial line; its end ticks are chords between Angle + 5 and
                ' Angle + 15 degrees.
                g.DrawLine(UDPen, CSng(XCenter + radii / Rate * Math.Cos((Angle + 10) * Math.PI / 180)), CSng(YCenter - radii / Rate * Math.Sin((Angle + 10) * Math.PI / 180)), CSng(XCenter + InsertRadii * Math.Cos((Angle + 10) * Math.PI / 180)), CSng(YCenter - InsertRadii * Math.Sin((Angle + 10) * Math.PI / 180)))
                fmat.LineAlignment = StringAlignment.Near
                fmat.Alignment = StringAlignment.Center
                Dim temptotalwidth As Single = 0
                For array_a As Integer = 0 To grdLength.RowCount - 2
                    temptotalwidth = temptotalwidth + CSng(grdLength.Rows(array_a).Cells(1).Value) * CInt(grdLength.Rows(array_a).Cells(2).Value)
                Next
                g.DrawString(temptotalwidth, MyFont, UDBrush, (XCenter + radii / Rate * Math.Cos((Angle + 10) * Math.PI / 180) + XCenter + InsertRadii * Math.Cos((Angle + 10) * Math.PI / 180)) / 2, (YCenter - radii / Rate * Math.Sin((Angle + 10) * Math.PI / 180) + YCenter - InsertRadii * Math.Sin((Angle + 10) * Math.PI / 180)) / 2, fmat)
                g.DrawLine(UDPen, CSng(XCenter + radii / Rate * Math.Cos((Angle + 5) * Math.PI / 180)), CSng(YCenter - radii / Rate * Math.Sin((Angle + 5) * Math.PI / 180)), CSng(XCenter + radii / Rate * Math.Cos((Angle + 15) * Math.PI / 180)), CSng(YCenter - radii / Rate * Math.Sin((Angle + 15) * Math.PI / 180)))
                g.DrawLine(UDPen, CSng(XCenter + InsertRadii * Math.Cos((Angle + 5) * Math.PI / 180)), CSng(YCenter - InsertRadii * Math.Sin((Angle + 5) * Math.PI / 180)), CSng(XCenter + InsertRadii * Math.Cos((Angle + 15) * Math.PI / 180)), CSng(YCenter - InsertRadii * Math.Sin((Angle + 15) * Math.PI / 180)))
            End If
            If CheckBoxAngle.Checked Then
                ' The angle dimension arc sits half the spare margin outside the outer ring, with
                ' the angle value at half of Angle and 10 px ticks across both ends; hudu still
                ' holds the last radial line's angle.
                InsertRadii = InsertRadii + ArcMargin / 2
                g.DrawArc(LRpen, XCenter - InsertRadii, YCenter - InsertRadii, InsertRadii * 2, InsertRadii * 2, 0, -hudu2)

                fmat.LineAlignment = StringAlignment.Near
                fmat.Alignment = StringAlignment.Center
                g.DrawString(Angle, MyFont, UDBrush, XCenter + InsertRadii * Math.Cos(Angle * Math.PI / 180 / 2), YCenter - InsertRadii * Math.Sin(Angle * Math.PI / 180 / 2), fmat)
                '右边轴线
                g.DrawLine(LRpen, XCenter + InsertRadii - 5, YCenter, XCenter + InsertRadii + 5, YCenter)
                '左下轴线
                g.DrawLine(LRpen, CSng(XCenter + (InsertRadii - 5) * Math.Cos(hudu)), CSng(YCenter - (InsertRadii - 5) * Math.Sin(hudu)), CSng(XCenter + (InsertRadii + 5) * Math.Cos(hudu)), CSng(YCenter - (InsertRadii + 5) * Math.Sin(hudu)))
            End If
            MyFont.Dispose()
        End If

        ' Passes the scaled inner radius and the scaled total width, which by construction equals
        ' half the panel height minus 50.
        DrawInsertArcLab(g, XCenter, YCenter, radii / Rate, TotalWidth) '画标注线

        '预览中的关于弧形轴网的图
        pnlShowArc.Refresh()
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the spacing × count totals of grd1 to the incoming MaxValue, then replaces it with
    ''' grd2's total if that is larger, so MaxValue must start at zero to get a plain maximum.
    ''' Example: grd1 rows 3000×2 and 6000×1 give 12000, and grd2 row 4000×4 gives 16000, so the
    ''' result is 16000. Each grid's last row is skipped and CInt rounds fractional cells.
    ''' </summary>
    Private Sub GetMax(ByVal grd1 As System.Windows.Forms.DataGridView, ByVal grd2 As System.Windows.Forms.DataGridView, ByRef MaxValue As Single)
        For array_a As Integer = 0 To grd1.RowCount - 2
            MaxValue = MaxValue + (CInt(grd1.Rows(array_a).Cells(1).Value) * CInt(grd1.Rows(array_a).Cells(2).Value))
        Next
        Dim cout2 As Integer = 0
        For array_a As Integer = 0 To grd2.RowCount - 2
            cout2 = cout2 + CInt(grd2.Rows(array_a).Cells(1).Value) * CInt(grd2.Rows(array_a).Cells(2).Value)
        Next

        If cout2 > MaxValue Then
            MaxValue = cout2
        End If
    End Sub


#End Region


#Region "预览中"


    ''' <summary>
    ''' Fits the straight-grid extents into pnlShow: GetXMax and GetYMax supply the extents, GetRate
    ''' the scale into the shared Rate, and XSpace and YSpace are the margins that centre the
    ''' drawing. Only Angle feeds the offsets; for example, Angle 60 gives OffsetRate 0.5 and, with
    ''' YMax 300 px, OffsetValue 150.
    ''' </summary>
    Private Sub CalParam(ByVal eddy As Integer, ByVal Angle As Integer)
        XMax = GetXMax()
        YMax = GetYMax()
        Rate = GetRate(XMax, YMax)

        XMax = XMax / Rate
        YMax = YMax / Rate
        ' A zero extent falls back to the panel size minus 100, leaving a 50 px margin on each
        ' side.
        If XMax = 0 Then
            XMax = pnlShow.Width - 100
        End If
        If YMax = 0 Then
            YMax = pnlShow.Height - 100
        End If

        XSpace = (pnlShow.Width - XMax) / 2
        YSpace = (pnlShow.Height - YMax) / 2

        OffsetValue = YMax * Math.Cos(Angle * Math.PI / 180)
        OffsetRate = Math.Cos(Angle * Math.PI / 180)

    End Sub

    '预览绘制最中心线
    Private Sub pnlShow_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlShow.Paint
        If bmp Is Nothing Then Return
        ' Both preview panels paint from the same bitmap, drawn at its own pixel size with no
        ' scaling.
        e.Graphics.DrawImageUnscaled(bmp, 0, 0)
    End Sub

    Private Sub pnlShowArc_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlShowArc.Paint
        If bmp Is Nothing Then Return

        e.Graphics.DrawImageUnscaled(bmp, 0, 0)

        ' The white axes are drawn on screen, not into bmp, so the rotation set in GeneralPicAcr
        ' does not turn them; they run from the centre to 10 px short of the right and top edges.
        Dim WhiteLine As New Pen(Color.White, 2)

        e.Graphics.DrawLine(WhiteLine, CSng(pnlShowArc.Width / 2), CSng(pnlShowArc.Height / 2), CSng(pnlShowArc.Width - 10), CSng(pnlShowArc.Height / 2))
        e.Graphics.DrawLine(WhiteLine, CSng(pnlShowArc.Width / 2), CSng(pnlShowArc.Height / 2), CSng(pnlShowArc.Width / 2), CSng(10))
        WhiteLine.Dispose()

    End Sub
#End Region

#Region "四个表格的清除按钮"
    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClear.Click

        Dim SelectTabName As String
        ' Only the grid on the selected tab is emptied; a tab name not listed here clears nothing
        ' but still triggers the redraw.
        SelectTabName = TabCtr.SelectedTab.Name
        With Me
            Select Case SelectTabName

                Case "TabPageDown"
                    .grdDown.Rows.Clear()
                Case "TabPageLeft"
                    .grdLeft.Rows.Clear()
                Case "TabPageUp"
                    .grdUp.Rows.Clear()
                Case "TabPageRight"
                    .grdRight.Rows.Clear()
            End Select
        End With

        GeneralPic()
    End Sub

    '弧形轴网表格清除按钮
    Private Sub BtnClearArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearArc.Click
        Dim SelectTabName As String
        ' Same pattern for the arc tabs: only the angle or length grid on the selected tab is
        ' emptied before the arc preview is redrawn.
        SelectTabName = TabCtrArc.SelectedTab.Name
        With Me
            Select Case SelectTabName
                Case "TabPageAngle"
                    .grdAngle.Rows.Clear()
                Case "TabPageLength"
                    .grdLength.Rows.Clear()
            End Select
        End With

        GeneralPicAcr()

    End Sub
#End Region

#Region "复选框处理"
    Private Sub CheckBoxDown_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDown.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPic()
    End Sub

    Private Sub CheckboxLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckboxLeft.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPic()
    End Sub

    Private Sub CheckBoxRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRight.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPic()
    End Sub

    Private Sub CheckBoxUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUp.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPic()
    End Sub


    '标注长度复选框
    Private Sub CheckBoxLength_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLength.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub
    '标注角度复选框
    Private Sub CheckBoxAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAngle.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub

    Private Sub RadioAcr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioAcr.CheckedChanged
        ' Arc mode shows page 1 of TabControl1 and the arc preview, otherwise page 0 and the
        ' straight preview; this handler does not wait for bmp.
        If RadioAcr.Checked Then
            TabControl1.SelectTab(1)
            GeneralPicAcr()
        Else
            TabControl1.SelectTab(0)
            GeneralPic()
        End If
    End Sub

#End Region

#Region "左右上下轴网排序方向，键盘输入类型选择"

    '横面向上下编号时，增加了单选按键用来调整键盘输入方向
    Private Sub RadioZX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioZX.CheckedChanged
        If bmp Is Nothing Then Return
        ' Changing the numbering direction renumbers both straight grid pairs before the preview
        ' is redrawn.
        AxesOrder.UD_AxesOrder(grdDown, grdUp)
        AxesOrder.LR_AxesOrder(grdLeft, grdRight)
        GeneralPic()
    End Sub

    '横面向上下编号时，增加了单选按键用来调整键盘输入方向
    Private Sub ArcRadioZx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcRadioZx.CheckedChanged
        If bmp Is Nothing Then Return
        ' Renumbers the angle and length grids for the new direction before redrawing the arc
        ' preview.
        AxesOrder.AngleAxesOrder(grdAngle)
        AxesOrder.LengthAxesOrder(grdLength)
        GeneralPicAcr()
    End Sub


    '上下左右轴网自动排序
    Private Sub ArcAutoOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcAutoOrder.CheckedChanged
        If bmp Is Nothing Then Return
        ' Renumbers only when switched on and leaves the preview as it is.
        If Me.ArcAutoOrder.Checked = True Then
            AxesOrder.AngleAxesOrder(grdAngle)
            AxesOrder.LengthAxesOrder(grdLength)
        End If
    End Sub

    '上下左右轴网自动排序复选框
    Private Sub LineAutoOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineAutoOrder.CheckedChanged
        Dim CurrentIndex As Integer
        If bmp Is Nothing Then Return
        ' Tabs are handled in pairs, 0 with 2 and 1 with 3, matching the grid pairs passed to
        ' AxesOrder; both pages of the pair get Tag 1 when auto-ordering is on and 0 when it is
        ' off.
        If LineAutoOrder.Checked Then
            CurrentIndex = TabCtr.SelectedIndex
            If CurrentIndex = 0 Or CurrentIndex = 2 Then
                AxesOrder.UD_AxesOrder(grdDown, grdUp)
                TabCtr.TabPages(0).Tag = 1
                TabCtr.TabPages(2).Tag = 1
            Else
                AxesOrder.LR_AxesOrder(grdLeft, grdRight)
                TabCtr.TabPages(1).Tag = 1
                TabCtr.TabPages(3).Tag = 1
            End If
        Else
            '禁止自动排序的标志
            CurrentIndex = TabCtr.SelectedIndex
            If CurrentIndex = 0 Or CurrentIndex = 2 Then
                TabCtr.TabPages(0).Tag = 0
                TabCtr.TabPages(2).Tag = 0
            Else
                TabCtr.TabPages(1).Tag = 0
                TabCtr.TabPages(3).Tag = 0
            End If

        End If
    End Sub

#End Region


#Region "单选框处理"
    Private Sub RadioStar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStar.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub

    Private Sub RadioX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioX.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub

    Private Sub RadioY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioY.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub

    Private Sub RadioAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioAngle.CheckedChanged
        If bmp Is Nothing Then Return
        GeneralPicAcr()
    End Sub
#End Region


    '取消操作
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFileDialog.ShowDialog()
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim SaveAxisFile As New SaveFileDialog
        ' The filter pairs a display label with the *.axis pattern, separated by the pipe.
        SaveAxisFile.Filter = "轴网文件(*.axis)|*.axis"
        SaveAxisFile.ShowDialog()
    End Sub

#Region "绘制弧形轴网，取消操作"

    Private Sub ArcBtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcBtnCancel.Click
        Me.Close()
    End Sub

#End Region


    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click

        ' Nothing is copied unless IsOK holds; setting DialogResult closes the form once this
        ' handler returns.
        If Me.IsOK Then
            DialogResult = DialogResult.OK
            AxesOrder.IsZX = RadioZX.Checked
            AxesOrder.IsLine = True
            AxesOrder.ZHAngle = Convert.ToDouble(txtAngle.Text) * (3.14159265358979 / 180)
            AxesOrder.RotateAngle = Convert.ToDouble(txtEddy.Text) * (3.14159265358979 / 180)
            AxesOrder.Bup = CheckBoxUp.Checked
            AxesOrder.Bdown = CheckBoxDown.Checked
            AxesOrder.Bleft = CheckboxLeft.Checked
            AxesOrder.Bright = CheckBoxRight.Checked

            Dim array_0 As Integer = 0
            Dim array_1 As Integer = 0
            ' Each grid becomes a list of cumulative positions: 0.0 first, then one entry per copy
            ' of each row, each adding that row's spacing divided by 304.8 to the previous entry.
            ' Example: rows 3048×2 and 6096×1 followed by the last row give 0, 10, 20, 40. The
            ' last row is only ever read as array_0 - 1, so it adds nothing itself.
            If grdDown.RowCount = 0 Then
            Else
                For array_0 = 0 To grdDown.RowCount - 1
                    If array_0 = 0 Then
                        array_1 = 0
                        ' array_1 counts entries from zero, so each new value builds on the one
                        ' just added only when the list starts empty.
                        AxesOrder.DownValue.Add(0.0)
                        array_1 = array_1 + 1
                    Else
                        Dim copy As Integer
                        copy = grdDown.Rows(array_0 - 1).Cells(2).Value
                        For array_2 As Integer = 0 To copy - 1
                            Dim temp As Double
                            temp = CDbl(grdDown.Rows(array_0 - 1).Cells(1).Value) / 304.8
                            AxesOrder.DownValue.Add(CDbl(AxesOrder.DownValue(array_1 - 1)) + temp)
                            array_1 = array_1 + 1
                        Next
                    End If
                Next
            End If

            If grdUp.RowCount = 0 Then
            Else
                For array_0 = 0 To grdUp.RowCount - 1
                    If array_0 = 0 Then
                        array_1 = 0
                        AxesOrder.UpValue.Add(0.0)
                        array_1 = array_1 + 1
                    Else
                        Dim copy As Integer
                        copy = grdUp.Rows(array_0 - 1).Cells(2).Value
                        For array_2 As Integer = 0 To copy - 1
                            Dim temp As Double
                            temp = CDbl(grdUp.Rows(array_0 - 1).Cells(1).Value) / 304.8
                            AxesOrder.UpValue.Add(CDbl(AxesOrder.UpValue(array_1 - 1)) + temp)
                            array_1 = array_1 + 1
                        Next
                    End If
                Next
            End If

            If grdLeft.RowCount = 0 Then
            Else
                For array_0 = 0 To grdLeft.RowCount - 1
                    If array_0 = 0 Then
                        array_1 = 0
                        AxesOrder.LeftValue.Add(0.0)
                        array_1 = array_1 + 1
                    Else
                        Dim copy As Integer
                        copy = grdLeft.Rows(array_0 - 1).Cells(2).Value
                        For array_2 As Integer = 0 To copy - 1
                            Dim temp As Double
                            temp = CDbl(grdLeft.Rows(array_0 - 1).Cells(1).Value) / 304.8
                            AxesOrder.LeftValue.Add(CDbl(AxesOrder.LeftValue(array_1 - 1)) + temp)
                            array_1 = array_1 + 1
                        Next
                    End If
                Next
            End If

            If grdRight.RowCount = 0 Then
            Else
                For array_0 = 0 To grdRight.RowCount - 1
                    If array_0 = 0 Then
                        array_1 = 0
                        AxesOrder.RightValue.Add(0.0)
                        array_1 = array_1 + 1
                    Else
                        Dim copy As Integer
                        copy = grdRight.Rows(array_0 - 1).Cells(2).Value
                        For array_2 As Integer = 0 To copy - 1
                            Dim temp As Double
                            temp = CDbl(grdRight.Rows(array_0 - 1).Cells(1).Value) / 304.8
                            AxesOrder.RightValue.Add(CDbl(AxesOrder.RightValue(array_1 - 1)) + temp)
                            array_1 = array_1 + 1
                        Next
                    End If
                Next
            End If
        Else
            '轴号有问题
            MsgBox("轴号有问题")
        End If

    End Sub


End Class
