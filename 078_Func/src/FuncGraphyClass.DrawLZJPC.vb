' Draws a fixed line figure onto the class's Graphics object g, scaled by the class's length and
' width values and placed at a caller-supplied top-left corner. Each point is leftx or lefty plus
' a fraction of length (horizontal) or width (vertical), so the figure stretches with those values
' and moves with the corner. Three integer arguments are tested only for zero versus nonzero. The
' eight combinations decide which margins appear around a yellow inner outline: a yellow middle
' outline, a green outer outline, and a yellow hatched strip at the lower left.
Partial Public Class FuncGraphyClass

    ''' <summary>
    ''' Exactly one branch runs, because the eight branches cover every zero/nonzero combination of
    ''' size0, size2 and size4. Magnitude and sign are otherwise ignored, so -5 behaves like 1. The
    ''' only effect is the lines drawn on g, with leftx and lefty as the figure's top-left origin.
    ''' </summary>
    Private Sub DrawLZJPC(ByVal size0 As Integer, ByVal size2 As Integer, ByVal size4 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' With all three nonzero, the full figure is drawn: the middle and outer outlines each
        ' step outward from the inner one on the left, top and right, with the hatched strip
        ' below. VB's And evaluates both sides here, which only costs extra comparisons.
        If size0 <> 0 And size2 <> 0 And size4 <> 0 Then
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF

            ' The inner outline is an open path. It starts at the bottom left (x 3/40, y 29/40),
            ' goes up, across to x 2/5, and stops partway down the right side at y 13/32. With
            ' length 800, width 400 and origin (0,0) the points are (60,290), (60,95), (320,95),
            ' (320,162.5). The / operator yields Double, hence the CSng before adding to the
            ' Single origin.
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            ' The middle outline steps out to left x 1/20, top y 1/5 and right x 17/40. It ends at
            ' the same heights, 29/40 and 13/32, as the inner outline. Example: (40,290), (40,80),
            ' (340,80), (340,162.5).
            mid1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            mid3 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width / 5))
            mid4 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            ' This is the top edge of the hatched strip, a horizontal line at y 29/40 from x 3/16
            ' back to the origin's x: (150,290) to (0,290) in the example.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx, lefty + CSng(width * 29 / 40))
            ' The green outer outline starts at the strip's bottom right (3/16, 67/80). It runs
            ' left, up to y 1/8, across to x 19/40 and down to y 13/32, so its first two segments
            ' are the strip's bottom and left sides. Example: (150,335), (0,335), (0,50),
            ' (380,50), (380,162.5).
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            out2 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            out3 = New PointF(leftx, lefty + CSng(width / 8))
            out4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            out5 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)
            ' Three diagonals hatch the strip from y 67/80 up to y 29/40, each spanning one
            ' sixteenth of length: (0,335)-(50,290), (50,335)-(100,290), (100,335)-(150,290) in
            ' the example.
            g.DrawLine(Pens.Yellow, leftx, lefty + CSng(width * 67 / 80), leftx + CSng(length / 16), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 8), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))

        ElseIf size0 = 0 And size2 <> 0 And size4 <> 0 Then
            ' With size0 zero and the others nonzero, the strip is dropped: no horizontal line or
            ' diagonals are drawn. The outer outline's bottom rises from y 67/80 to y 29/40, so
            ' its first segment also serves as the bottom edge.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            mid3 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width / 5))
            mid4 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            out2 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            out3 = New PointF(leftx, lefty + CSng(width / 8))
            out4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            out5 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)

        ElseIf size0 <> 0 And size2 = 0 And size4 <> 0 Then
            ' With size2 zero and the others nonzero, the right margins collapse. The middle and
            ' outer right sides move to x 2/5, the same x as the inner right side, so the three
            ' right verticals overlap; the strip stays as in the full case.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            mid3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            mid4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx, lefty + CSng(width * 29 / 40))
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            out2 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            out3 = New PointF(leftx, lefty + CSng(width / 8))
            out4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            out5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)
            g.DrawLine(Pens.Yellow, leftx, lefty + CSng(width * 67 / 80), leftx + CSng(length / 16), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 8), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))

        ElseIf size0 <> 0 And size2 <> 0 And size4 = 0 Then
            ' With size4 zero and the others nonzero, the left and top margins collapse. The
            ' middle outline reuses the inner's left x 3/40 and top y 19/80, keeping only its
            ' right step at 17/40. The outer outline also sits on x 3/40 and y 19/80, with its
            ' right side at 19/40.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            mid3 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 19 / 80))
            mid4 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            ' Because the outer outline's left edge is now x 3/40, the strip's top line spans x
            ' 3/40 to 3/16 (60 to 150 in the example).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            out2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            out3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            out4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            out5 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)
            ' The narrower strip (9/80 of length wide) gets two diagonals instead of three:
            ' (60,335)-(100,290) and (110,335)-(150,290) in the example.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 80), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))

        ElseIf size0 = 0 And size2 = 0 And size4 <> 0 Then
            ' With size0 and size2 zero, there is no strip and no right margin. The middle and
            ' outer right sides sit on x 2/5, the middle keeps left 1/20 and top 1/5, and the
            ' outer keeps left edge 0 and top 1/8, with its bottom at y 29/40.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            mid3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            mid4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            out2 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            out3 = New PointF(leftx, lefty + CSng(width / 8))
            out4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            out5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)

        ElseIf size0 = 0 And size2 <> 0 And size4 = 0 Then
            ' With size0 and size4 zero, there is no strip and no left or top margin. The middle
            ' outline shares the inner's left and top and keeps right side 17/40. The outer
            ' outline follows the same left and top lines, with right side 19/40 and a bottom edge
            ' at y 29/40 from x 3/40 to 3/16.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            mid3 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 19 / 80))
            mid4 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            out2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            out3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            out4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            out5 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)

        ElseIf size0 <> 0 And size2 = 0 And size4 = 0 Then
            ' With size2 and size4 zero, every margin around the inner outline collapses. The
            ' middle path has exactly the inner's points, and the outer runs along them too, so
            ' the hatched strip below is what remains beyond the plain outline.
            Dim innerPath() As PointF
            Dim middlePath() As PointF
            Dim outerPath() As PointF
            Dim in1, in2, in3, in4, mid1, mid2, mid3, mid4, out1, out2, out3, out4, out5 As PointF
            in1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            in2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            in3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            in4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            innerPath = {in1, in2, in3, in4}
            g.DrawLines(Pens.Yellow, innerPath)
            mid1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            mid2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            mid3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            mid4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            middlePath = {mid1, mid2, mid3, mid4}
            g.DrawLines(Pens.Yellow, middlePath)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            out2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            out3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            out4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            out5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 80), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))

        ElseIf size0 = 0 And size2 = 0 And size4 = 0 Then
            ' With all three zero, only the green outline is drawn. Its last four points equal the
            ' inner outline's, and its first segment, from x 3/16 to 3/40 at y 29/40, adds the
            ' bottom edge. Example: (150,290), (60,290), (60,95), (320,95), (320,162.5).
            Dim outerPath() As PointF
            Dim out1, out2, out3, out4, out5 As PointF
            out1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            out2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            out3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            out4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            out5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            outerPath = {out1, out2, out3, out4, out5}
            g.DrawLines(Pens.Green, outerPath)
        End If
    End Sub

End Class
