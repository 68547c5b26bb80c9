' Three private Subs draw simple dimensioned outline previews with the shared Graphics `g`,
' scaling each figure from Length and Width around the shared `CenterPt`. Each Sub first empties
' `pnlshow` so that controls from a previously shown figure do not remain. Two of them then place
' borderless green-on-black TextBoxes holding `sizes` values beside their dimension lines and
' append those boxes to `textCol` in the same order. All three read or overwrite the shared fields
' `b`, `c` and `font`, so a later Sub can see values set by an earlier one.
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports CadLib
Imports SqlDB.SqlDB_DotNet.General
Imports System.Drawing.Font
Imports Microsoft.VisualBasic
Imports System.Drawing

Partial Public Class FuncGraphyClass
#Region "编辑参数显示"


    Private Sub zhubaowen(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        Dim p!, p1!
        ' `p` and `p1` are the top-left corner of a Length-by-Width box centred on CenterPt; for
        ' example, CenterPt.X 200 and Length 120 give p = 140.
        p = CenterPt.X - Length / 2
        p1 = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        ' The yellow body spans Length/4 to 3/4 across and Width/4 down to the box bottom. The
        ' polyline below rises from its top-left corner to Width/8 and runs right to p+Length,
        ' beyond the body.
        g.DrawRectangle(Pens.Yellow, p + CSng(Length / 4), p1 + CSng(Width / 4), CInt(Length / 2), CInt(Width * 3 / 4))
        Dim p4 As New PointF(p + Length / 4, p1 + Width / 4)
        Dim p5 As New PointF(p + Length / 2, p1 + Width / 8)
        Dim p6 As New PointF(p + Length, p1 + Width / 8)
        Dim p7 As New PointF(p + Length * 3 / 4, p1 + Width / 4)
        Dim PointsStr() As PointF = {p4, p5, p6, p7}
        g.DrawLines(Pens.Yellow, PointsStr)

        ' The OrangeRed part sits under the body's right edge, covering Length 3/4 to 7/8 and
        ' Width 5/8 to the bottom. Its outline reaches Length 9/8, so this figure extends past the
        ' right side of the box.
        g.DrawRectangle(Pens.OrangeRed, p + CSng(Length * 3 / 4), p1 + CSng(Width * 5 / 8), CInt(Length / 8), CInt(Width * 3 / 8))
        Dim p8 As New PointF(p + Length * 3 / 4, p1 + Width * 5 / 8)
        Dim p9 As New PointF(p + Length, p1 + Width / 2)
        Dim p10 As New PointF(p + Length * 9 / 8, p1 + Width / 2)
        Dim p11 As New PointF(p + Length * 7 / 8, p1 + Width * 5 / 8)
        Dim PointsStr1() As PointF = {p8, p9, p10, p11}
        g.DrawLines(Pens.OrangeRed, PointsStr1)
        g.DrawLine(Pens.Yellow, p + CSng(Length), p1 + CSng(Width / 8), p + CSng(Length), p1 + CSng(Width / 2))
        g.DrawLine(Pens.OrangeRed, p + CSng(Length * 9 / 8), p1 + CSng(Width / 2), p + CSng(Length * 9 / 8), p1 + CSng(Width * 7 / 8))
        ' This diagonal closes the OrangeRed outline at the small rectangle's bottom-right corner
        ' (Length 7/8, Width).
        g.DrawLine(Pens.OrangeRed, p + CSng(Length * 9 / 8), p1 + CSng(Width * 7 / 8), p + CSng(Length * 7 / 8), p1 + CSng(Width))

    End Sub
    Private Sub zhixinglanban(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' Length 80 gives b = 40, the gap from the figure to the dimension lines, and c = 20, the
        ' half-length of each tick mark.
        b = Length / 2
        c = b / 2
        Dim p, p1 As Single
        p = CenterPt.X - Length / 2
        p1 = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        '========================================================
        Dim p2 As New Point
        ' `sizes` must hold at least three values. Each box's Name is its index, which matches
        ' both the order of `sizes` and the order in `textCol`.
        For i = 1 To 3
            Dim txt As New TextBox
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' The box widens by about 6 pixels per character, so "120" gives 24.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen

            Select Case i
                Case 1
                    p2 = New Point(p + Length / 2 - 11, p1 + Width + b + 2)
                Case 2
                    ' Boxes 2 and 3 sit left of the vertical dimension at p-b, level with Width
                    ' 5/8 and 1/8. These are the midpoints of its segments between the ticks at 0,
                    ' Width/4 and Width.
                    p2 = New Point(p - b - 28, p1 + Width * 5 / 8 - 4)
                Case 3
                    p2 = New Point(p - b - 28, p1 + Width / 8 - 4)
            End Select
            txt.Location = p2
            pnlshow.Controls.Add(txt)
            textCol.Add(txt)
        Next

        g.DrawRectangle(Pens.Yellow, p + CInt(Length / 6), p1 + CInt(Width / 4), CInt(Length * 2 / 3), CInt(Width * 3 / 4))
        ' The circle's diameter is Length/3, so the two connecting lines end at its bottom,
        ' p1+Length/3.
        g.DrawEllipse(Pens.Yellow, p + CInt(Length / 3), p1, CInt(Length / 3), CInt(Length / 3))
        g.DrawLine(Pens.Yellow, p + CInt(Length * 5 / 12), p1 + CInt(Width / 4), p + CInt(Length * 5 / 12), p1 + CInt(Length / 3))
        g.DrawLine(Pens.Yellow, p + CInt(Length * 7 / 12), p1 + CInt(Width / 4), p + CInt(Length * 7 / 12), p1 + CInt(Length / 3))

        ' The horizontal dimension lies b below the figure and spans only the body width, Length/6
        ' to 5/6.
        g.DrawLine(Pens.White, p + CInt(Length / 6), p1 + CInt(Width + b), p + CInt(Length * 5 / 6), p1 + CInt(Width + b))
        g.DrawLine(Pens.White, p + CInt(Length / 6), p1 + CInt(Width + b - c), p + CInt(Length / 6), p1 + CInt(Width + b + c))
        g.DrawLine(Pens.White, p + CInt(Length * 5 / 6), p1 + CInt(Width + b - c), p + CInt(Length * 5 / 6), p1 + CInt(Width + b + c))

        g.DrawLine(Pens.White, p - CInt(b), p1, p - CInt(b), p1 + CInt(Width))
        g.DrawLine(Pens.White, p - CInt(b - c), p1, p - CInt(b + c), p1)
        g.DrawLine(Pens.White, p - CInt(b - c), p1 + CInt(Width / 4), p - CInt(b + c), p1 + CInt(Width / 4))
        g.DrawLine(Pens.White, p - CInt(b - c), p1 + CInt(Width), p - CInt(b + c), p1 + CInt(Width))
    End Sub
    Private Sub houjiaodai(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' Here `b` is reset from field `a` and sets how far the label and box sit above the
        ' rectangle.
        b = a / 5
        Dim p As Single, p1 As Single, c As Integer
        ' `c` is an Integer, so Length/20 is rounded. It sets both the label font size and the box
        ' offset 4*c.
        c = Length / 20
        p = CenterPt.X - Length / 2
        p1 = CenterPt.Y - Width / 2
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        '========================================================


        Dim tx As New TextBox
        tx.Name = "1"
        tx.Font = font
        tx.Text = sizes(0)
        tx.Width = (tx.Text.Length + 1) * 6
        tx.BackColor = Color.Black

        tx.BorderStyle = BorderStyle.None
        tx.ForeColor = Color.LawnGreen
        Dim p2 = New Point(p + 4 * c, p1 + Width / 3 - b)

        tx.Location = p2
        pnlshow.Controls.Add(tx)
        textCol.Add(tx)

        g.DrawRectangle(Pens.Yellow, p, p1 + CInt(Width / 3), CInt(Length), CInt(Width / 2))
        Using labelFont As New Font("宋体", c)
            ' The label starts at the rectangle's left edge and the box 4*c to its right, at the
            ' same height.
            g.DrawString("宽度：", labelFont, Brushes.White, p, p1 + CInt(Width / 3) - CSng(b))
        End Using
    End Sub
#End Region


End Class
