' Builds preview drawings of an axis grid on the shared bitmap bmp, which both pnlShow and
' pnlShowArc paint, and wires the form's buttons, check boxes and radio buttons to redraw it.
' GeneralPicAcr handles the arc grid: it reads the radius and rotation text boxes and the grdAngle
' and grdLength grids, scales model lengths to pixels, and draws rings, rays, labels and
' dimensions into bmp. pnlShowArc.Refresh then raises pnlShowArc_Paint, which copies bmp and draws
' white reference axes on top. Load must run first because it creates bmp and AxesOrder; most
' handlers return early while bmp is still Nothing.
Imports ComponentLib.DimensionLib
Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 绘制轴网
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GeneralPicAcr()
        Dim BiasAngle As Single
        Dim Angle As Integer
        Dim format As StringFormat
        Dim tempeddy As Integer
        Dim eddy As Integer
        Dim tempAngle As Single
        Dim LeaderL As Integer
        Dim LeaderH As Integer
        Dim lengthRow As Integer
        Dim lengthCount As Integer
        Dim ArcRotationInverseMatrix As Drawing2D.Matrix
        Dim ghic As Graphics
        Dim MaxLength As Single = 0
        Dim MaxAngle As Single = 0

        ' Radius text that is not numeric or is negative falls back to 5000 model units, so "abc"
        ' or "-3" both give 5000. CInt rounds "3000.4" to 3000, and "0" stays 0.
        If IsNumeric(txtRadius.Text) = False Then
            MaxLength = 5000
        Else
            MaxLength = CInt(txtRadius.Text)
            If MaxLength < 0 Then
                MaxLength = 5000
            End If
        End If
        ' MaxAngle is reused here as the total radial extent in model units: the inner radius plus
        ' the GetMax result for grdLength.
        MaxAngle = MaxLength
        MaxAngle = MaxAngle + GetMax(grdLength)

        Dim AcrMaxLength As Integer = GetMax(grdAngle)
        ' Rate is model units per pixel, chosen so the extent fits in half the panel height less a
        ' 50-pixel margin. With a height of 600 and an extent of 8000, Rate = 8000 / 250 = 32.
        ' MaxAngle then becomes 250 pixels, and AddLength becomes 300 - 250 = 50, the gap kept
        ' outside the outer ring for the angle dimension.
        Rate = MaxAngle / (pnlShowArc.Height / 2 - 50)
        MaxAngle = MaxAngle / Rate
        Dim CenterX As Single = pnlShowArc.Width / 2
        Dim CenterY As Single = pnlShowArc.Height / 2
        Dim Start As Single
        Dim AddLength As Single = pnlShowArc.Height / 2 - MaxAngle
        ghic = Graphics.FromImage(bmp)
        ghic.Clear(Color.Black)
        '如果获取的比例为0则返回（无尺寸可画）
        If (Rate = 0) Then
            ghic.Clear(Color.Black)
            pnlShowArc.Refresh()
            ghic.Dispose()
            Exit Sub
        End If

        ' Everything drawn afterwards goes through this rotation about the panel centre. In GDI+
        ' screen coordinates a negative angle turns counterclockwise.
        ArcRotationInverseMatrix = New Drawing2D.Matrix  '产生一个矩阵，用来保存坐标的成型矩阵
        Angle = 0
        If txtAngleArc.Text Is Nothing Then
            Angle = 0
        End If
        ' Turns the drawing clockwise by AcrMaxLength, so the end of the sweep lands on the
        ' positive X direction. With 90, the rotation is -270, which equals 90 clockwise.
        If RadioX.Checked Then
            ArcRotationInverseMatrix.RotateAt(-(360 - AcrMaxLength), New PointF(CenterX, CenterY))
        ElseIf RadioY.Checked Then
            ' Each branch comes to AcrMaxLength - 90 or AcrMaxLength - 450, which puts the end of
            ' the sweep on screen-up. With 120 the second-to-last branch rotates 30 clockwise,
            ' moving 120 to 90; with 300 the first branch gives -150, moving 300 to 450, which
            ' equals 90.
            If AcrMaxLength > 270 Then
                ArcRotationInverseMatrix.RotateAt(-(90 - (AcrMaxLength - 270)) - 90, New PointF(CenterX, CenterY))
            ElseIf AcrMaxLength > 180 Then
                ArcRotationInverseMatrix.RotateAt(-(90 - (AcrMaxLength - 180)) - 180, New PointF(CenterX, CenterY))
            ElseIf AcrMaxLength > 90 Then
                ArcRotationInverseMatrix.RotateAt(-(90 - (AcrMaxLength - 90)) + 90, New PointF(CenterX, CenterY))
            Else
                ArcRotationInverseMatrix.RotateAt(-(90 - AcrMaxLength), New PointF(CenterX, CenterY))
            End If

        Else
            ' Text that is not numeric gives 0, except for a leading "-" followed by numeric text,
            ' which gives its negation. The grid is then turned counterclockwise by Angle, so 30
            ' turns the whole drawing 30 degrees.
            If IsNumeric(txtAngleArc.Text) = False Then
                If txtAngleArc.Text = "" Then
                    Angle = 0
                ElseIf txtAngleArc.Text.Length >= 2 Then
                    If txtAngleArc.Text.Substring(0, 1) = "-" Then
                        If IsNumeric(txtAngleArc.Text.Substring(1, txtAngleArc.Text.Length - 1)) = False Then
                            Angle = 0
                        Else
                            Angle = -CInt(txtAngleArc.Text.Substring(1, txtAngleArc.Text.Length - 1))
                        End If
                    Else
                        Angle = 0
                    End If
                Else
                    Angle = 0
                End If
            Else
                Angle = CInt(txtAngleArc.Text)
            End If
            ArcRotationInverseMatrix.RotateAt(-1 * Angle, New PointF(CenterX, CenterY))
        End If
        ghic.Transform = ArcRotationInverseMatrix
        ' Clear ignores the transform, so this wipes the whole bitmap whatever the rotation.
        ghic.Clear(Color.Black)
        tempAngle = 0
        format = New StringFormat
        Dim ft As Font
        ' Every grid loop stops at RowCount - 2 and leaves out the final row. With one row or
        ' fewer, only DrawInsertArcLab is drawn.
        If grdAngle.RowCount > 1 Then
            ft = New Font("arial", 10)
            ' eddy is increased before each ring label, so ring labels start at 2; "1" is the
            ' inner radius. LeaderH is the character code of "A" and is also increased before use,
            ' so the ray labels start at "B"; "A" is the 0-degree ray.
            eddy = 1
            LeaderH = 65
            For tempeddy = 0 To grdAngle.RowCount - 2
                ' Cells(1) of each angle row is an angle step and Cells(2) is how many times it
                ' repeats. BiasAngle builds up across all rows, so rows (30,2) and (45,1) put rays
                ' at 30, 60 and 105 degrees.
                For LeaderL = 0 To CInt(grdAngle.Rows(tempeddy).Cells(2).Value) - 1
                    ' Start returns to the inner radius in pixels for each ray, then grows outward
                    ' through the length rows below.
                    Start = MaxLength / Rate
                    BiasAngle = BiasAngle + CSng(grdAngle.Rows(tempeddy).Cells(1).Value)
                    tempAngle = BiasAngle * Math.PI / 180
                    ' The arc runs from 0 degrees counterclockwise to the current ray. Later rays
                    ' redraw the same circle with a longer sweep.
                    ghic.DrawArc(LRpen, CenterX - Start, CenterY - Start, Start * 2, Start * 2, 0, -BiasAngle)
                    If CheckBoxLength.Checked = True Then
                        If RadioStar.Checked = True Then
                            format.LineAlignment = StringAlignment.Near
                            format.Alignment = StringAlignment.Center
                            ' RadioStar puts the inner label below the 0-degree end. Otherwise the
                            ' label sits above the point at AcrMaxLength.
                            ghic.DrawString("1", ft, UDBrush, CenterX + Start, CenterY, format)
                        Else
                            format.LineAlignment = StringAlignment.Far
                            format.Alignment = StringAlignment.Center
                            ghic.DrawString("1", ft, UDBrush, CenterX + (Start * Math.Cos(AcrMaxLength * Math.PI / 180)), CenterY - (Start * Math.Sin(AcrMaxLength * Math.PI / 180)), format)
                        End If
                    End If
                    For lengthRow = 0 To grdLength.RowCount - 2
                        For lengthCount = 0 To CInt(grdLength.Rows(lengthRow).Cells(2).Value) - 1
                            ' Each repeat of a length row moves Start out by Cells(1) / Rate. With
                            ' radius 3000, Rate 32 and row (1500,2), Start goes 93.75, 140.625,
                            ' 187.5.
                            Start = Start + CSng(grdLength.Rows(lengthRow).Cells(1).Value) / Rate
                            ' Draws the 0-degree ray from the inner radius out to the current
                            ' ring. It is redrawn longer on every step.
                            ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate)), CenterY, CenterX + Start, CenterY)
                            If CheckBoxLength.Checked = True Then
                                ' Ring labels are drawn only during the first repeat of the first
                                ' angle row, so each ring is numbered once.
                                If tempeddy = 0 And LeaderL = 0 Then
                                    eddy = eddy + 1
                                    If ArcRadioZx.Checked Then
                                        If RadioStar.Checked = True Then
                                            format.Alignment = StringAlignment.Center
                                            format.LineAlignment = StringAlignment.Near
                                            ghic.DrawString(eddy, ft, UDBrush, CenterX + (Start), CenterY, format)

                                        Else
                                            format.LineAlignment = StringAlignment.Far
                                            format.Alignment = StringAlignment.Center
                                            ghic.DrawString(eddy, ft, UDBrush, CenterX + (Start * Math.Cos(AcrMaxLength * Math.PI / 180)), CenterY - (Start * Math.Sin(AcrMaxLength * Math.PI / 180)), format)

                                        End If
                                    ElseIf RadioStar.Checked = True Then
                                        format.Alignment = StringAlignment.Center
                                        format.LineAlignment = StringAlignment.Near
                                        ' Without ArcRadioZx the ring numbers come out as 0 - 1 +
                                        ' 1 style negatives: eddy 2 gives -1, eddy 3 gives -2, and
                                        ' so on.
                                        ghic.DrawString(-eddy + 1, ft, UDBrush, CenterX + (Start), CenterY, format)
                                    Else
                                        format.Alignment = StringAlignment.Center
                                        format.LineAlignment = StringAlignment.Near
                                        ghic.DrawString(-eddy + 1, ft, UDBrush, CenterX + (Start * Math.Cos(AcrMaxLength * Math.PI / 180)), CenterY - (Start * Math.Sin(AcrMaxLength * Math.PI / 180)), format)
                                    End If
                                End If
                            End If

                            ' Draws the current ring over the current sweep, then the current ray
                            ' from the inner radius to that ring.
                            ghic.DrawArc(LRpen, CenterX - Start, CenterY - Start, Start * 2, Start * 2, 0, -BiasAngle)
                            tempAngle = BiasAngle * Math.PI / 180
                            ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate * Math.Cos(tempAngle))), CSng(CenterY - (MaxLength / Rate * Math.Sin(tempAngle))), CSng(CenterX + (Start * Math.Cos(tempAngle))), CSng(CenterY - (Start * Math.Sin(tempAngle))))
                        Next
                    Next


                    ' After the length loop, Start is the outermost ring radius. "A" marks the
                    ' 0-degree ray there, and each later ray gets "B", "C" and so on. Otherwise it
                    ' gets "-A1", "-A2" and so on, because & binds after the subtraction.
                    If CheckBoxAngle.Checked Then
                        format.LineAlignment = StringAlignment.Far
                        format.Alignment = StringAlignment.Near
                        ghic.DrawString("A", ft, UDBrush, CenterX + Start, CenterY, format)
                        LeaderH += 1
                        format.LineAlignment = StringAlignment.Far
                        If ArcRadioZx.Checked Then
                            ghic.DrawString(Chr(LeaderH), ft, UDBrush, CenterX + (Start * Math.Cos(BiasAngle * Math.PI / 180)), CenterY - (Start * Math.Sin(BiasAngle * Math.PI / 180)), format)
                        Else
                            ghic.DrawString("-A" & LeaderH - 65, ft, UDBrush, CenterX + (Start * Math.Cos(BiasAngle * Math.PI / 180)), CenterY - (Start * Math.Sin(BiasAngle * Math.PI / 180)), format)
                        End If
                    End If
                Next
            Next
            ' Total radial dimension. SumLength is the sum of Cells(1) × Cells(2) over the length
            ' rows, written midway between the inner and outer radius. RadioStar draws it 40
            ' pixels below the 0-degree ray with ticks from +35 to +45; otherwise it runs along
            ' the AcrMaxLength + 10 degree ray with ticks from +5 to +15 degrees.
            If CheckBoxLength.Checked Then
                If RadioStar.Checked = True Then
                    ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate)), CenterY + 40, CenterX + Start, CenterY + 40)
                    format.LineAlignment = StringAlignment.Near
                    format.Alignment = StringAlignment.Center
                    Dim SumLength As Single = 0
                    For SumRow As Integer = 0 To grdLength.RowCount - 2

                        SumLength = SumLength + CSng(grdLength.Rows(SumRow).Cells(1).Value) * CInt(grdLength.Rows(SumRow).Cells(2).Value)
                    Next
                    ghic.DrawString(SumLength, ft, UDBrush, (CenterX + (MaxLength / Rate) + CenterX + Start) / 2, CenterY + 40, format)
                    ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate)), CenterY + 35, CSng(CenterX + (MaxLength / Rate)), CenterY + 45)
                    ghic.DrawLine(UDPen, CenterX + Start, CenterY + 35, CenterX + Start, CenterY + 45)
                Else
                    ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate * Math.Cos((AcrMaxLength + 10) * Math.PI / 180))), CSng(CenterY - (MaxLength / Rate * Math.Sin((AcrMaxLength + 10) * Math.PI / 180))), CSng(CenterX + (Start * Math.Cos((AcrMaxLength + 10) * Math.PI / 180))), CSng(CenterY - (Start * Math.Sin((AcrMaxLength + 10) * Math.PI / 180))))
                    format.LineAlignment = StringAlignment.Near
                    format.Alignment = StringAlignment.Center
                    Dim SumLength As Single = 0
                    For SumRow As Integer = 0 To grdLength.RowCount - 2
                        SumLength = SumLength + CSng(grdLength.Rows(SumRow).Cells(1).Value) * CInt(grdLength.Rows(SumRow).Cells(2).Value)
                    Next
                    ghic.DrawString(SumLength, ft, UDBrush, (CenterX + (MaxLength / Rate * Math.Cos((AcrMaxLength + 10) * Math.PI / 180)) + CenterX + (Start * Math.Cos((AcrMaxLength + 10) * Math.PI / 180))) / 2, (CenterY - (MaxLength / Rate * Math.Sin((AcrMaxLength + 10) * Math.PI / 180)) + CenterY - (Start * Math.Sin((AcrMaxLength + 10) * Math.PI / 180))) / 2, format)
                    ghic.DrawLine(UDPen, CSng(CenterX + (MaxLength / Rate * Math.Cos((AcrMaxLength + 5) * Math.PI / 180))), CSng(CenterY - (MaxLength / Rate * Math.Sin((AcrMaxLength + 5) * Math.PI / 180))), CSng(CenterX + (MaxLength / Rate * Math.Cos((AcrMaxLength + 15) * Math.PI / 180))), CSng(CenterY - (MaxLength / Rate * Math.Sin((AcrMaxLength + 15) * Math.PI / 180))))
                    ghic.DrawLine(UDPen, CSng(CenterX + (Start * Math.Cos((AcrMaxLength + 5) * Math.PI / 180))), CSng(CenterY - (Start * Math.Sin((AcrMaxLength + 5) * Math.PI / 180))), CSng(CenterX + (Start * Math.Cos((AcrMaxLength + 15) * Math.PI / 180))), CSng(CenterY - (Start * Math.Sin((AcrMaxLength + 15) * Math.PI / 180))))
                End If
            End If

            If CheckBoxAngle.Checked = True Then

                ' The angle dimension arc sits AddLength pixels outside the outer ring. Its label,
                ' AcrMaxLength, goes at half the total angle, with ticks at 0 and at the last ray
                ' (tempAngle, in radians).
                Start = Start + AddLength
                ghic.DrawArc(LRpen, CenterX - Start, CenterY - Start, Start * 2, Start * 2, 0, -BiasAngle)
                format.LineAlignment = StringAlignment.Near
                format.Alignment = StringAlignment.Center
                ghic.DrawString(AcrMaxLength, ft, UDBrush, CenterX + (Start * Math.Cos(AcrMaxLength * Math.PI / 180 / 2)), CenterY - (Start * Math.Sin(AcrMaxLength * Math.PI / 180 / 2)), format)
                ghic.DrawLine(LRpen, CenterX + Start - 5, CenterY, CenterX + Start + 5, CenterY)
                ghic.DrawLine(LRpen, CSng(CenterX + ((Start - 5) * Math.Cos(tempAngle))), CSng(CenterY - ((Start - 5) * Math.Sin(tempAngle))), CSng(CenterX + ((Start + 5) * Math.Cos(tempAngle))), CSng(CenterY - ((Start + 5) * Math.Sin(tempAngle))))
            End If
            ft.Dispose()
        End If

        ' ghic still carries the rotation, so DrawInsertArcLab draws in the same rotated frame,
        ' given the centre, the inner radius in pixels and the pixel extent.
        DrawInsertArcLab(ghic, CenterX, CenterY, MaxLength / Rate, MaxAngle)

        ' Refresh repaints pnlShowArc from bmp; ghic is disposed only after all drawing is
        ' finished.
        pnlShowArc.Refresh()
        ghic.Dispose()
    End Sub
    ''' <summary>
    ''' 求取直线轴网最大的值
    ''' </summary>
    ''' <param name="grd1"></param>
    ''' <param name="grd2"></param>
    ''' <param name="MaxValue"></param>
    ''' <remarks></remarks>
    Private Sub GetMax(ByVal grd1 As DataGridView, ByVal grd2 As DataGridView, ByRef MaxValue As Single)
        ' Sums Cells(1) × Cells(2) over the rows of each grid, with CInt rounding each cell.
        ' MaxValue is ByRef and is added to rather than reset, so callers should pass 0. Starting
        ' from 0, grd1 rows (6000,2) give 12000 and grd2 rows (3000,3) give 9000, so MaxValue ends
        ' at 12000.
        Dim i As Integer = 0 'grd1点循环
        Dim j As Integer = 0 'grd2点循环
        For i = 0 To grd1.RowCount - 2
            MaxValue = MaxValue + CInt(grd1.Rows(i).Cells(1).Value) * CInt(grd1.Rows(i).Cells(2).Value)
        Next
        For i = 0 To grd2.RowCount - 2
            j = j + CInt(grd2.Rows(i).Cells(1).Value) * CInt(grd2.Rows(i).Cells(2).Value)
        Next
        If j > MaxValue Then
            MaxValue = j
        End If
    End Sub
    ''' <summary>
    ''' 计算参数，XMax，YMAX为定位轴线长度，（Rate实际长度所于画布的比例），XSpace，YSpace为二者的差值的一半
    ''' </summary>
    ''' <param name="eddy"></param>
    ''' <param name="Angle"></param>
    ''' <remarks></remarks>
    Private Sub CalParam(ByVal eddy As Integer, ByVal Angle As Integer)
        XMax = GetXMax()
        YMax = GetYMax()
        '获取比例
        Rate = GetRate(XMax, YMax)

        ' Converts the line-grid extents to pixels. A zero extent falls back to the panel size
        ' less 100. XSpace and YSpace centre the drawing, and the cosines scale by the offset
        ' angle: Angle 60 gives OffsetRate 0.5, and with YMax 400, OffsetValue 200.
        XMax = XMax / Rate
        YMax = YMax / Rate
        '如没有输入直线偏移为空时将绘制100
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

    Private Sub AxesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grids are initialised before bmp exists. bmp takes pnlShow's size and is also what
        ' pnlShowArc paints.
        Initgrd()
        bmp = New Bitmap(pnlShow.Width, pnlShow.Height)
        Dim ghic As Graphics = Graphics.FromImage(bmp)
        Try
            ghic.Clear(Color.Black)
        Finally
            ghic.Dispose()
            ghic = Nothing
        End Try
        ' AxesOrder gets this form and the starting labels "A" and "1", numbers the four line
        ' grids and both arc grids, and only then is the line preview drawn.
        AxesOrder = New AxesOrderClass
        AxesOrder.Af = Me
        AxesOrder.LRInitValue = "A"
        AxesOrder.UDInitValue = "1"
        AxesOrder.LR_AxesOrder(grdLeft, grdRight)
        AxesOrder.UD_AxesOrder(grdDown, grdUp)
        AxesOrder.AngleAxesOrder(grdAngle)
        AxesOrder.LengthAxesOrder(grdLength)
        GeneralPic()

    End Sub
    'Angle 偏移角度
    Private Sub pnlShow_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlShow.Paint

        If bmp Is Nothing Then Return
        e.Graphics.DrawImageUnscaled(bmp, 0, 0)
    End Sub

    Private Sub pnlShowArc_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlShowArc.Paint
        ' There is no Nothing check here, unlike pnlShow_Paint. The white lines are drawn on
        ' e.Graphics without the rotation, so they stay fixed at X-right and Y-up from the centre.
        e.Graphics.DrawImageUnscaled(bmp, 0, 0)
        Dim tempPen As New Pen(Color.White, 2)
        e.Graphics.DrawLine(tempPen, CSng(pnlShowArc.Width / 2), CSng(pnlShowArc.Height / 2), pnlShowArc.Width - 10, CSng(pnlShowArc.Height / 2))
        e.Graphics.DrawLine(tempPen, CSng(pnlShowArc.Width / 2), CSng(pnlShowArc.Height / 2), CSng(pnlShowArc.Width / 2), 10)
        tempPen.Dispose()
    End Sub


    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClear.Click
        ' The grid to clear is chosen by the selected tab's Name. Any other tab name clears
        ' nothing, but the redraw still runs.
        Dim name As String = TabCtr.SelectedTab.Name
        Select Case name
            Case "TabPageDown"
                grdDown.Rows.Clear()
            Case "TabPageLeft"
                grdLeft.Rows.Clear()
            Case "TabPageUp"
                grdUp.Rows.Clear()
            Case "TabPageRight"
                grdRight.Rows.Clear()
        End Select
        GeneralPic()
    End Sub

    Private Sub BtnClearArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearArc.Click
        Dim name As String = TabCtrArc.SelectedTab.Name
        Select Case name
            Case "TabPageAngle"
                grdAngle.Rows.Clear()
            Case "TabPageLength"
                grdLength.Rows.Clear()
        End Select
        GeneralPicAcr()
    End Sub


    Private Sub CheckBoxDown_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDown.CheckedChanged
        ' CheckedChanged can be raised before Load creates bmp. These handlers return early so
        ' they never draw into a missing bitmap.
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPic()
    End Sub

    Private Sub CheckboxLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckboxLeft.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPic()
    End Sub

    Private Sub CheckBoxRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRight.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPic()
    End Sub

    Private Sub CheckBoxUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxUp.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPic()
    End Sub

    Private Sub CheckBoxLength_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLength.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    Private Sub CheckBoxAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAngle.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    Private Sub RadioAcr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioAcr.CheckedChanged
        ' Arc mode shows page 1 of TabControl1 and redraws the arc preview; otherwise page 0 and
        ' the line preview.
        If RadioAcr.Checked = True Then
            TabControl1.SelectTab(1)
            GeneralPicAcr()
        Else
            TabControl1.SelectTab(0)
            GeneralPic()
        End If
    End Sub

    Private Sub RadioZX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioZX.CheckedChanged
        If bmp Is Nothing Then Exit Sub
        ' The line grids are renumbered before the redraw so the new labels appear at once.
        AxesOrder.UD_AxesOrder(grdDown, grdUp)
        AxesOrder.LR_AxesOrder(grdLeft, grdRight)
        GeneralPic()
    End Sub

    Private Sub ArcRadioZx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcRadioZx.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        AxesOrder.AngleAxesOrder(grdAngle)
        AxesOrder.LengthAxesOrder(grdLength)
        GeneralPicAcr()
    End Sub

    Private Sub ArcAutoOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcAutoOrder.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        ' Renumbers the arc grids only when the box is turned on. No redraw happens here.
        If ArcAutoOrder.Checked = True Then
            AxesOrder.AngleAxesOrder(grdAngle)
            AxesOrder.LengthAxesOrder(grdLength)
        End If

    End Sub

    Private Sub LineAutoOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineAutoOrder.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        If LineAutoOrder.Checked = True Then
            ' Tab pages 0 and 2 form the pair for the down/up grids, and 1 and 3 for the
            ' left/right grids. Tag becomes 1 on both pages of the pair when the box is on, after
            ' renumbering, and 0 when it is off.
            If TabCtr.SelectedIndex = 0 Or TabCtr.SelectedIndex = 2 Then
                AxesOrder.UD_AxesOrder(grdDown, grdUp)
                TabCtr.TabPages(0).Tag = 1
                TabCtr.TabPages(2).Tag = 1
            Else
                AxesOrder.LR_AxesOrder(grdLeft, grdRight)
                TabCtr.TabPages(1).Tag = 1
                TabCtr.TabPages(3).Tag = 1
            End If
        Else
            If TabCtr.SelectedIndex = 0 Or TabCtr.SelectedIndex = 2 Then
                TabCtr.TabPages(0).Tag = 0
                TabCtr.TabPages(2).Tag = 0
            Else
                TabCtr.TabPages(1).Tag = 0
                TabCtr.TabPages(3).Tag = 0
            End If
        End If
    End Sub

    Private Sub RadioStar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStar.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    Private Sub RadioX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioX.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    Private Sub RadioY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioY.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    Private Sub RadioAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioAngle.CheckedChanged
        If bmp Is Nothing Then
            Exit Sub
        End If
        GeneralPicAcr()
    End Sub

    ''' <summary>
    ''' 退出按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 添加子轴网按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnChildAxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChildAxe.Click
        Dim CAF As ChildAxesForm = New ChildAxesForm
        CAF.ReAf = Me
        If CAF.ShowDialog = DialogResult.OK Then
            ' After the child dialog returns OK, bmp is rebuilt and disposed first, and a fresh
            ' AxesOrder is set up from the fourth cell of the first down and left rows.
            If bmp IsNot Nothing Then bmp.Dispose()
            bmp = New Bitmap(pnlShow.Width, pnlShow.Height)
            Dim ghic As Graphics = Graphics.FromImage(bmp)
            Try
                ghic.Clear(Color.Black)
            Finally
                ghic.Dispose()
                ghic = Nothing
            End Try
            AxesOrder = New AxesOrderClass
            GetPreValue(grdDown.Rows(0).Cells(3).Value, AxesOrder.UDPreValue, AxesOrder.UDInitValue)
            GetPreValue(grdLeft.Rows(0).Cells(3).Value, AxesOrder.LRPreValue, AxesOrder.LRInitValue)
            ' Unchecking these raises their CheckedChanged handlers. With the boxes off, those
            ' handlers only reset tab tags, so the UnOrder calls below are not renumbered again.
            LineAutoOrder.Checked = False
            ArcAutoOrder.Checked = False
            AxesOrder.Af = Me
            AxesOrder.UnOrderLR(grdLeft, grdRight)
            AxesOrder.UnOrderUD(grdDown, grdUp)
            AxesOrder.UnOrderAngle(grdAngle)
            AxesOrder.UnOrderLength(grdLength)
            ' Only line mode resets all four tab tags, after its redraw.
            If RadioLine.Checked Then
                GeneralPic()
                TabCtr.TabPages(0).Tag = 0
                TabCtr.TabPages(1).Tag = 0
                TabCtr.TabPages(2).Tag = 0
                TabCtr.TabPages(3).Tag = 0
            Else
                GeneralPicAcr()
            End If
        End If


    End Sub

    ''' <summary>
    ''' 打开文件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFileDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' 保存文件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sfg As New SaveFileDialog
        sfg.Filter = "轴网文件(*.axis)|*.axis"
        sfg.ShowDialog()
    End Sub


    Private Sub ArcBtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcBtnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' IsOK decides whether the form may close. Setting DialogResult ends a modal ShowDialog
        ' with OK.
        If IsOK = True Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            MsgBox("轴号有问题")
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If IsOK = True Then
            ' The arc OK also needs numeric radius and rotation text; otherwise it returns without
            ' any message.
            If IsNumeric(txtRadius.Text) = False Then
                Exit Sub
            End If
            If IsNumeric(txtAngleArc.Text) = False Then
                Exit Sub
            End If
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            MsgBox("轴号有问题")
        End If
    End Sub
End Class
