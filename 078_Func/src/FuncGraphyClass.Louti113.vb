' Draws a parameter diagram for a two-flight corner staircase onto the class's shared Graphics
' object g and lays editable TextBoxes over it in the given panel. The panel is cleared first.
' Drawing then proceeds in order: a plan of both flights at the upper left, a parameter list under
' it, a section of both flights built from GetStep and GetSteptype2 to the right, and finally a
' detail of beams TL1 and TL2 placed below the section. Each TextBox is made by GetTextBox from an
' entry of sizes, positioned through GetTextPt, and appended to textCol at the end in the order it
' was added to the panel.
Imports System.Drawing.Drawing2D
Imports CadLib

Partial Public Class FuncGraphyClass
    '楼梯下踏步过道
    Private Sub louti113(ByVal pnlshow As Windows.Forms.Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Microsoft.VisualBasic.Collection)
        ' One drawing unit is a twentieth of each size argument. For example, Length 400 and Width
        ' 300 give LX = 20 and LY = 15, and every coordinate below is a multiple of these, so the
        ' whole figure scales with the arguments.
        Dim LX As Single = Length / 20
        Dim LY As Single = Width / 20
        ' The origin is the top-left corner of a Length by Width box centred on the class field
        ' CenterPt.
        Dim xBegtest As Single = CenterPt.X - Length / 2
        Dim yBegtest As Single = CenterPt.Y - Width / 2
        Dim iFont As Integer
        ' Emptying the panel here means the closing loop sees only the TextBoxes added by this
        ' call.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()

        Dim ptY1 As New PointF
        Dim ptY2 As New PointF
        Dim pt10 As New PointF
        Dim p_text1 As New PointF
        Dim txtx1 As TextBox = Nothing
        ' This thick green pen draws the beam lines in the closing detail. It and the three fonts
        ' are disposed before returning.
        Dim pQ As New Pen(Color.LawnGreen, 5)
        Dim j As Integer = 0

        ' Font size follows Width: Width 300 gives 300 / 20 - 2 = 13, rounded to Integer on
        ' assignment. Anything below 1 (Width 40 gives 0) is clamped to 1 so each Font gets a
        ' positive size.
        iFont = Width / 20 - 2
        If iFont < 1 Then iFont = 1
        Dim fnt0 As New Font("宋体", iFont)
        Dim fnt1 As New Font("宋体", iFont + 1)
        Dim fnt2 As New Font("宋体", iFont + 2)

        ' Plan in yellow: a horizontal band from x 2.5 to 7.5 LX between y 1 and 3 LX, split by
        ' cross lines from 4.5 to 7.5 LX. A vertical band from x 2.5 to 4.5 LX runs down to 3 LX +
        ' 4 LY with cross lines at LX + 3..7 LY. Vertical positions here use LX, so the plan's
        ' height follows Length.
        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 1, xBegtest + LX * 4.5, yBegtest + LX * 1)
        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 3, xBegtest + LX * 4.5, yBegtest + LX * 3)
        For i As Integer = 3 To 7
            g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 1 + LY * i, xBegtest + LX * 4.5, yBegtest + LX * 1 + LY * i)
        Next
        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 1, xBegtest + LX * 2.5, yBegtest + LX * 3)
        g.DrawLine(Pens.Yellow, xBegtest + LX * 4.5, yBegtest + LX * 1, xBegtest + LX * 4.5, yBegtest + LX * 3)
        For i As Integer = 2 To 5
            g.DrawLine(Pens.Yellow, xBegtest + LX * (2.5 + i), yBegtest + LX * 1, xBegtest + LX * (2.5 + i), yBegtest + LX * 3)
        Next
        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 1, xBegtest + LX * 2.5, yBegtest + LX * 3 + LY * 4) '短边
        g.DrawLine(Pens.Yellow, xBegtest + LX * 4.5, yBegtest + LX * 1, xBegtest + LX * 4.5, yBegtest + LX * 3 + LY * 4) '长边

        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 1, xBegtest + LX * 2.5 + LX * 5, yBegtest + LX * 1) '短边
        g.DrawLine(Pens.Yellow, xBegtest + LX * 2.5, yBegtest + LX * 3, xBegtest + LX * 2.5 + LX * 5, yBegtest + LX * 3)  '长边

        ' Red arrows mark the two flights. Each shaft ends in one short slash whose offsets of 5
        ' and 10 are fixed pixels, so the heads do not scale with LX and LY.
        g.DrawLine(Pens.Red, xBegtest + LX * 3.5, yBegtest + LX * 3, xBegtest + LX * 3.5, yBegtest + LX * 3 + LY * 4) '短边
        g.DrawLine(Pens.Red, xBegtest + LX * 3.5, yBegtest + LX * 3, xBegtest + LX * 3.5 + 5, yBegtest + LX * 3 + 10) '短斜线

        g.DrawLine(Pens.Red, xBegtest + LX * 4.5, yBegtest + LX * 2, xBegtest + LX * 2.5 + LX * 4, yBegtest + LX * 2) '短边
        g.DrawLine(Pens.Red, xBegtest + LX * 2.5 + LX * 4, yBegtest + LX * 2, xBegtest + LX * 2.5 + LX * 4 - 10, yBegtest + LX * 2 + 10) '短斜线

        ' Beam TL1 is a 3 LX by LY rectangle starting half an LX left of the vertical band's
        ' bottom corner. Its label sits 2 LX right of the rectangle's corner.
        pt10 = New PointF(xBegtest + LX * 2, yBegtest + LX * 3 + LY * 4) '长边
        p_text1 = New PointF(xBegtest + LX * 5, yBegtest + LX * 3 + LY * 4)
        g.DrawRectangle(Pens.LightBlue, pt10.X, pt10.Y, LX * 3, LY)
        p_text1 = GetTextPt(pt10, p_text1)
        g.DrawString("TL1", fnt0, Brushes.LightBlue, pt10.X + LX * 2, pt10.Y)

        ' Beam TL2 is a 0.5 LX by 3 LX rectangle at the right end of the horizontal band. Its
        ' label, like the landing label below, uses the class field font rather than the local
        ' fonts.
        pt10 = New PointF(xBegtest + LX * 2.5 + LX * 5, yBegtest + LX * 0.5) '长边
        p_text1 = New PointF(xBegtest + LX * 3 + LX * 5, yBegtest + LX * 0.5)
        g.DrawRectangle(Pens.LightBlue, pt10.X, pt10.Y, LX * 0.5, LX * 3)
        p_text1 = GetTextPt(pt10, p_text1)
        g.DrawString("TL2", font, Brushes.LightBlue, pt10.X, pt10.Y + LY * 2)

        ptY1 = New PointF(xBegtest + LX * 2, yBegtest + LY * 1.5) '长边
        ptY2 = New PointF(xBegtest + LX * 7.5, yBegtest + LY * 1.5)
        p_text1 = GetTextPt(ptY1, ptY2)
        g.DrawString("休息平台", font, Brushes.LightBlue, ptY1.X + LX * 0.5, ptY1.Y)


        ' Horizontal dimension chain at y = 3 LX + 6 LY. The first span covers the vertical band
        ' with sizes(0), the second continues to 7.5 LX with sizes(1). DrawBZLine gets False on
        ' horizontal dimension lines and True on vertical ones throughout.
        ptY1 = New PointF(xBegtest + LX * 2.5, yBegtest + LX * 3 + LY * 6) '长边
        ptY2 = New PointF(xBegtest + LX * 4.5, yBegtest + LX * 3 + LY * 6)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, False)
        DrawBZLine(ptY2, False)
        j = 0
        ' Every size box follows these steps: GetTextBox receives j + 1 and sizes(j), GetTextPt
        ' turns the dimension line's ends into a location, and the PointF is converted to Integer
        ' for Point. Indices 0 through 23 are each read once, so sizes needs at least 24 entries.
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ptY1 = New PointF(xBegtest + LX * 4.5, yBegtest + LX * 3 + LY * 6) '长边
        ptY2 = New PointF(xBegtest + LX * 2.5 + LX * 5, yBegtest + LX * 3 + LY * 6)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, False)
        DrawBZLine(ptY2, False)
        j = 1
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' Two vertical dimensions at x = 7 LX measure 0.5 to 1 LX and 3 to 3.5 LX. They are filled
        ' from sizes(3) and then sizes(2), so panel order differs from index order here.
        ptY1 = New PointF(xBegtest + LX * 7, yBegtest + LX * 0.5) '长边
        ptY2 = New PointF(xBegtest + LX * 7, yBegtest + LX * 1)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 3
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ptY1 = New PointF(xBegtest + LX * 7, yBegtest + LX * 3) '长边
        ptY2 = New PointF(xBegtest + LX * 7, yBegtest + LX * 3.5)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 2
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)


        ' Left-hand vertical chain at x = LX: from 1 to 3 LX with sizes(4), then from 3 LX down to
        ' the band's end at 3 LX + 4 LY with sizes(5).
        ptY1 = New PointF(xBegtest + LX * 1, yBegtest + LX * 1) '短边
        ptY2 = New PointF(xBegtest + LX * 1, yBegtest + LX * 3)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 4
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ptY1 = New PointF(xBegtest + LX * 1, yBegtest + LX * 3) '短边
        ptY2 = New PointF(xBegtest + LX * 1, yBegtest + LX * 3 + LY * 4)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 5
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' The title and the parameter rows sit at fixed LY multiples under the plan. Each row's
        ' box is placed 5 LX right of its label's start.
        g.DrawString("转角双跑楼梯(内侧靠墙)", fnt2, Brushes.White, xBegtest, yBegtest - LY * 4)
        g.DrawString("梯段阶数n1=", fnt1, Brushes.White, xBegtest, yBegtest + LY * 14)
        ptY1 = New PointF(xBegtest + LX * 5, yBegtest + LY * 14)
        ' Passing the same point as both ends anchors the box to that single point instead of a
        ' segment.
        ptY2 = ptY1
        ' Indices 15 to 19 hold the two flight step counts, railing height, handrail edge distance
        ' and skirting height, in label order.
        j = 15
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        g.DrawString("梯段阶数n2=", fnt1, Brushes.White, xBegtest, yBegtest + LY * 15.5)
        ptY1 = New PointF(xBegtest + LX * 5, yBegtest + LY * 15.5)
        ptY2 = ptY1
        j = 16
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        g.DrawString("栏杆高度=", fnt1, Brushes.White, xBegtest, yBegtest + LY * 17)
        ptY1 = New PointF(xBegtest + LX * 5, yBegtest + LY * 17.0)
        ptY2 = ptY1
        j = 17
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        g.DrawString("扶手距边=", fnt1, Brushes.White, xBegtest, yBegtest + LY * 18.5)
        ptY1 = New PointF(xBegtest + LX * 5, yBegtest + LY * 18.5)
        ptY2 = ptY1
        j = 18
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        g.DrawString("踢脚高度=", fnt1, Brushes.White, xBegtest, yBegtest + LY * 20)
        ptY1 = New PointF(xBegtest + LX * 5, yBegtest + LY * 20)
        ptY2 = ptY1
        j = 19
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ''下方函数绘制
        Dim LL As PointF = New PointF(xBegtest + LX * 16, yBegtest + LY * 3)
        Dim ptU() As PointF = Nothing
        ' First flight section: LL lies 16 LX right of and 3 LY below the origin, and GetStep
        ' fills ptU with the stepped outline. The code below reads ptU(0), (2), (3), (5), the last
        ' point and the one two before it, so the outline must hold at least six points.
        GetStep(LL, LX, LY, ptU, 10) '组合线段
        g.DrawLines(Pens.Yellow, ptU)
        ' A brown block 2 LX wide rises 3 LY from ptU(0). It has a line every LY, and its top line
        ' overhangs by one LX on each side.
        ptY1 = New PointF(ptU(0).X, ptU(0).Y) '长边
        ptY2 = New PointF(ptY1.X + LX * 2, ptY1.Y)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        For i As Integer = 1 To 3
            g.DrawLine(Pens.Brown, ptY1.X, ptY1.Y - LY * i, ptY2.X, ptY1.Y - LY * i)
        Next
        g.DrawLine(Pens.Brown, ptY1.X, ptY1.Y, ptY1.X, ptY1.Y - LY * 3) '长边
        g.DrawLine(Pens.Brown, ptY2.X, ptY1.Y, ptY2.X, ptY1.Y - LY * 3) '长边
        g.DrawLine(Pens.Brown, ptY1.X - LX, ptY1.Y - LY * 3, ptY2.X + LX, ptY1.Y - LY * 3)

        ' This yellow polyline goes down LY and left 2 LX from the block's right base. It then
        ' jumps to one LY under the point two before ptU's end, drops another LY, steps left LX,
        ' and ends at ptU's last point.
        Dim ptA1 As PointF = New PointF(ptY2.X, ptY2.Y)
        Dim ptA2 As PointF = New PointF(ptY2.X, ptY2.Y + LY)
        Dim ptA3 As PointF = New PointF(ptA2.X - LX * 2, ptA2.Y)

        Dim ptB1 As PointF = New PointF(ptU(UBound(ptU) - 2).X, ptU(UBound(ptU) - 2).Y + LY)
        Dim ptB2 As PointF = New PointF(ptB1.X, ptB1.Y + LY)
        Dim ptB3 As PointF = New PointF(ptB2.X - LX, ptB2.Y)
        Dim ptB4 As PointF = New PointF(ptU(UBound(ptU)).X, ptU(UBound(ptU)).Y)
        Dim ptLine() As PointF = {ptA1, ptA2, ptA3, ptB1, ptB2, ptB3, ptB4}
        g.DrawLines(Pens.Yellow, ptLine)

        ' Vertical dimension one LX right of ptU(0), spanning one LY downward, filled from
        ' sizes(10).
        ptY1 = New PointF(ptU(0).X + LX, ptU(0).Y) '长边
        ptY2 = New PointF(ptU(0).X + LX, ptU(0).Y + LY)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 10
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' Vertical dimension one LX left of ptU's last point, spanning the LY above it, filled
        ' from sizes(6).
        ptY1 = New PointF(ptU(UBound(ptU)).X - LX, ptU(UBound(ptU)).Y - LY) '长边
        ptY2 = New PointF(ptU(UBound(ptU)).X - LX, ptU(UBound(ptU)).Y)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 6
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)


        ' These overall height dimensions are text-only and get no TextBox. n2*h2 spans from 2 LY
        ' below to 3 LY above ptU(0), 11 LX to its right. n1*h1 spans from ptU(0) to the last
        ' point's height, 3 LX to its right.
        ptY1 = New PointF(ptU(0).X + LX * 11, ptU(0).Y + LY * 2) '短边
        ptY2 = New PointF(ptU(0).X + LX * 11, ptU(0).Y - LY * 3)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True) : DrawBZLine(ptY2, True)
        p_text1 = GetTextPt(ptY1, ptY2)
        g.DrawString("n2*h2", fnt0, Brushes.Red, p_text1.X, p_text1.Y)

        ptY1 = New PointF(ptU(0).X + LX * 3, ptU(0).Y) '长边
        ptY2 = New PointF(ptU(0).X + LX * 3, ptU(UBound(ptU)).Y)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True) : DrawBZLine(ptY2, True)
        p_text1 = GetTextPt(ptY1, ptY2)
        g.DrawString("n1*h1", fnt0, Brushes.Red, p_text1.X, p_text1.Y)

        ' Second flight section: it starts 5 LX right of and 3 LY above ptU(0), and GetSteptype2
        ' fills ptU3. Its brown block hangs downward from the last point rather than rising, and
        ' indices 0, 2, 3, 5 and the last are read.
        Dim LL1 As PointF = New PointF(ptU(0).X + LX * 5, ptU(0).Y - LY * 3)
        Dim ptU3() As PointF = Nothing
        GetSteptype2(LL1, LX, LY, ptU3, 10) '组合线段
        g.DrawLines(Pens.Yellow, ptU3)
        ptY1 = New PointF(ptU3(UBound(ptU3)).X, ptU3(UBound(ptU3)).Y) '长边
        ptY2 = New PointF(ptY1.X + LX * 2, ptY1.Y)
        For i As Integer = 0 To 3
            g.DrawLine(Pens.Brown, ptY1.X, ptY1.Y + LY * i, ptY2.X, ptY1.Y + LY * i)
        Next
        g.DrawLine(Pens.Brown, ptY1.X, ptY1.Y, ptY1.X, ptY1.Y + LY * 3) '长边
        g.DrawLine(Pens.Brown, ptY2.X, ptY1.Y, ptY2.X, ptY1.Y + LY * 3) '长边
        g.DrawLine(Pens.Brown, ptY1.X - LX, ptY1.Y + LY * 3, ptY2.X + LX, ptY1.Y + LY * 3)

        ' The closing outline drops 3 LY from ptU3(0), goes right LX, rises LY, and ends one LY
        ' under ptU3's last point.
        ptA1 = New PointF(ptU3(0).X, ptU3(0).Y)
        ptA2 = New PointF(ptA1.X, ptA1.Y)
        ptA3 = New PointF(ptA2.X, ptA2.Y + LY * 3)
        Dim ptA4 As PointF = New PointF(ptA3.X + LX, ptA3.Y)
        Dim ptA5 As PointF = New PointF(ptA4.X, ptA4.Y - LY)


        ptB1 = New PointF(ptU3(UBound(ptU3)).X, ptU3(UBound(ptU3)).Y + LY)

        ptLine = {ptA1, ptA2, ptA3, ptA4, ptA5, ptB1}
        g.DrawLines(Pens.Yellow, ptLine)

        ' pt14 shares LL's X and lies one LY under ptU's last point. The (n1-1)*b1 dimension and
        ' the beam detail are placed from it.
        Dim pt14 As New PointF(LL.X, ptU(UBound(ptU)).Y + LY)

        ' Vertical dimension one LX left of ptU3(0), spanning one LY downward, filled from
        ' sizes(14).
        ptY1 = New PointF(ptU3(0).X - LX, ptU3(0).Y) '长边
        ptY2 = New PointF(ptU3(0).X - LX, ptU3(0).Y + LY)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 14
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' The GetExtendPt calls at 315 with +10 and -10 give the ends of a white tick through
        ' ptU(2). The call at 45 with 20 gives the end of a leader, and the sizes(9) box is
        ' anchored there.
        Dim pt20 As PointF = ptU(2)
        Dim pt100 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt20.X, pt20.Y), 315, 10)
        Dim pt101 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt20.X, pt20.Y), 315, -10)
        g.DrawLine(Pens.White, CSng(pt100.X), CSng(pt100.Y), CSng(pt101.X), CSng(pt101.Y))
        Dim pt102 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt20.X, pt20.Y), 45, 20)
        g.DrawLine(Pens.White, pt20.X, pt20.Y, CSng(pt102.X), CSng(pt102.Y))
        j = 9
        txtx1 = GetTextBox(j + 1, sizes(j))
        ptY1 = New PointF(CSng(pt102.X), CSng(pt102.Y))
        ptY2 = ptY1
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)


        ' This mirrors the previous mark at ptU3(2), using 225 and 135, for sizes(13).
        Dim pt30 As PointF = ptU3(2)
        Dim pt200 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt30.X, pt30.Y), 225, 10)
        Dim pt201 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt30.X, pt30.Y), 225, -10)
        g.DrawLine(Pens.White, CSng(pt200.X), CSng(pt200.Y), CSng(pt201.X), CSng(pt201.Y))
        Dim pt202 As PointDouble = ComponentMath.GetExtendPt(New PointDouble(pt30.X, pt30.Y), 135, 20)
        g.DrawLine(Pens.White, pt30.X, pt30.Y, CSng(pt202.X), CSng(pt202.Y))
        j = 13
        txtx1 = GetTextBox(j + 1, sizes(j))
        ptY1 = New PointF(CSng(pt202.X), CSng(pt202.Y))
        ptY2 = ptY1
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)


        ' Tread width b2 is a one-LX span one LY above ptU3(3), with a DrawBZLine mark only at its
        ' start and the box for sizes(11).
        ptB4 = ptU3(3)
        ptY1 = New PointF(ptB4.X, ptB4.Y - LY) '长边
        ptY2 = New PointF(ptB4.X + LX, ptB4.Y - LY)
        g.DrawLine(Pens.White, ptY1, ptY2)
        DrawBZLine(ptY1, False)
        g.DrawString("b2=", fnt0, Brushes.White, ptB4.X - LX * 1.5, ptB4.Y - LY * 2)
        j = 11
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' Tread width b1 uses the same layout at ptU(3), with the box for sizes(7).
        ptB4 = ptU(3)
        ptY1 = New PointF(ptB4.X, ptB4.Y - LY) '长边
        ptY2 = New PointF(ptB4.X + LX, ptB4.Y - LY)
        g.DrawLine(Pens.White, ptY1, ptY2)
        DrawBZLine(ptY1, False)
        g.DrawString("b1=", fnt0, Brushes.White, ptB4.X - LX * 1.5, ptB4.Y - LY * 2)
        j = 7
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' Riser height h2 runs one LY up from ptU3(5), is marked only at its top end, and gets
        ' sizes(12).
        ptA4 = ptU3(5)
        ptY1 = New PointF(ptA4.X, ptA4.Y) '长边
        ptY2 = New PointF(ptA4.X, ptA4.Y - LY)
        g.DrawLine(Pens.White, ptY1, ptY2)
        DrawBZLine(ptY2, True)
        g.DrawString("h2=", fnt0, Brushes.White, ptA4.X - LX * 1.5, ptA4.Y - LY)
        j = 12
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' Riser height h1 uses the same layout at ptU(5), with sizes(8).
        ptA4 = ptU(5)
        ptY1 = New PointF(ptA4.X, ptA4.Y) '长边
        ptY2 = New PointF(ptA4.X, ptA4.Y - LY)
        g.DrawLine(Pens.White, ptY1, ptY2)
        DrawBZLine(ptY2, True)
        g.DrawString("h1=", fnt0, Brushes.White, ptA4.X - LX * 1.5, ptA4.Y - LY)
        j = 8
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ' These text-only horizontal dimensions have their labels shifted one LX left of
        ' GetTextPt's result. (n1-1)*b1 runs 2 LY under pt14 from ptU's third-last X to ptU(0).
        ' (n2-1)*b2 runs 3 LY above ptU3(0), from one LX right of it to ptU3's last X.
        ptA1 = New PointF(ptU(UBound(ptU) - 2).X, pt14.Y + LY * 2)
        ptA2 = New PointF(ptU(0).X, pt14.Y + LY * 2)
        g.DrawLine(Pens.White, ptA1.X, ptA1.Y, ptA2.X, ptA2.Y)
        DrawBZLine(ptA1, False)
        DrawBZLine(ptA2, False)
        p_text1 = GetTextPt(ptA1, ptA2)
        g.DrawString("(n1-1)*b1", fnt0, Brushes.Red, p_text1.X - LX, p_text1.Y)

        ptA1 = New PointF(ptU3(0).X + LX, ptU3(0).Y - LY * 3)
        ptA2 = New PointF(ptU3(UBound(ptU3)).X, ptA1.Y)
        g.DrawLine(Pens.White, ptA1.X, ptA1.Y, ptA2.X, ptA2.Y)
        DrawBZLine(ptA1, False)
        DrawBZLine(ptA2, False)
        p_text1 = GetTextPt(ptA1, ptA2)
        g.DrawString("(n2-1)*b2", fnt0, Brushes.Red, p_text1.X - LX, p_text1.Y)

        LY = Width / 20
        LX = Length / 20
        iFont = Width / 20 - 2
        If iFont < 1 Then iFont = 1
        ' The beam detail origin lies 3 LX left of and 7 LY below pt14. The recomputed LX and LY
        ' equal their earlier values because both arguments are unchanged.
        xBegtest = pt14.X - LX * 3
        yBegtest = pt14.Y + LY * 7
        Dim pt1 As New PointF(xBegtest, yBegtest)
        ' TL1 section: a 2 LX by 3 LY rectangle. Its width dimension lies one LY below it
        ' (sizes(20)), its height dimension half an LX to its right (sizes(21)), and a thick green
        ' line is drawn 5 LY down above the TL1 label.
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, LX * 2, LY * 3)
        ptY1 = New PointF(pt1.X, pt1.Y + LY * 4) '短边
        ptY2 = New PointF(pt1.X + LX * 2, pt1.Y + LY * 4)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, False)
        DrawBZLine(ptY2, False)
        j = 20
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ptY1 = New PointF(pt1.X + LX * 2.5, pt1.Y) '短边
        ptY2 = New PointF(pt1.X + LX * 2.5, pt1.Y + LY * 3)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 21
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)
        g.DrawLine(pQ, pt1.X, pt1.Y + LY * 5, pt1.X + LX * 2, pt1.Y + LY * 5)
        pt10 = GetTextPt(New PointF(pt1.X, pt1.Y + LY * 5), New PointF(pt1.X + LX * 2, pt1.Y + LY * 5))
        g.DrawString("TL1", fnt0, Brushes.LightBlue, pt10.X - LX * 0.5, pt10.Y)

        ' The TL2 section repeats the TL1 layout 3.5 LX further right, using sizes(22) and
        ' sizes(23).
        pt1 = New PointF(xBegtest + LX * 3.5, yBegtest)
        g.DrawRectangle(Pens.LightBlue, pt1.X, pt1.Y, LX * 2, LY * 3)
        ptY1 = New PointF(pt1.X, pt1.Y + LY * 4) '短边
        ptY2 = New PointF(pt1.X + LX * 2, pt1.Y + LY * 4)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, False)
        DrawBZLine(ptY2, False)
        j = 22
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)

        ptY1 = New PointF(pt1.X + LX * 2.5, pt1.Y) '短边
        ptY2 = New PointF(pt1.X + LX * 2.5, pt1.Y + LY * 3)
        g.DrawLine(Pens.White, ptY1.X, ptY1.Y, ptY2.X, ptY2.Y)
        DrawBZLine(ptY1, True)
        DrawBZLine(ptY2, True)
        j = 23
        txtx1 = GetTextBox(j + 1, sizes(j))
        p_text1 = GetTextPt(ptY1, ptY2)
        txtx1.Location = New Point(p_text1.X, p_text1.Y)
        pnlshow.Controls.Add(txtx1)
        g.DrawLine(pQ, pt1.X, pt1.Y + LY * 5, pt1.X + LX * 2, pt1.Y + LY * 5)
        pt10 = GetTextPt(New PointF(pt1.X, pt1.Y + LY * 5), New PointF(pt1.X + LX * 2, pt1.Y + LY * 5))
        g.DrawString("TL2", fnt0, Brushes.LightBlue, pt10.X - LX * 0.5, pt10.Y)
        ' Every panel control is cast to TextBox and appended to textCol in add order, which by
        ' sizes index is 0, 1, 3, 2, 4, 5, 15-19, 10, 6, 14, 9, 13, 11, 7, 12, 8, 20-23. The cast
        ' holds because the panel was cleared at the start, and existing textCol entries stay in
        ' front.
        If pnlshow.Controls.Count > 0 Then
            For j = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls.Item(j), TextBox))
            Next
        End If
        ' Only the objects created here are disposed; the class field font stays alive.
        pQ.Dispose()
        fnt0.Dispose()
        fnt1.Dispose()
        fnt2.Dispose()
    End Sub
End Class
