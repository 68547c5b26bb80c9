' Draws a fixed line figure with GDI+ onto the class's g Graphics object, placed at (leftx, lefty)
' and scaled by the class-level length (along x) and width (along y), so every vertex is an offset
' equal to a fixed fraction of those two sizes. The three integer arguments act only as on/off
' switches: each is compared with Nothing, which for Integer is 0, and their magnitudes are never
' read. The eight If branches cover all eight zero/non-zero combinations, and each one draws its
' own variant. Each variant uses DrawLines for a green polyline and yellow outlines, and DrawLine
' for yellow closing edges and short slanted strokes. g, length and width are read directly, so
' they must hold usable values before this is called.
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Worked scale used in the comments below: with length=400, width=320 and leftx=lefty=0, the x
    ''' fractions give 1/20→20, 3/40→30, 1/8→50, 3/16→75, 2/5→160, 19/40→190, and the y fractions
    ''' give 1/8→40, 1/5→64, 19/80→95, 13/32→130, 29/40→232, 67/80→268. The VB "/" operator always
    ''' divides in Double, so the fractions are not truncated; CSng then narrows each offset to
    ''' Single for PointF.
    ''' </summary>
    Private Sub DrawDZJPC(ByVal size0 As Integer, ByVal size2 As Integer, ByVal size4 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        ' BJMM is refilled for two successive yellow polylines. DrawLines reads the array at the
        ' moment of the call, so overwriting it afterwards does not change what was already drawn.
        ' Branches that omit the yellow pair leave it unused.
        Dim BJMM(2) As PointF
        ' Not binds more loosely than "=", so each test reads Not (sizeN = 0). And evaluates every
        ' operand, which is harmless here. In this branch all three switches are on, giving the
        ' full figure with both a lower band and a right band.
        If Not size0 = Nothing And Not size2 = Nothing And Not size4 = Nothing Then
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1, toppoint2 As PointF
            ' Inner yellow L: it rises along x=3/40 from y=29/40 to y=19/80, then runs across to
            ' x=2/5, e.g. (30,232)→(30,95)→(160,95).
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            BJMM(0) = bottompoint0
            BJMM(1) = bottompoint1
            BJMM(2) = bottompoint2
            g.DrawLines(Pens.Yellow, BJMM)
            ' Second yellow L, parallel to the first and further out at x=1/20 and y=1/5, e.g.
            ' (20,232)→(20,64)→(160,64).
            toppoint0 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            toppoint1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            toppoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            BJMM(0) = toppoint0
            BJMM(1) = toppoint1
            BJMM(2) = toppoint2
            g.DrawLines(Pens.Yellow, BJMM)
            ' Example (75,232)–(0,232). This closes the lower band along y=29/40, and it is drawn
            ' only when size0 is non-zero.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx, lefty + CSng(width * 29 / 40)) '顶端左端线
            ' Example (160,130)–(160,40). This closes the right band along x=2/5, and it is drawn
            ' only when size2 is non-zero.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width / 8)) '底部右端线
            Dim BJMUT(4) As PointF
            Dim bottompoint3, bottompoint4, bottompoint5, toppoint3, toppoint4 As PointF
            ' Green polyline of five points: left along y=67/80, up the left edge, across y=1/8,
            ' then down at x=19/40, e.g. (75,268),(0,268),(0,40),(190,40),(190,130). The 67/80
            ' depth comes from size0 and the 19/40 reach comes from size2.
            bottompoint3 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            bottompoint4 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            bottompoint5 = New PointF(leftx, lefty + CSng(width / 8))
            toppoint3 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            toppoint4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint3
            BJMUT(1) = bottompoint4
            BJMUT(2) = bottompoint5
            BJMUT(3) = toppoint3
            BJMUT(4) = toppoint4
            g.DrawLines(Pens.Green, BJMUT)
            ' Three slanted strokes fill the lower band between y=67/80 and y=29/40, each shifted
            ' by length/16: (0,268)–(25,232), (25,268)–(50,232), (50,268)–(75,232).
            g.DrawLine(Pens.Yellow, leftx, lefty + CSng(width * 67 / 80), leftx + CSng(length / 16), lefty + CSng(width * 29 / 40)) '下横
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 8), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            ' Three strokes fill the right band between x=19/40 and x=2/5, each stepping y by 3/32
            ' of width: (190,40)–(160,70), (190,70)–(160,100), (190,100)–(160,130).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width / 8), leftx + CSng(length * 2 / 5), lefty + CSng(width * 7 / 32))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 7 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 10 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
        ElseIf size0 = Nothing And Not size2 = Nothing And Not size4 = Nothing Then
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1, toppoint2 As PointF
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            BJMM(0) = bottompoint0
            BJMM(1) = bottompoint1
            BJMM(2) = bottompoint2
            g.DrawLines(Pens.Yellow, BJMM)
            toppoint0 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            toppoint1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            toppoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            BJMM(0) = toppoint0
            BJMM(1) = toppoint1
            BJMM(2) = toppoint2
            g.DrawLines(Pens.Yellow, BJMM)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width / 8)) '底部右端线
            Dim BJMUT(4) As PointF
            Dim bottompoint3, bottompoint4, bottompoint5, toppoint3, toppoint4 As PointF
            ' The green bottom sits at y=29/40 level with the foot of the yellow Ls, e.g.
            ' (75,232),(0,232), instead of dropping to 268.
            bottompoint3 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            bottompoint4 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            bottompoint5 = New PointF(leftx, lefty + CSng(width / 8))
            toppoint3 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
            toppoint4 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint3
            BJMUT(1) = bottompoint4
            BJMUT(2) = bottompoint5
            BJMUT(3) = toppoint3
            BJMUT(4) = toppoint4
            g.DrawLines(Pens.Green, BJMUT)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width / 8), leftx + CSng(length * 2 / 5), lefty + CSng(width * 7 / 32))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 7 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 10 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
        ElseIf Not size0 = Nothing And size2 = Nothing And Not size4 = Nothing Then
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1, toppoint2 As PointF
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            BJMM(0) = bottompoint0
            BJMM(1) = bottompoint1
            BJMM(2) = bottompoint2
            g.DrawLines(Pens.Yellow, BJMM)
            toppoint0 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            toppoint1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            toppoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            BJMM(0) = toppoint0
            BJMM(1) = toppoint1
            BJMM(2) = toppoint2
            g.DrawLines(Pens.Yellow, BJMM)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx, lefty + CSng(width * 29 / 40)) '顶端左端线
            Dim BJMUT(4) As PointF
            Dim bottompoint3, bottompoint4, bottompoint5, toppoint3, toppoint4 As PointF
            bottompoint3 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            bottompoint4 = New PointF(leftx, lefty + CSng(width * 67 / 80))
            bottompoint5 = New PointF(leftx, lefty + CSng(width / 8))
            ' The green polyline turns down at x=2/5 (160), the same x as the ends of the yellow
            ' Ls, so no gap is left for a right band.
            toppoint3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            toppoint4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint3
            BJMUT(1) = bottompoint4
            BJMUT(2) = bottompoint5
            BJMUT(3) = toppoint3
            BJMUT(4) = toppoint4
            g.DrawLines(Pens.Green, BJMUT)
            g.DrawLine(Pens.Yellow, leftx, lefty + CSng(width * 67 / 80), leftx + CSng(length / 16), lefty + CSng(width * 29 / 40)) '下横
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 16), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 8), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
        ElseIf Not size0 = Nothing And Not size2 = Nothing And size4 = Nothing Then
            ' Example (75,232)–(30,232): the closing line now stops at the green corner x=3/40
            ' instead of reaching leftx.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40)) '顶端右端线
            ' Example (160,130)–(160,95): this stops at y=19/80, where the green polyline turns,
            ' rather than at 1/8.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80)) '底端左端线
            Dim BJMUT(4) As PointF
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1 As PointF
            ' Example green path (75,268),(30,268),(30,95),(190,95),(190,130).
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            toppoint0 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            toppoint1 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint0
            BJMUT(1) = bottompoint1
            BJMUT(2) = bottompoint2
            BJMUT(3) = toppoint0
            BJMUT(4) = toppoint1
            g.DrawLines(Pens.Green, BJMUT) '竖粗波纹线
            ' Two lower strokes span the narrower band, e.g. (30,268)–(50,232) and
            ' (55,268)–(75,232).
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40)) '下横
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 80), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40)) '下横
            ' The right strokes are (190,95)–(160,125) and (190,106)–(160,130). 53/160 of width
            ' falls between 19/80 and 13/32.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32)) '顶横
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 53 / 160), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32)) '顶横
        ElseIf size0 = Nothing And size2 = Nothing And Not size4 = Nothing Then
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1, toppoint2 As PointF
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            BJMM(0) = bottompoint0
            BJMM(1) = bottompoint1
            BJMM(2) = bottompoint2
            g.DrawLines(Pens.Yellow, BJMM)
            toppoint0 = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
            toppoint1 = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
            toppoint2 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
            BJMM(0) = toppoint0
            BJMM(1) = toppoint1
            BJMM(2) = toppoint2
            g.DrawLines(Pens.Yellow, BJMM)
            Dim BJMUT(4) As PointF
            Dim bottompoint3, bottompoint4, bottompoint5, toppoint3, toppoint4 As PointF
            bottompoint3 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            bottompoint4 = New PointF(leftx, lefty + CSng(width * 29 / 40))
            bottompoint5 = New PointF(leftx, lefty + CSng(width / 8))
            toppoint3 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
            toppoint4 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint3
            BJMUT(1) = bottompoint4
            BJMUT(2) = bottompoint5
            BJMUT(3) = toppoint3
            BJMUT(4) = toppoint4
            g.DrawLines(Pens.Green, BJMUT)
        ElseIf size0 = Nothing And Not size2 = Nothing And size4 = Nothing Then
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80)) '右边线
            Dim BJMUT(4) As PointF
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1 As PointF
            ' Example green path (75,232),(30,232),(30,95),(190,95),(190,130).
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            toppoint0 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
            toppoint1 = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint0
            BJMUT(1) = bottompoint1
            BJMUT(2) = bottompoint2
            BJMUT(3) = toppoint0
            BJMUT(4) = toppoint1
            g.DrawLines(Pens.Green, BJMUT) '竖粗波纹线
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32)) '顶横
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 53 / 160), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32)) '顶横
        ElseIf Not size0 = Nothing And size2 = Nothing And size4 = Nothing Then
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40), leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40)) '顶端右端线
            Dim BJMUT(4) As PointF
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1 As PointF
            ' Example green path (75,268),(30,268),(30,95),(160,95),(160,130).
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
            bottompoint2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            toppoint0 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            toppoint1 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint0
            BJMUT(1) = bottompoint1
            BJMUT(2) = bottompoint2
            BJMUT(3) = toppoint0
            BJMUT(4) = toppoint1
            g.DrawLines(Pens.Green, BJMUT)
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80), leftx + CSng(length / 8), lefty + CSng(width * 29 / 40)) '下横
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 11 / 80), lefty + CSng(width * 67 / 80), leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40)) '下横
        ElseIf size0 = Nothing And size2 = Nothing And size4 = Nothing Then
            Dim BJMUT(4) As PointF
            Dim bottompoint0, bottompoint1, bottompoint2, toppoint0, toppoint1 As PointF
            bottompoint0 = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
            bottompoint1 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
            bottompoint2 = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
            toppoint0 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
            toppoint1 = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
            BJMUT(0) = bottompoint0
            BJMUT(1) = bottompoint1
            BJMUT(2) = bottompoint2
            BJMUT(3) = toppoint0
            BJMUT(4) = toppoint1
            g.DrawLines(Pens.Green, BJMUT)
        End If

    End Sub

End Class
