' Draws a three-layer outline figure onto the class-level Graphics g, sized from the class-level
' length and width and shifted by the leftx, lefty origin. The three integer arguments are only
' tested against zero, and that zero/non-zero pattern selects one of eight branches. Each branch
' builds five-point PointF arrays from fixed fractions of length and width and passes them to
' DrawLines, inner outline first and outer last. Nothing is stored between calls, so the drawing
' depends only on the arguments and the current length, width and g, and g must be ready to draw
' on when this runs. Option Strict Off allows implicit narrowing, but every Double coordinate here
' is narrowed with an explicit CSng.
Option Strict Off
Option Explicit On

Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Draws three nested open outlines: an inner yellow one, a middle yellow one around it and an
    ''' outer green one. Only whether each size is zero or non-zero matters, never its magnitude or
    ''' sign. size0 controls the bottom band, size2 the right band and size3 the left and top bands.
    ''' When a size is zero, the middle and outer outlines fall back onto the inner outline on that
    ''' side.
    ''' </summary>
    Private Sub DrawZJPC(ByVal size0 As Integer, ByVal size2 As Integer, ByVal size3 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' The eight branches cover every zero/non-zero combination, so exactly one runs on every
        ' call. VB And evaluates both sides, which is harmless here because the operands are plain
        ' comparisons.
        If size0 <> 0 And size2 <> 0 And size3 <> 0 Then
            ' In VB.NET the single As clause types every name in the list, so p1 to p5 are all
            ' PointF. Each Dim sits inside its own If block, which is why every branch can declare
            ' p1 and the array names again without a clash.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            ' The "/" operator is floating-point division, so fractions like 3/16 stay exact.
            ' Integer division "\" would truncate them to 0. Example with length 400, width 160
            ' and origin (0,0): the inner outline runs (75,116) to (30,116) to (30,38) to (160,38)
            ' to (160,65). The same inner outline is repeated unchanged in every branch.
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            ' Consecutive points always share one coordinate: p1 and p2 share y, p2 and p3 share
            ' x, and so on. Each outline is therefore made only of horizontal and vertical
            ' segments, tracing the bottom, then the left side, the top and part of the right
            ' side.
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            ' 2/5 length equals 16/40, which is one 1/40 step inside the middle outline's 17/40
            ' and two steps inside the outer outline's 19/40. Changing one of these fractions
            ' without the others changes the gap on that side only.
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            ' New PointF(4) {} gives an upper bound of 4, so the array has five elements. Every
            ' slot is filled before DrawLines, because an unfilled slot keeps the default (0,0)
            ' and would pull a stray line toward the drawing origin.
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            ' points1 refers to the same array object as extPointsArray1. Arrays are reference
            ' types, so no points are copied here.
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            ' DrawLines does not close the figure. Each outline starts at x = 3/16 length on its
            ' bottom edge and ends at y = 13/32 width on its right edge. All three openings line
            ' up near the lower right.
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            ' In the full shape the middle outline sits one step outside the inner one. A step is
            ' 3/80 width vertically and 1/40 length horizontally. With 400 by 160 that is (75,122)
            ' (20,122) (20,32) (170,32) (170,65).
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
            ' length / 20 is 2/40, one 1/40 step left of the inner 3/40. width / 5 is 16/80, three
            ' 80ths above the inner 19/80.
            p7 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 61 / 80))
            p8 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            p9 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width / 5))
            p10 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            ' The middle outline is drawn before the outer one. Where outlines coincide in the
            ' collapsed branches, the green outer path is painted last and covers the yellow,
            ' since both system pens are one unit wide.
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            ' The outer outline sits two more steps out: 6/80 width and 2/40 length. With 400 by
            ' 160 that is (75,134) (0,134) (0,20) (190,20) (190,65). Its left edge is exactly
            ' leftx, and no outline reaches past x = 19/40 length.
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            ' Vertically the figure spans from 1/8 width at the outer top to 67/80 width at the
            ' outer bottom. With width 160 and lefty 0 that is y = 20 to 134, and with lefty 5
            ' every y increases by 5.
            p12 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            p13 = New PointF(leftx, lefty + CSng(width / 8))
            p14 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            p15 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            ' Green marks the outermost outline. The yellow and green pens are shared system pens
            ' and must not be disposed.
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 = 0 And size2 <> 0 And size3 <> 0 Then
            ' Only the bottom flag is zero. With 400 by 160 the middle outline becomes (75,116)
            ' (20,116) (20,32) (170,32) (170,65) and the outer becomes (75,116) (0,116) (0,20)
            ' (190,20) (190,65), so the left, top and right sides still step outward.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            ' The bottom edge stays at 29/40 width instead of 61/80, so it overlaps the inner
            ' outline's bottom segment.
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p7 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            p8 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            p9 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width / 5))
            p10 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            ' The outer bottom also stays at 29/40. With 400 by 160 all three bottom segments lie
            ' on y = 116, starting at x = 75 and running to 30, 20 and 0, and the green drawn last
            ' covers that shared line.
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p12 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            p13 = New PointF(leftx, lefty + CSng(width / 8))
            p14 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            p15 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 <> 0 And size2 = 0 And size3 <> 0 Then
            ' Only the size2 flag is zero. With 400 by 160 the middle outline is (75,122) (20,122)
            ' (20,32) (160,32) (160,65) and the outer is (75,134) (0,134) (0,20) (160,20)
            ' (160,65). The bottom, left and top keep their steps.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
            p7 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 61 / 80))
            p8 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            ' The right edge stays at 2/5 length, the same as the inner outline.
            p9 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            p10 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            p12 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            p13 = New PointF(leftx, lefty + CSng(width / 8))
            ' The outer right edge also stays at 2/5 length. With 400 by 160 the three right edges
            ' share x = 160 and run from y = 65 to 38, 32 and 20.
            p14 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            p15 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 <> 0 And size2 <> 0 And size3 = 0 Then
            ' Only the size3 flag is zero, so the left and top bands collapse while the bottom and
            ' right still step out. With 400 by 160 the middle outline is (75,122) (30,122)
            ' (30,38) (170,38) (170,65).
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
            ' The left edge is 3/40 length and the top edge is 19/80 width, both matching the
            ' inner outline.
            p7 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 61 / 80))
            p8 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            ' The middle top edge sits at the inner height but still runs out to 17/40 length,
            ' because size2 is non-zero. The stretch from 2/5 to 17/40 is the only part of the
            ' middle top that is not drawn over the inner top.
            p9 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 19 / 80))
            p10 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            ' The outer outline also takes the inner left edge and top edge. With 400 by 160 it is
            ' (75,134) (30,134) (30,38) (190,38) (190,65), so all three left edges share x = 30
            ' and all three top edges share y = 38, ending at x = 160, 170 and 190.
            p12 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            p13 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p14 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            p15 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 = 0 And size2 = 0 And size3 <> 0 Then
            ' The bottom and right flags are zero, so only the left and top step out. With 400 by
            ' 160 the middle outline is (75,116) (20,116) (20,32) (160,32) (160,65) and the outer
            ' is (75,116) (0,116) (0,20) (160,20) (160,65). The bottom segments share y = 116 and
            ' the right edges share x = 160.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p7 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            p8 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            p9 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            p10 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p12 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            p13 = New PointF(leftx, lefty + CSng(width / 8))
            p14 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            p15 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 = 0 And size2 <> 0 And size3 = 0 Then
            ' The bottom and size3 flags are zero, so only the right side steps out. With 400 by
            ' 160 the middle outline is (75,116) (30,116) (30,38) (170,38) (170,65), and the outer
            ' ends at (190,38) (190,65). All three paths coincide until their top edges pass x =
            ' 160.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p7 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p8 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p9 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 19 / 80))
            p10 = New PointF(leftx + CSng(length * 17 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p12 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p13 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p14 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            p15 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 <> 0 And size2 = 0 And size3 = 0 Then
            ' The size2 and size3 flags are zero, so only the bottom steps out. With 400 by 160
            ' the middle outline is (75,122) (30,122) (30,38) (160,38) (160,65) and the outer is
            ' (75,134) (30,134) (30,38) (160,38) (160,65). Their left edges lie on the inner one
            ' between y = 38 and 116, and their whole top and right sides lie on it as well.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray1 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray1(0) = p1
            extPointsArray1(1) = p2
            extPointsArray1(2) = p3
            extPointsArray1(3) = p4
            extPointsArray1(4) = p5
            Dim points1 As System.Drawing.PointF() = extPointsArray1
            g.DrawLines(Pens.Yellow, points1)
            Dim p6, p7, p8, p9, p10 As System.Drawing.PointF
            p6 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
            p7 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 61 / 80))
            p8 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p9 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p10 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray2 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray2(0) = p6
            extPointsArray2(1) = p7
            extPointsArray2(2) = p8
            extPointsArray2(3) = p9
            extPointsArray2(4) = p10
            Dim points2 As System.Drawing.PointF() = extPointsArray2
            g.DrawLines(Pens.Yellow, points2)
            Dim p11, p12, p13, p14, p15 As System.Drawing.PointF
            p11 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            p12 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            p13 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p14 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p15 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p11
            extPointsArray3(1) = p12
            extPointsArray3(2) = p13
            extPointsArray3(3) = p14
            extPointsArray3(4) = p15
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            g.DrawLines(Pens.Green, points3)
        ElseIf size0 = 0 And size2 = 0 And size3 = 0 Then
            ' With every flag zero, only the inner path is built and DrawLines runs once instead
            ' of three times. Nothing is drawn at the middle or outer offsets on any side.
            Dim p1, p2, p3, p4, p5 As System.Drawing.PointF
            p1 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            p2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            p3 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            p4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            p5 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            ' The array keeps the extPointsArray3 name that holds outer outlines in the other
            ' branches, but here it holds the inner-outline points p1 to p5.
            Dim extPointsArray3 As System.Drawing.PointF() = New PointF(4) {}
            extPointsArray3(0) = p1
            extPointsArray3(1) = p2
            extPointsArray3(2) = p3
            extPointsArray3(3) = p4
            extPointsArray3(4) = p5
            Dim points3 As System.Drawing.PointF() = extPointsArray3
            ' In this branch the inner outline is drawn with the green pen rather than yellow. It
            ' is the only case where the inner outline appears in green.
            g.DrawLines(Pens.Green, points3)
        End If
    End Sub
End Class
