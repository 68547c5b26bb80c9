' Draws a dimensioned diagram of a corner two-flight stair onto a panel: a plan view on the left,
' two step profiles in section on the right, and two landing sections below them, each with value
' boxes placed at its dimensions. Every coordinate is an offset from the top-left corner of a
' Length by Width area centred on CenterPt, measured in twentieths of Length horizontally and of
' Width vertically. Entry i of sizes is shown in the box created with i+1, and indices 0 to 24 are
' all read, so sizes must hold at least 25 values. The panel is emptied first and every box added
' afterwards is appended to textCol. The locally created pen and fonts are disposed at the end.
Imports System.Drawing
Imports System.Windows.Forms
Imports CadLib.CadMath

Partial Public Class FuncGraphyClass

#Region "楼梯"

#Region "　楼梯120-转角楼梯　"


#Region " Func "
    ''' <summary>
    ''' "梯段宽度:900mm">默认值0.24m  
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub louti115(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes As Integer(), ByRef textCol As Collection)

        '************定义局部变量*******************************************************
        Dim j As Integer
        Dim PtStart As PointF                                  '起点坐标
        Dim x1 As Single                                       '
        Dim y1 As Single                                       '
        Dim i, n As Integer                                    '计数变量
        Dim xpos2 As Single                                    'X绘制起点
        Dim ypos2 As Single                                    'Y绘制起点
        Dim delta As Single, th As Single                      '
        Dim PenLine As Pen                                     '画笔
        Dim TextBox As TextBox
        Dim LeftPt, RightPt, TextPt As PointF
        Dim ptArr1, ptArr2, ptArr3 As PointF()
        Dim tempPoint, bottomPoint, pt4, Pt5 As PointF
        Dim R1Pt0, R1Pt1, R1Pt2, R1Pt3, R1Pt4, R1Pt5, R1Pt6 As PointF
        Dim PubPt2 As PointF                                   '平台起点

        c = b / 4
        ' x1, y1 is the top-left corner of the drawing area, and every later point is an offset
        ' from it.
        x1 = CenterPt.X - Length / 2.0
        y1 = CenterPt.Y - Width / 2.0
        ' Length 800 and Width 600 give delta 40 and th 30, so the section view starting at
        ' 16*delta sits 640 units right of x1.
        delta = Length / 20       '基本间距
        th = Width / 20       '
        ClearPanelBoxes(pnlshow)
        ' Emptying the panel before any box is added means the controls collected at the end
        ' belong only to this diagram.
        pnlshow.Controls.Clear()
        LeftPt = New PointF
        RightPt = New PointF
        TextPt = New PointF
        TextBox = Nothing
        ' The 5-wide pen makes the beam lines under the landing sections stand out; it is disposed
        ' at the end.
        PenLine = New Pen(Color.LawnGreen, 5)

        '------------------------------------------------------------------------------

        PtStart = New PointF
        i = 0
        ' Assigning a Double to an Integer rounds to the nearest value, halves to even. Width 600
        ' gives 28, and Width 50 gives 0.5, which rounds to 0. The clamp below then raises it to
        ' 1, because a Font size must be positive.
        n = Width / 20 - 2                      'n=(Width- 40)/20
        If n < 1 Then
            n = 1
        End If
        ' The three sizes are one point apart: fontN for labels on the drawing, fontN1 for the
        ' parameter rows and fontN2 for the title.
        Dim fontN As New Font("宋体", n)
        Dim fontN1 As New Font("宋体", n + 1)
        Dim fontN2 As New Font("宋体", n + 2)
        '------------------------------------------------------------------------------
        '楼梯―4个平面图
        '1线
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 1, x1 + delta * 4.5, y1 + delta * 1)
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 3, x1 + delta * 4.5, y1 + delta * 3)
        ' These cross lines sit at y1+delta+th*i. With delta 40 and th 30 they fall from y1+130 to
        ' y1+250, below the band between y1+40 and y1+120.
        For i = 3 To 7
            g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 1 + th * i, x1 + delta * 4.5, y1 + delta * 1 + th * i)
        Next
        '2线
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 1, x1 + delta * 2.5, y1 + delta * 3)
        g.DrawLine(Pens.Yellow, x1 + delta * 4.5, y1 + delta * 1, x1 + delta * 4.5, y1 + delta * 3)
        ' Vertical lines from 4.5 to 7.5 delta divide the band to the right of the square between
        ' 2.5 and 4.5 delta.
        For i = 2 To 5
            g.DrawLine(Pens.Yellow, x1 + delta * (2.5 + i), y1 + delta * 1, x1 + delta * (2.5 + i), y1 + delta * 3)
        Next
        ''踏步处线 
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 1, x1 + delta * 2.5, y1 + delta * 3 + th * (7 - 3))
        ' Both side edges run from the top of the band down to 4*th below its lower edge,
        ' enclosing the cross lines.
        g.DrawLine(Pens.Yellow, x1 + delta * 4.5, y1 + delta * 1, x1 + delta * 4.5, y1 + delta * 3 + th * (7 - 3))
        ''
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 1, x1 + delta * 2.5 + delta * 5, y1 + delta * 1)
        g.DrawLine(Pens.Yellow, x1 + delta * 2.5, y1 + delta * 3, x1 + delta * 2.5 + delta * 5, y1 + delta * 3)

        ' Each red mark is a line plus one short stroke at a fixed offset of 5 or 10 units, so the
        ' strokes do not scale with Length and Width.
        g.DrawLine(Pens.Red, x1 + delta * 3.5, y1 + delta * 3, x1 + delta * 3.5, y1 + delta * 3 + th * (5 - 1))  'x向
        g.DrawLine(Pens.Red, x1 + delta * 3.5, y1 + delta * 3, x1 + delta * 3.5 + 5, y1 + delta * 3 + 10)    'x向
        g.DrawLine(Pens.Red, x1 + delta * 4.5, y1 + delta * 2, x1 + delta * 2.5 + delta * 4, y1 + delta * 2)      'y向
        g.DrawLine(Pens.Red, x1 + delta * 2.5 + delta * 4, y1 + delta * 2, x1 + delta * 2.5 + delta * 4 - 10, y1 + delta * 2 + 10)    'y向
        '标注:TL1
        LeftPt = New PointF(x1 + delta * 2, y1 + delta * 3 + th * (7 - 3))
        RightPt = New PointF(x1 + delta * 5, y1 + delta * 3 + th * (7 - 3))
        g.DrawRectangle(Pens.LightBlue, LeftPt.X, LeftPt.Y, delta * 3, th)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("TL1", fontN, Brushes.LightBlue, LeftPt.X + delta * 2, LeftPt.Y)
        '标注:TL2
        LeftPt = New PointF(x1 + delta * 2.5 + delta * 5, y1 + delta * 0.5)
        RightPt = New PointF(x1 + delta * 3 + delta * 5, y1 + delta * 0.5)
        g.DrawRectangle(Pens.LightBlue, LeftPt.X, LeftPt.Y, delta * 0.5, delta * 3)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("TL2", font, Brushes.LightBlue, LeftPt.X, LeftPt.Y + th * 2)
        '标注:休息平台
        LeftPt = New PointF(x1 + delta * 2, y1 + th * 1.5)
        RightPt = New PointF(x1 + delta * 7.5, y1 + th * 1.5)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("休息平台", font, Brushes.LightBlue, LeftPt.X + delta * 0.5, LeftPt.Y)
        '标注:板
        LeftPt = New PointF(x1 + delta * 2.5, y1 + delta * 3 + th * 6)
        RightPt = New PointF(x1 + delta * 4.5, y1 + delta * 3 + th * 6)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        ' True is passed for every vertical dimension line in this method and False for every
        ' horizontal one.
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        i = 0 'y1
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        ' CInt rounds halves to even, so a text point at 12.5 places the box at 12.
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '
        LeftPt = New PointF(x1 + delta * 4.5, y1 + delta * 3 + th * 6)
        RightPt = New PointF(x1 + delta * 2.5 + delta * 5, y1 + delta * 3 + th * 6)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        i = 1 'y2
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        'h1
        LeftPt = New PointF(x1 + delta * 7, y1 + delta * 0.5)
        RightPt = New PointF(x1 + delta * 7, y1 + delta * 1)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 2 '"h1"
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)
        'h2
        LeftPt = New PointF(x1 + delta * 7, y1 + delta * 3)
        RightPt = New PointF(x1 + delta * 7, y1 + delta * 3.5)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 3 'h2
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '
        LeftPt = New PointF(x1 + delta * 2.5, y1 + delta * 1)
        ' RightPt lies half a delta left of LeftPt, so this short dimension runs leftwards from
        ' the band's top-left corner.
        RightPt = New PointF(x1 + delta * 2, y1 + delta * 1)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        i = 4 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        'b1
        LeftPt = New PointF(x1 + delta, y1 + delta * 1)
        ' b1 and b2 are stacked on the same vertical at x1+delta: b1 spans the band from 1 to 3
        ' delta, and b2 continues down 4*th from there.
        RightPt = New PointF(x1 + delta, y1 + delta * 3)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 5 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        'b2
        LeftPt = New PointF(x1 + delta, y1 + delta * 3)
        RightPt = New PointF(x1 + delta, y1 + delta * 3 + th * 4)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 6 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)


        '标注:转角双跑楼梯
        g.DrawString("转角双跑楼梯(外侧靠墙)", fontN2, Brushes.White, x1, y1 - th * 4)
        '
        g.DrawString("梯段阶数n1=", fontN1, Brushes.White, x1, y1 + th * 14)
        LeftPt = New PointF(x1 + delta * 5, y1 + th * 14)
        ' With both ends equal, no line is drawn and the box is only placed at the label's height.
        RightPt = LeftPt
        ' Indices 16 to 20 serve these five rows, so the index order does not follow the drawing
        ' order.
        i = 16
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)
        '
        g.DrawString("梯段阶数n2=", fontN1, Brushes.White, x1, y1 + th * 16)
        LeftPt = New PointF(x1 + delta * 5, y1 + th * 16)
        RightPt = LeftPt
        i = 17
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)
        '
        g.DrawString("栏杆高度=", fontN1, Brushes.White, x1, y1 + th * 18)
        LeftPt = New PointF(x1 + delta * 5, y1 + th * 18)
        RightPt = LeftPt
        i = 18
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '
        g.DrawString("扶手距边=", fontN1, Brushes.White, x1, y1 + th * 20)
        LeftPt = New PointF(x1 + delta * 5, y1 + th * 20)
        RightPt = LeftPt
        i = 19
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        g.DrawString("踢脚高度=", fontN1, Brushes.White, x1, y1 + th * 22)
        LeftPt = New PointF(x1 + delta * 5, y1 + th * 22)
        RightPt = LeftPt
        i = 20
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '
        tempPoint = New PointF(x1 + delta * 16, y1 + th * 3)
        ptArr1 = Nothing
        ' GetStep fills ptArr1 through its argument. Later code reads ptArr1(5) and
        ' ptArr1(Length-3), so the array it returns must hold at least six points.
        GetStep(tempPoint, delta, th, ptArr1, 10)     '楼梯踏步
        g.DrawLines(Pens.Yellow, ptArr1)

        LeftPt = New PointF(ptArr1(0).X, ptArr1(0).Y)
        RightPt = New PointF(LeftPt.X + 2 * delta, LeftPt.Y)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)

        ' Y grows downward in GDI+, so subtracting th*j stacks three lines above the profile
        ' start. Together with the two uprights and a top line that overhangs one delta on each
        ' side, they form a block 2*delta wide and 3*th tall.
        For j = 1 To 3
            g.DrawLine(Pens.Brown, LeftPt.X, LeftPt.Y - (th * j), RightPt.X, LeftPt.Y - (th * j))
        Next
        g.DrawLine(Pens.Brown, LeftPt.X, LeftPt.Y, LeftPt.X, LeftPt.Y - (th * 3))
        g.DrawLine(Pens.Brown, RightPt.X, LeftPt.Y, RightPt.X, LeftPt.Y - (th * 3))
        g.DrawLine(Pens.Brown, LeftPt.X - delta, LeftPt.Y - (th * 3), RightPt.X + delta, LeftPt.Y - (th * 3))

        ' This second polyline drops one th from the block's right end, goes back 2*delta, runs to
        ' one th below the third-from-last profile point, drops again, steps left one delta and
        ' ends on the last profile point.
        R1Pt0 = New PointF(RightPt.X, RightPt.Y)
        R1Pt1 = New PointF(RightPt.X, RightPt.Y + th)
        R1Pt2 = New PointF(R1Pt1.X - 2 * delta, R1Pt1.Y)
        R1Pt3 = New PointF(ptArr1(ptArr1.Length - 3).X, ptArr1(ptArr1.Length - 3).Y + th)
        R1Pt4 = New PointF(R1Pt3.X, R1Pt3.Y + th)
        R1Pt5 = New PointF(R1Pt4.X - delta, R1Pt4.Y)
        R1Pt6 = New PointF(ptArr1(ptArr1.Length - 1).X, ptArr1(ptArr1.Length - 1).Y)
        Dim pts1 As PointF() = {R1Pt0, R1Pt1, R1Pt2, R1Pt3, R1Pt4, R1Pt5, R1Pt6}
        ptArr3 = pts1
        g.DrawLines(Pens.Yellow, ptArr3)

        LeftPt = New PointF(ptArr1(0).X + delta, ptArr1(0).Y)
        RightPt = New PointF(ptArr1(0).X + delta, ptArr1(0).Y + th)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 11 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        'h2
        LeftPt = New PointF(ptArr1(ptArr1.Length - 1).X - delta, ptArr1(ptArr1.Length - 1).Y - th)
        RightPt = New PointF(ptArr1(ptArr1.Length - 1).X - delta, ptArr1(ptArr1.Length - 1).Y)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 7 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '标注:(n2*h2)
        LeftPt = New PointF(ptArr1(0).X + delta * 11, ptArr1(0).Y + th * 2)
        RightPt = New PointF(ptArr1(0).X + delta * 11, ptArr1(0).Y - th * 3)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("n2*h2", fontN, Brushes.Red, TextPt.X, TextPt.Y)

        ' This line measures the first flight's overall rise, from its first to its last profile
        ' point, at 3*delta right of the start.
        LeftPt = New PointF(ptArr1(0).X + delta * 3, ptArr1(0).Y)
        RightPt = New PointF(ptArr1(0).X + delta * 3, ptArr1(ptArr1.Length - 1).Y)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        '标注:(n1*h1) 
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("n1*h1", fontN, Brushes.Red, TextPt.X, TextPt.Y)

        ' The second profile starts 5*delta right of the first and level with the top line of the
        ' brown block above it.
        pt4 = New PointF(ptArr1(0).X + delta * 5, ptArr1(0).Y - (th * 3))
        ptArr2 = Nothing
        ' GetSteptype2 fills ptArr2 the same way; ptArr2(3), ptArr2(5) and ptArr2(Length-1) are
        ' read below.
        GetSteptype2(pt4, delta, th, ptArr2, 10)     '楼梯踏步
        g.DrawLines(Pens.Yellow, ptArr2)
        LeftPt = New PointF(ptArr2(ptArr2.Length - 1).X, ptArr2(ptArr2.Length - 1).Y)
        RightPt = New PointF(LeftPt.X + 2 * delta, LeftPt.Y)
        ' Here j starts at 0 and th is added, so this block hangs below the last point of the
        ' second profile, mirroring the block above the first profile.
        For j = 0 To 3
            g.DrawLine(Pens.Brown, LeftPt.X, LeftPt.Y + (th * j), RightPt.X, LeftPt.Y + (th * j))
        Next
        g.DrawLine(Pens.Brown, LeftPt.X, LeftPt.Y, LeftPt.X, LeftPt.Y + (th * 3))
        g.DrawLine(Pens.Brown, RightPt.X, LeftPt.Y, RightPt.X, LeftPt.Y + (th * 3))
        g.DrawLine(Pens.Brown, LeftPt.X - delta, LeftPt.Y + (th * 3), RightPt.X + delta, LeftPt.Y + (th * 3))

        LeftPt = New PointF(ptArr2(0).X, ptArr2(0).Y)
        RightPt = New PointF(LeftPt.X, LeftPt.Y)
        ' R1Pt0 and R1Pt1 are the same point. From there the line drops 3*th, steps right one
        ' delta, rises one th and ends one th below the profile's last point.
        R1Pt0 = New PointF(LeftPt.X, LeftPt.Y)
        R1Pt1 = New PointF(RightPt.X, RightPt.Y)
        R1Pt2 = New PointF(R1Pt1.X, R1Pt1.Y + 3 * th)
        R1Pt3 = New PointF(R1Pt2.X + delta, R1Pt2.Y)
        R1Pt4 = New PointF(R1Pt3.X, R1Pt3.Y - th)
        R1Pt5 = New PointF(ptArr2(ptArr2.Length - 1).X, ptArr2(ptArr2.Length - 1).Y + th)
        Dim pts2 As PointF() = {R1Pt0, R1Pt1, R1Pt2, R1Pt3, R1Pt4, R1Pt5}
        ptArr3 = pts2
        g.DrawLines(Pens.Yellow, ptArr3)


        ' bottomPoint takes the section origin's X and a Y one th below the first profile's last
        ' point. The bottom run dimension and both landing sections are placed from it.
        bottomPoint = New PointF(tempPoint.X, ptArr1(ptArr1.Length - 1).Y + (th))

        LeftPt = New PointF(ptArr2(0).X - delta, ptArr2(0).Y)
        RightPt = New PointF(ptArr2(0).X - delta, ptArr2(0).Y + th)
        '标注:b1 
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 15 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)


        ' Pt5 is the third point of the first profile. Distances 10 and -10 at the same 315 angle
        ' give the ends of a short slanted mark through it. The 20-unit leader at 45 ends where
        ' box 11 for sizes(10) is anchored. These lengths are fixed and do not scale with delta.
        Pt5 = ptArr1(2 + 0)
        Dim s As New CadLib.PointDouble(Pt5.X, Pt5.Y)
        Dim PointT1 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 315, 10)
        s = New CadLib.PointDouble(Pt5.X, Pt5.Y)
        Dim PointT2 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 315, -10)
        g.DrawLine(Pens.White, CSng(PointT1.X), CSng(PointT1.Y), CSng(PointT2.X), CSng(PointT2.Y))
        s = New CadLib.PointDouble(Pt5.X, Pt5.Y)
        Dim PointT3 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 45, 20)
        g.DrawLine(Pens.White, Pt5.X, Pt5.Y, CSng(PointT3.X), CSng(PointT3.Y))
        i = 10 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        LeftPt = New PointF(CSng(PointT3.X), CSng(PointT3.Y))
        RightPt = LeftPt
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        ' This mirrors the mark above for the second profile's third point, using angles 225 and
        ' 135; the leader end anchors box 15.
        Dim Pt6 As PointF = ptArr2(2 + 0)
        s = New CadLib.PointDouble(Pt6.X, Pt6.Y)
        Dim Pd5 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 225, 10)
        s = New CadLib.PointDouble(Pt6.X, Pt6.Y)
        Dim Pd6 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 225, -10)
        g.DrawLine(Pens.White, CSng(Pd5.X), CSng(Pd5.Y), CSng(Pd6.X), CSng(Pd6.Y))
        s = New CadLib.PointDouble(Pt6.X, Pt6.Y)
        Dim Pd7 As CadLib.PointDouble = ComponentMath.GetExtendPt(s, 135, 20)
        g.DrawLine(Pens.White, Pt6.X, Pt6.Y, CSng(Pd7.X), CSng(Pd7.Y))
        i = 14 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        LeftPt = New PointF(CSng(Pd7.X), CSng(Pd7.Y))
        RightPt = LeftPt
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        'b2
        R1Pt4 = ptArr2(3)
        LeftPt = New PointF(R1Pt4.X, R1Pt4.Y - th)
        RightPt = New PointF(R1Pt4.X + delta, R1Pt4.Y - th)
        g.DrawLine(Pens.White, LeftPt, RightPt)
        DrawBZLine(LeftPt, False)
        ' The label sits 1.5*delta left of and 2*th above the profile point, just left of the box
        ' placed on the short horizontal line.
        g.DrawString("b2=", fontN, Brushes.White, R1Pt4.X - delta * 1.5, R1Pt4.Y - th * 2)
        i = 12 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)


        'b1
        R1Pt4 = ptArr1(3)
        LeftPt = New PointF(R1Pt4.X, R1Pt4.Y - th)
        RightPt = New PointF(R1Pt4.X + delta, R1Pt4.Y - th)
        g.DrawLine(Pens.White, LeftPt, RightPt)
        DrawBZLine(LeftPt, False)
        g.DrawString("b1=", fontN, Brushes.White, R1Pt4.X - delta * 1.5, R1Pt4.Y - th * 2)
        i = 8 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        ' This vertical runs from the sixth profile point up one th, and only its upper end gets
        ' an end mark.
        LeftPt = ptArr2(5)
        RightPt = New PointF(LeftPt.X, LeftPt.Y - th)
        '标注:h2 
        g.DrawLine(Pens.White, LeftPt, RightPt)
        DrawBZLine(RightPt, True)
        g.DrawString("h2=", fontN, Brushes.White, LeftPt.X - delta * 1.5, LeftPt.Y - th)
        i = 13 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        LeftPt = ptArr1(5)
        RightPt = New PointF(LeftPt.X, LeftPt.Y - th)
        '标注:h1 
        g.DrawLine(Pens.White, LeftPt, RightPt)
        DrawBZLine(RightPt, True)
        g.DrawString("h1=", fontN, Brushes.White, LeftPt.X - delta * 1.5, LeftPt.Y - th)
        i = 9 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        '标注:(n1-1)*b1
        LeftPt = New PointF(ptArr1(ptArr1.Length - 3).X, bottomPoint.Y + 2 * th)
        RightPt = New PointF(ptArr1(0).X, bottomPoint.Y + 2 * th)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("(n1-1)*b1", fontN, Brushes.Red, TextPt.X - delta, TextPt.Y)

        ' This dimension measures the second flight's run, 3*th above its first point, starting
        ' one delta right of that point.
        LeftPt = New PointF(ptArr2(0).X + delta, ptArr2(0).Y - th * 3)
        RightPt = New PointF(ptArr2(ptArr2.Length - 1).X, LeftPt.Y)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        TextPt = GetTextPt(LeftPt, RightPt)
        g.DrawString("(n2-1)*b2", fontN, Brushes.Red, TextPt.X - delta, TextPt.Y)

        th = Width / 20
        delta = Length / 20
        n = Width / 20 - 2                      'n=(Width- 40)/20
        If n < 1 Then
            n = 1
        End If

        '楼梯平台 （转角楼梯）
        xpos2 = bottomPoint.X - delta * 3
        ypos2 = bottomPoint.Y + th * 7
        PubPt2 = New PointF(xpos2, ypos2)
        g.DrawRectangle(Pens.LightBlue, PubPt2.X, PubPt2.Y, delta * 2, th * 3)
        ' The width dimension lies one th below the rectangle, and the height dimension lies half
        ' a delta to its right.
        LeftPt = New PointF(PubPt2.X, PubPt2.Y + th * 4)
        RightPt = New PointF(PubPt2.X + delta * 2, PubPt2.Y + th * 4)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        i = 21 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        LeftPt = New PointF(PubPt2.X + delta * 2.5, PubPt2.Y)
        RightPt = New PointF(PubPt2.X + delta * 2.5, PubPt2.Y + th * 3)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 22 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)
        '画梁
        g.DrawLine(PenLine, PubPt2.X, PubPt2.Y + th * 5, PubPt2.X + delta * 2, PubPt2.Y + th * 5)
        TextPt = GetTextPt(New PointF(PubPt2.X, PubPt2.Y + th * 5), New PointF(PubPt2.X + delta * 2, PubPt2.Y + th * 5))
        g.DrawString("TL1", fontN, Brushes.LightBlue, TextPt.X - delta * 0.5, TextPt.Y)

        ' The second section starts 3.5*delta right of the first, which leaves 1.5*delta between
        ' the two rectangles. Its layout is the same, with boxes 24 and 25.
        PubPt2 = New PointF(xpos2 + delta * 3.5, ypos2)
        g.DrawRectangle(Pens.LightBlue, PubPt2.X, PubPt2.Y, delta * 2, th * 3)
        LeftPt = New PointF(PubPt2.X, PubPt2.Y + th * 4)
        RightPt = New PointF(PubPt2.X + delta * 2, PubPt2.Y + th * 4)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, False)
        DrawBZLine(RightPt, False)
        i = 23 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)

        LeftPt = New PointF(PubPt2.X + delta * 2.5, PubPt2.Y)
        RightPt = New PointF(PubPt2.X + delta * 2.5, PubPt2.Y + th * 3)
        g.DrawLine(Pens.White, LeftPt.X, LeftPt.Y, RightPt.X, RightPt.Y)
        DrawBZLine(LeftPt, True)
        DrawBZLine(RightPt, True)
        i = 24 '
        TextBox = GetTextBox(CStr(i + 1), CStr(sizes(i)))
        TextPt = GetTextPt(LeftPt, RightPt)
        TextBox.Location = New Point(CInt(TextPt.X), CInt(TextPt.Y))
        pnlshow.Controls.Add(TextBox)
        '画梁
        g.DrawLine(PenLine, PubPt2.X, PubPt2.Y + th * 5, PubPt2.X + delta * 2, PubPt2.Y + th * 5)
        TextPt = GetTextPt(New PointF(PubPt2.X, PubPt2.Y + th * 5), New PointF(PubPt2.X + delta * 2, PubPt2.Y + th * 5))
        g.DrawString("TL2", fontN, Brushes.LightBlue, TextPt.X - delta * 0.5, TextPt.Y)

        ' Every control now on the panel was added by this method as a TextBox, so the cast holds.
        ' textCol is not cleared here, so these boxes are appended after any it already held.
        If pnlshow.Controls.Count > 0 Then
            For i = 0 To pnlshow.Controls.Count - 1
                textCol.Add(CType(pnlshow.Controls(i), TextBox))
            Next
        End If
        ' Only the pen and fonts created here are released; the stock Pens and Brushes are shared
        ' objects and are not disposed.
        PenLine.Dispose()
        fontN.Dispose()
        fontN1.Dispose()
        fontN2.Dispose()

    End Sub

#End Region



#End Region

#End Region


End Class
