' Draws a dimensioned schematic titled as a corner rectangular bay window with a right side plate,
' and places ten editable dimension boxes on a panel. The drawing's top-left corner is CenterPt
' less half of Length and half of Width, and every coordinate is a fixed fraction of Length or
' Width from that corner. The text boxes are built first, then the outline, the angle arc and the
' labels, then white dimension ticks offset by c. sizes(0), sizes(2) and sizes(4) each switch
' between two variants of the window bands or of the dimension marks. Each created box is also
' appended to the caller's textCol.
Partial Public Class FuncGraphyClass

    Private Sub zhuanjiaoyouce(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, _
                          ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim t As Integer
        ' b and c are set before anything else because the text positions and every tick below use
        ' c, which is a tenth of a.
        b = a / 5
        c = b / 2
        ' Example: CenterPt (400, 300) with Length 320 and Width 320 gives sx = 240 and sy = 140,
        ' so box 2 lands at x = 240 + 126 - 13 = 353.
        Dim sx As Single = CenterPt.X - Length / 2
        Dim sy As Single = CenterPt.Y - Width / 2

        'TextBox设置
        ClearPanelBoxes(pnlshow)
        ' The panel is emptied before the ten boxes are added, so redrawing does not stack
        ' controls; textCol is only appended to here, so it keeps earlier boxes unless the caller
        ' clears it.
        pnlshow.Controls.Clear()
        Dim p As Point
        ' sizes must hold at least ten entries, because sizes(0) through sizes(9) are read here.
        For i As Integer = 1 To 10
            Dim ntxt As New TextBox
            ' The boxes are named "1" to "10" after their loop index, which is the only link from
            ' a box back to its sizes slot.
            ntxt.Name = i
            ntxt.Font = font
            ntxt.Text = sizes(i - 1) '标注
            ' The width allows six pixels per character plus one spare, so "1500" gives a 30 pixel
            ' box.
            ntxt.Width = (ntxt.Text.Length + 1) * 6
            ntxt.BackColor = Color.Black
            ntxt.BorderStyle = BorderStyle.None
            ntxt.ForeColor = Color.LawnGreen
            ' Each case puts its box beside the dimension line it labels; the Single and Double
            ' results are rounded to whole pixels when the Point is built.
            Select Case i
                Case 1
                    p = New Point(sx - c / 2 - 30, sy + Width * 25 / 32 - 7) '隐藏边脸
                Case 2
                    p = New Point(sx + Length * 63 / 160 - 13, sy + Width / 2 + c + 1) '转角角度
                Case 3
                    p = New Point(sx + Length * 33 / 80, sy + Width / 2 + c + 15)   '窗的高度
                Case 4
                    p = New Point(sx + Length * 19 / 40 + c / 2, sy + Width * 5 / 16 - 7)     '窗户与顶面距离
                Case 5
                    p = New Point(sx + Length * 19 / 40 + c / 2, sy + Width * 11 / 64 - 7)  '窗户和顶板相隔
                Case 6
                    p = New Point(sx + Length + c, sy + Width * 31 / 64 - 7)  '窗侧面左
                Case 7
                    p = New Point(sx + Length * 11 / 16 - c - 10, sy + Width * 5 / 32 - 18)
                Case 8
                    p = New Point(sx + Length * 11 / 16 - c - 30, sy + Width * 31 / 64 - 7)
                Case 9
                    p = New Point(sx + Length * 11 / 16 - c - 25, sy + Width * 13 / 16)
                Case 10
                    p = New Point(sx + Length + c, sy + Width * 13 / 16 - 5)
            End Select
            ntxt.Location = p
            pnlshow.Controls.Add(ntxt)
            textCol.Add(ntxt)
        Next
        '基本矩形框
        g.DrawLine(Pens.DarkGray, sx + CSng(Length / 4), sy + CSng(Width / 2), sx + CSng(Length / 4), sy + CSng(Width * 7 / 8)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length / 4), sy + CSng(Width / 2), sx + CSng(Length / 2), sy + CSng(Width / 2)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 3 / 16), sy + CSng(Width * 11 / 16), sx + CSng(Length * 3 / 16), sy + CSng(Width * 7 / 8)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 3 / 16), sy + CSng(Width * 11 / 16), sx + CSng(Length / 4), sy + CSng(Width * 11 / 16)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 3 / 8), sy + CSng(Width * 13 / 32), sx + CSng(Length / 2), sy + CSng(Width * 13 / 32)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 3 / 8), sy + CSng(Width * 13 / 32), sx + CSng(Length * 3 / 8), sy + CSng(Width / 2)) 'ok
        '角度β
        g.DrawArc(Pens.White, sx + CSng(Length * 3 / 16), sy + CSng(Width / 2 - Length / 16), CSng(Length / 8), CSng(Length / 8), 0, 90)
        '绘制立体边框矩形参数
        DrawRZJPC(sizes(0), sizes(2), sizes(4), sx, sy)
        ' The vertical strip from 15/16 Length to Length is split at Width/8 and Width/4, and its
        ' yellow box covers 3/4 to 7/8 of Width.
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 15 / 16), sy, sx + CSng(Length * 15 / 16), sy + CSng(Width)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length), sy, sx + CSng(Length), sy + CSng(Width)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 15 / 16), sy + CSng(Width / 4), sx + CSng(Length), sy + CSng(Width / 4)) 'ok
        g.DrawLine(Pens.DarkGray, sx + CSng(Length * 15 / 16), sy + CSng(Width / 8), sx + CSng(Length), sy + CSng(Width / 8)) 'ok
        g.DrawRectangle(Pens.Yellow, CInt(sx + Length * 15 / 16), CInt(sy + Width * 3 / 4), CInt(Length / 16), CInt(Width / 8)) 'ok

        '窗1
        If sizes(4) <> 0 Then
            '窗2转角窗的话有右边
            Dim ptg1 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 7 / 32))
            Dim ptg2 As PointF = New PointF(sx + CSng(Length * 11 / 16), sy + CSng(Width * 7 / 32))
            Dim ptg3 As PointF = New PointF(sx + CSng(Length * 11 / 16), sy + CSng(Width * 5 / 32))
            Dim ptg4 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 5 / 32))
            Dim pta() As PointF = {ptg1, ptg2, ptg3, ptg4}
            ' Four points give three segments, leaving the side at 15/16 Length open because the
            ' grey vertical already drawn there closes it.
            g.DrawLines(Pens.Green, pta)
            '窗2
            Dim ptg5 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 3 / 4))
            Dim ptg6 As PointF = New PointF(sx + CSng(Length * 11 / 16), sy + CSng(Width * 3 / 4))
            Dim ptg7 As PointF = New PointF(sx + CSng(Length * 11 / 16), sy + CSng(Width * 13 / 16))
            Dim ptg8 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 13 / 16))
            Dim ptb() As PointF = {ptg5, ptg6, ptg7, ptg8}
            g.DrawLines(Pens.Green, ptb)
            '中间最亮线修复
            g.DrawLine(Pens.Yellow, sx + CSng(Length * 11 / 16), sy + CSng(Width * 7 / 32), sx + CSng(Length * 11 / 16), sy + CSng(Width * 3 / 4)) 'ok
            g.DrawLine(Pens.Yellow, sx + CSng(Length * 47 / 64), sy + CSng(Width * 7 / 32), sx + CSng(Length * 47 / 64), sy + CSng(Width * 3 / 4)) 'ok
            g.DrawLine(Pens.Yellow, sx + CSng(Length * 49 / 64), sy + CSng(Width * 7 / 32), sx + CSng(Length * 49 / 64), sy + CSng(Width * 3 / 4)) 'ok
        Else
            '窗2
            Dim ptg5 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 7 / 32))
            Dim ptg6 As PointF = New PointF(sx + CSng(Length * 47 / 64), sy + CSng(Width * 7 / 32))
            Dim ptg7 As PointF = New PointF(sx + CSng(Length * 47 / 64), sy + CSng(Width * 5 / 32))
            Dim ptg8 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 5 / 32))
            Dim pta() As PointF = {ptg5, ptg6, ptg7, ptg8}
            ' Without sizes(4), the bands start further right at 47/64 Length, and only one yellow
            ' vertical joins them.
            g.DrawLines(Pens.Green, pta)
            '窗1
            Dim ptg1 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 3 / 4))
            Dim ptg2 As PointF = New PointF(sx + CSng(Length * 47 / 64), sy + CSng(Width * 3 / 4))
            Dim ptg3 As PointF = New PointF(sx + CSng(Length * 47 / 64), sy + CSng(Width * 13 / 16))
            Dim ptg4 As PointF = New PointF(sx + CSng(Length * 15 / 16), sy + CSng(Width * 13 / 16))
            Dim ptb() As PointF = {ptg1, ptg2, ptg3, ptg4}
            g.DrawLines(Pens.Green, ptb)
            g.DrawLine(Pens.Yellow, sx + CSng(Length * 47 / 64), sy + CSng(Width * 7 / 32), sx + CSng(Length * 47 / 64), sy + CSng(Width * 3 / 4)) 'ok
        End If
        ' The label size follows the drawing: Length 320 gives 13, and any Length under 36 rounds
        ' down to 1 or 0, which is raised to 1 so the Font gets a positive size.
        t = CInt(Length / 24)
        If t < 1 Then t = 1
        ' Both fonts are disposed at the end of the Using block, once all labels are drawn.
        Using ft As New System.Drawing.Font("宋体", t), ftTitle As New System.Drawing.Font("宋体", t + 1)
            g.DrawString("0<β<180°", ft, Brushes.DarkGray, sx + CSng(Length / 10), sy + CSng(Width * 13 / 32)) '立面的现实字
            g.DrawString("玻璃窗", ft, Brushes.DarkGray, sx + CSng(Length * 3 / 40) + 5, sy + CSng(Width * 19 / 80) + 2) '立面的现实字
            g.DrawString("顶板", ft, Brushes.DarkGray, sx + CSng(Length * 25 / 32), sy + CSng(Width * 2 / 32)) '立面的现实字
            g.DrawString("底板", ft, Brushes.DarkGray, sx + CSng(Length * 25 / 32), sy + CSng(Width * 13 / 16) + 1) '立面的现实字
            g.DrawString("窗", ft, Brushes.DarkGray, sx + CSng(Length * 15 / 16), sy + CSng(Width * 3 / 8)) '立面的现实字
            g.DrawString("洞", ft, Brushes.DarkGray, sx + CSng(Length * 15 / 16), sy + CSng(Width * 5 / 8) - t) '立面的现实字
            ' The title sits up and left of the corner by b + c, which puts it clear of the
            ' outline.
            g.DrawString("转角矩形飘窗（右侧板）", ftTitle, Brushes.GreenYellow, sx - CSng(b + c), sy - CSng(b + c)) '立面的现实字
        End Using
        '窗边缘
        If sizes(2) <> 0 Then
            g.DrawLine(Pens.White, sx + CSng(Length * 3 / 8), sy + CSng(Width / 2 + c), sx + CSng(Length * 19 / 40), sy + CSng(Width / 2 + c))
            g.DrawLine(Pens.White, sx + CSng(Length * 3 / 8), sy + CSng(Width / 2), sx + CSng(Length * 3 / 8), sy + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, sx + CSng(Length * 2 / 5), sy + CSng(Width / 2), sx + CSng(Length * 2 / 5), sy + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width / 2), sx + CSng(Length * 19 / 40), sy + CSng(Width / 2 + 2 * c))
        Else
            g.DrawLine(Pens.White, sx + CSng(Length * 3 / 8), sy + CSng(Width / 2 + c), sx + CSng(Length * 2 / 5), sy + CSng(Width / 2 + c))
            g.DrawLine(Pens.White, sx + CSng(Length * 3 / 8), sy + CSng(Width / 2), sx + CSng(Length * 3 / 8), sy + CSng(Width / 2 + 2 * c))
            g.DrawLine(Pens.White, sx + CSng(Length * 2 / 5), sy + CSng(Width / 2), sx + CSng(Length * 2 / 5), sy + CSng(Width / 2 + 2 * c))
        End If
        ' The vertical dimension at 11/16 Length minus c/2 has ticks at 5/32, 7/32, 3/4 and 13/16
        ' of Width, the same heights as the green band edges.
        g.DrawLine(Pens.White, sx + CSng(Length * 11 / 16 - c / 2), sy + CSng(Width * 5 / 32), sx + CSng(Length * 11 / 16 - c / 2), sy + CSng(Width * 13 / 16)) ' 竖1
        g.DrawLine(Pens.White, sx + CSng(Length * 11 / 16 - c), sy + CSng(Width * 5 / 32), sx + CSng(Length * 11 / 16), sy + CSng(Width * 5 / 32)) ' 横1
        g.DrawLine(Pens.White, sx + CSng(Length * 11 / 16 - c), sy + CSng(Width * 7 / 32), sx + CSng(Length * 11 / 16), sy + CSng(Width * 7 / 32)) '横2
        g.DrawLine(Pens.White, sx + CSng(Length * 11 / 16 - c), sy + CSng(Width * 3 / 4), sx + CSng(Length * 11 / 16), sy + CSng(Width * 3 / 4)) '横3
        g.DrawLine(Pens.White, sx + CSng(Length * 11 / 16 - c), sy + CSng(Width * 13 / 16), sx + CSng(Length * 11 / 16), sy + CSng(Width * 13 / 16)) '横4
        ' The right-hand dimension at Length + c spans Width/4 to 7/8 Width, with ticks at the
        ' strip's divisions, labelled by boxes 6 and 10.
        g.DrawLine(Pens.White, sx + CSng(Length + c), sy + CSng(Width / 4), sx + CSng(Length + c), sy + CSng(Width * 7 / 8))
        g.DrawLine(Pens.White, sx + CSng(Length), sy + CSng(Width / 4), sx + CSng(Length + 2 * c), sy + CSng(Width / 4))
        g.DrawLine(Pens.White, sx + CSng(Length), sy + CSng(Width * 3 / 4), sx + CSng(Length + 2 * c), sy + CSng(Width * 3 / 4))
        g.DrawLine(Pens.White, sx + CSng(Length), sy + CSng(Width * 7 / 8), sx + CSng(Length + 2 * c), sy + CSng(Width * 7 / 8))

        ' Boxes 4 and 5 sit on this line at 5/16 and 11/64 of Width; only a nonzero sizes(4) adds
        ' the upper segment from Width/8, where 11/64 falls.
        If sizes(4) <> 0 Then '左侧板，下侧板
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40 + c / 2), sy + CSng(Width / 8), sx + CSng(Length * 19 / 40 + c / 2), sy + CSng(Width * 13 / 32))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width / 8), sx + CSng(Length * 19 / 40 + c), sy + CSng(Width / 8))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width * 19 / 80), sx + CSng(Length * 19 / 40 + c), sy + CSng(Width * 19 / 80))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width * 13 / 32), sx + CSng(Length * 19 / 40 + c), sy + CSng(Width * 13 / 32))
        Else '下侧板
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40 + c / 2), sy + CSng(Width * 19 / 80), sx + CSng(Length * 19 / 40 + c / 2), sy + CSng(Width * 13 / 32))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width * 19 / 80), sx + CSng(Length * 19 / 40 + c), sy + CSng(Width * 19 / 80))
            g.DrawLine(Pens.White, sx + CSng(Length * 19 / 40), sy + CSng(Width * 13 / 32), sx + CSng(Length * 19 / 40 + c), sy + CSng(Width * 13 / 32))
        End If
        ' The left dimension spans 29/40 to 67/80 of Width, which contains box 1 at 25/32; with
        ' sizes(0) zero, only the lower tick is drawn.
        If sizes(0) <> 0 Then '隐藏边脸
            g.DrawLine(Pens.White, sx - CSng(c / 2), sy + CSng(Width * 67 / 80), sx - CSng(c / 2), sy + CSng(Width * 29 / 40)) '竖1
            g.DrawLine(Pens.White, sx - CSng(c), sy + CSng(Width * 67 / 80), sx, sy + CSng(Width * 67 / 80)) '横1
            g.DrawLine(Pens.White, sx - CSng(c), sy + CSng(Width * 29 / 40), sx, sy + CSng(Width * 29 / 40)) '横2
        Else
            g.DrawLine(Pens.White, sx - CSng(c), sy + CSng(Width * 29 / 40), sx, sy + CSng(Width * 29 / 40)) '横2
        End If
    End Sub
End Class
