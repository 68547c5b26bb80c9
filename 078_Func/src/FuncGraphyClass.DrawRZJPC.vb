' Draws a fixed schematic of yellow and green open polylines, with every vertex a fraction of the
' class-level length and width offset from the corner (leftx, lefty). The figure depends only on
' whether each of the three counts is zero. That gives eight exclusive branches, which together
' cover every combination, so exactly one of them always runs. A zero size0 moves the start of the
' second and third paths up to the first path's row. A zero size2 ends the green path at 2/5 of
' length and drops the separate vertical and the diagonal ties. A zero size4 folds the inner paths
' onto the first path's column and row.
Option Strict Off
Option Explicit On
Imports CadLib.Cad
Imports SqlDB.LST


Partial Public Class FuncGraphyClass

  ''' <summary>
  ''' Only zero versus non-zero matters for size0, size2 and size4, so a negative count draws the
  ''' same as a positive one. Each x is leftx + fraction*length and each y is lefty +
  ''' fraction*width. VB's / is floating division, so the fractions are not truncated before CSng
  ''' narrows them to Single. With length 800 and width 640, the point (3/16, 29/40) lands at
  ''' (leftx+150, lefty+464).
  ''' </summary>
  Private Sub DrawRZJPC(ByVal size0 As Integer, ByVal size2 As Integer, ByVal size4 As Integer, _
                        ByVal leftx As Single, ByVal lefty As Single)
    '默认炉子右侧是工作侧（HBLSII,EBLSII）
    '如果是非工作侧（HBLS,EBLS）的话，在调用过程之前把length,width对换

    If size0 <> 0 And size2 <> 0 And size4 <> 0 Then
      ' All three counts are non-zero here. This first yellow path forms an open U, because
      ' DrawLines does not close the shape: in the 800x640 example it runs
      ' (150,464)→(60,464)→(60,152)→(320,152).
      Dim LZBJ_1_12(3) As PointF
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      ' The second yellow path nests outside the first one. It starts lower, at 61/80W (488),
      ' turns at L/20 (40) and W/5 (128), and ends at the same x of 2/5L (320).
      Dim LZBJ_1_3(3) As PointF
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      ' This vertical at x = 2/5L runs from 13/32W (260) up to W/8 (80). It passes through the
      ' right ends of both yellow paths.
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
      ' The green path is the outermost one. It starts at 67/80W (536), runs to leftx itself, goes
      ' up to W/8, then out to 19/40L (380) and down to 13/32W. Its last leg therefore sits
      ' parallel to the yellow vertical, 0.075L (60) to its right.
      Dim LZBJ_2(4) As PointF
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
      LZBJ_2(1) = New PointF(leftx, lefty + CSng(width * 67 / 80))
      LZBJ_2(2) = New PointF(leftx, lefty + CSng(width / 8))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
      ' Three yellow ties zigzag between the green leg at 19/40L and the vertical at 2/5L, each
      ' dropping 3/32W (60). They run W/8→7/32, 7/32→10/32 and 10/32→13/32, so the last tie ends
      ' at the bottom of the vertical.
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width / 8), leftx + CSng(length * 2 / 5), lefty + CSng(width * 7 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 7 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 10 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
    ElseIf size0 = 0 And size2 <> 0 And size4 <> 0 Then '一缩二
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      ' With size0 zero, this path and the green one start on the 29/40W row of the first path
      ' instead of being staggered at 61/80W and 67/80W. The rest matches the all-non-zero figure.
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
      Dim LZBJ_2(4) As PointF
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_2(1) = New PointF(leftx, lefty + CSng(width * 29 / 40))
      LZBJ_2(2) = New PointF(leftx, lefty + CSng(width / 8))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width / 8))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
      ' Green is drawn after the yellow paths, so the stretch of the 29/40W row it shares with
      ' both of them shows in green.
      g.DrawLines(Pens.Green, LZBJ_2)
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width / 8), leftx + CSng(length * 2 / 5), lefty + CSng(width * 7 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 7 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 10 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
    ElseIf size0 <> 0 And size2 = 0 And size4 <> 0 Then '二缩一
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      Dim LZBJ_2(4) As PointF
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
      LZBJ_2(1) = New PointF(leftx, lefty + CSng(width * 67 / 80))
      LZBJ_2(2) = New PointF(leftx, lefty + CSng(width / 8))
      ' With size2 zero, green stops at 2/5L instead of 19/40L. Its final leg then takes the place
      ' of the separate yellow vertical, and no ties are drawn.
      LZBJ_2(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
    ElseIf size0 <> 0 And size2 <> 0 And size4 = 0 Then
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      ' With size4 zero, the second yellow path reuses the first path's column 3/40L and row
      ' 19/80W. It differs only by starting at 61/80W, so the two coincide from the bend onward.
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      ' The vertical now rises only to 19/80W (152 in the example), where both yellow paths end,
      ' rather than to W/8.
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      Dim LZBJ_2(4) As PointF
      ' Green also follows column 3/40L and row 19/80W before extending to 19/40L. Because it is
      ' drawn later, those shared segments appear green.
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
      LZBJ_2(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
      LZBJ_2(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
      ' This case has only two ties: (19/40L, 19/80W)→(2/5L, 10/32W) and (19/40L, 53/160W)→(2/5L,
      ' 13/32W). With width 640 they drop 152→200 and 212→260.
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 53 / 160), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
    ElseIf size0 = 0 And size2 = 0 And size4 <> 0 Then '一缩二
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      ' With size0 and size2 both zero, the shared 29/40W start row combines with the green path
      ' ending at 2/5L, and no vertical or ties are drawn.
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length / 20), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length / 20), lefty + CSng(width / 5))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 5))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      Dim LZBJ_2(4) As PointF
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_2(1) = New PointF(leftx, lefty + CSng(width * 29 / 40))
      LZBJ_2(2) = New PointF(leftx, lefty + CSng(width / 8))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width / 8))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
    ElseIf size0 = 0 And size2 <> 0 And size4 = 0 Then '二缩一
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      ' With size0 and size4 both zero, this path is identical to the first one. All three paths
      ' start at (3/16L, 29/40W), which in the example is (150,464).
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32), leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      Dim LZBJ_2(4) As PointF
      ' Green starts on that same point and retraces the yellow paths, leaving them only where row
      ' 19/80W continues past 2/5L to 19/40L.
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_2(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_2(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 19 / 40), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
      ' These are the same two ties as in the size4-only case, since size4 alone decides between
      ' the two-tie and three-tie layouts when size2 is non-zero.
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 19 / 80), leftx + CSng(length * 2 / 5), lefty + CSng(width * 10 / 32))
      g.DrawLine(Pens.Yellow, leftx + CSng(length * 19 / 40), lefty + CSng(width * 53 / 160), leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
    ElseIf size0 <> 0 And size2 = 0 And size4 = 0 Then
      Dim LZBJ_1_12(3) As PointF '1-12支（0,1,2支分别交错排列）
      LZBJ_1_12(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_1_12(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_12(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_12)
      Dim LZBJ_1_3(3) As PointF '1-3支
      ' With size2 and size4 both zero, the staggered start rows remain, the inner paths fold onto
      ' 3/40L and 19/80W, and green ends at 2/5L with nothing else drawn.
      LZBJ_1_3(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 61 / 80))
      LZBJ_1_3(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_1_3(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      g.DrawLines(Pens.Yellow, LZBJ_1_3)
      Dim LZBJ_2(4) As PointF
      ' This green path overlaps the yellow ones from the 3/40L bend onward and covers them there,
      ' because it is drawn last.
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 67 / 80))
      LZBJ_2(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 67 / 80))
      LZBJ_2(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
    ElseIf size0 = 0 And size2 = 0 And size4 = 0 Then
      ' With all counts zero, only green is drawn. It follows the first yellow path's vertices and
      ' adds a drop to 13/32W: (150,464)→(60,464)→(60,152)→(320,152)→(320,260) in the example.
      Dim LZBJ_2(4) As PointF
      LZBJ_2(0) = New PointF(leftx + CSng(length * 3 / 16), lefty + CSng(width * 29 / 40))
      LZBJ_2(1) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 29 / 40))
      LZBJ_2(2) = New PointF(leftx + CSng(length * 3 / 40), lefty + CSng(width * 19 / 80))
      LZBJ_2(3) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 19 / 80))
      LZBJ_2(4) = New PointF(leftx + CSng(length * 2 / 5), lefty + CSng(width * 13 / 32))
      g.DrawLines(Pens.Green, LZBJ_2)
    End If
  End Sub
End Class
