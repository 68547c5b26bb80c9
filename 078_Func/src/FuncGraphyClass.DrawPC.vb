' Draws a yellow outline made of nested, bottom-open rectangles onto g, offset by leftx and lefty
' and scaled from the length and width values in scope. Whether each of the three size arguments
' is zero selects one of eight fixed layouts; their magnitudes are never used. Each layout is
' built only from DrawLine and DrawLines calls and nothing is stored or returned, so g, length and
' width must be ready before the call.
Option Strict Off
Option Explicit On
Imports CadLib.Frm
Imports CadLib.Cls
Imports Func.Help
Partial Public Class FuncGraphyClass

#Region "Fields"

#End Region


#Region "Functions"




#Region "Draw Functions"


    ''' <summary>
    ''' The eight branches below cover every zero/nonzero combination of size1, size3 and size4, so
    ''' exactly one layout is drawn per call. VB's "/" always divides in floating point, so
    ''' length/48 keeps its fraction before CSng.
    ''' </summary>
    Private Sub DrawPC(ByVal size1 As Integer, ByVal size3 As Integer, ByVal size4 As Integer, ByVal leftx As Single, ByVal lefty As Single)
        Dim pts1() As PointF
        Dim pts1a, pts1b, pts1c, pts1d As PointF
        Dim pts3a(), pts3b() As PointF
        Dim pts3a1, pts3a2, pts3a3, pts3a4 As PointF
        Dim pts3b1, pts3b2, pts3b3, pts3b4 As PointF
        Dim pts4a(), pts4b(), pts4c() As PointF
        Dim pts4a1, pts4a2, pts4a3 As PointF
        Dim pts4b1, pts4b2, pts4b3 As PointF
        Dim pts4c1, pts4c2, pts4c3 As PointF


        ' With length=480 and width=240 the x positions are length/48=10, length/24=20,
        ' 7*length/24=140 and 5*length/16=150, and the y positions are width/4=60, 7*width/24=70
        ' and 5*width/12=100, all added to leftx and lefty.
        If size1 <> 0 And size3 <> 0 And size4 <> 0 Then
            pts1a = New PointF(leftx + CSng(length / 48), lefty + CSng(width * 5 / 12))
            pts1b = New PointF(leftx + CSng(length / 48), lefty + CSng(width / 4))
            pts1c = New PointF(leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))
            pts1d = New PointF(leftx + CSng(length * 5 / 16), lefty + CSng(width * 5 / 12))
            ' DrawLines joins consecutive points, so four points give three segments: up the left
            ' side, across the width/4 edge, and down the right side, leaving the 5*width/12 edge
            ' open.
            pts1 = {pts1a, pts1b, pts1c, pts1d}
            g.DrawLines(Pens.Yellow, pts1)

            ' The second outline sits inside the first: it is narrower (20 to 140 in the example)
            ' and its top is lower (70 instead of 60).
            pts3a1 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 5 / 12))
            pts3a2 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 7 / 24))
            pts3a3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24))
            pts3a4 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12))
            pts3a = {pts3a1, pts3a2, pts3a3, pts3a4}
            g.DrawLines(Pens.Yellow, pts3a)

            ' The third outline is the second one moved a fixed 2 units inward and downward, so
            ' the gap stays 2 units whatever length and width are; in the example it spans x 22 to
            ' 138 with its top at 72.
            pts3b1 = New PointF(leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 5 / 12))
            pts3b2 = New PointF(leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 7 / 24 + 2.0#))
            pts3b3 = New PointF(leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 7 / 24 + 2.0#))
            pts3b4 = New PointF(leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 5 / 12))
            pts3b = {pts3b1, pts3b2, pts3b3, pts3b4}
            g.DrawLines(Pens.Yellow, pts3b)

        ElseIf size1 = 0 And size3 <> 0 And size4 <> 0 Then
            ' With size1 zero, one full-height vertical at 7*length/24 closes the right side, and
            ' the three outlines below stop on that line instead of turning down.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            pts4a1 = New PointF(leftx + CSng(length / 48), lefty + CSng(width * 5 / 12))
            pts4a2 = New PointF(leftx + CSng(length / 48), lefty + CSng(width / 4))
            pts4a3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            pts4a = {pts4a1, pts4a2, pts4a3}
            g.DrawLines(Pens.Yellow, pts4a)

            pts4b1 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 5 / 12))
            pts4b2 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 7 / 24))
            pts4b3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24))
            pts4b = {pts4b1, pts4b2, pts4b3}
            g.DrawLines(Pens.Yellow, pts4b)


            pts4c1 = New PointF(leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 5 / 12))
            pts4c2 = New PointF(leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 7 / 24 + 2.0#))
            ' Unlike the all-nonzero case, the inner outline's right end is not inset by 2, so it
            ' meets the shared vertical.
            pts4c3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24 + 2.0#))
            pts4c = {pts4c1, pts4c2, pts4c3}
            g.DrawLines(Pens.Yellow, pts4c)

        ElseIf size1 <> 0 And size3 = 0 And size4 <> 0 Then
            ' The mirror of the size1 case: one full-height vertical at length/24 closes the left
            ' side, and the outlines start on it and turn down only on the right.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24), lefty + CSng(width / 4))

            pts4a1 = New PointF(leftx + CSng(length / 24), lefty + CSng(width / 4))
            pts4a2 = New PointF(leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))
            pts4a3 = New PointF(leftx + CSng(length * 5 / 16), lefty + CSng(width * 5 / 12))
            pts4a = {pts4a1, pts4a2, pts4a3}
            g.DrawLines(Pens.Yellow, pts4a)

            pts4b1 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 7 / 24))
            pts4b2 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24))
            pts4b3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12))
            pts4b = {pts4b1, pts4b2, pts4b3}
            g.DrawLines(Pens.Yellow, pts4b)

            pts4c1 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 7 / 24 + 2.0#))
            pts4c2 = New PointF(leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 7 / 24 + 2.0#))
            pts4c3 = New PointF(leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 5 / 12))
            pts4c = {pts4c1, pts4c2, pts4c3}
            g.DrawLines(Pens.Yellow, pts4c)

        ElseIf size1 <> 0 And size3 <> 0 And size4 = 0 Then
            ' With only size4 zero, the three left verticals and the three right verticals are
            ' drawn at full height, and only the outer width/4 edge joins them, so no middle or
            ' inner top edge appears.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width * 5 / 12), leftx + CSng(length / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24 + 2.0#), lefty + CSng(width / 4))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 16), lefty + CSng(width * 5 / 12), leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width / 4))

            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width / 4), leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))


        ElseIf size1 = 0 And size3 = 0 And size4 <> 0 Then
            ' With size1 and size3 zero, two full-height verticals at length/24 and 7*length/24
            ' form a closed-top box, and two horizontals 2 units apart cross it at 7*width/24.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width / 4), leftx + CSng(length / 24), lefty + CSng(width / 4))

            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24), leftx + CSng(length / 24), lefty + CSng(width * 7 / 24))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 7 / 24 + 2.0#), leftx + CSng(length / 24), lefty + CSng(width * 7 / 24 + 2.0#))

        ElseIf size1 = 0 And size3 <> 0 And size4 = 0 Then
            ' With size1 and size4 zero, the three left verticals stay separate and one polyline
            ' runs along width/4 from length/48 to 7*length/24 and down the right side.
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 48), lefty + CSng(width * 5 / 12), leftx + CSng(length / 48), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length / 24 + 2.0#), lefty + CSng(width * 5 / 12), leftx + CSng(length / 24 + 2.0#), lefty + CSng(width / 4))

            pts4c1 = New PointF(leftx + CSng(length / 48), lefty + CSng(width / 4))
            pts4c2 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            pts4c3 = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12))
            pts4c = {pts4c1, pts4c2, pts4c3}
            g.DrawLines(Pens.Yellow, pts4c)

        ElseIf size1 <> 0 And size3 = 0 And size4 = 0 Then
            ' The mirror of the previous case: the three right verticals stay separate and one
            ' polyline runs along width/4 from 5*length/16 back to length/24 and down the left
            ' side.
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 5 / 16), lefty + CSng(width * 5 / 12), leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            g.DrawLine(Pens.Yellow, leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width * 5 / 12), leftx + CSng(length * 7 / 24 - 2.0#), lefty + CSng(width / 4))

            pts4c1 = New PointF(leftx + CSng(length * 5 / 16), lefty + CSng(width / 4))
            pts4c2 = New PointF(leftx + CSng(length / 24), lefty + CSng(width / 4))
            pts4c3 = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 5 / 12))
            pts4c = {pts4c1, pts4c2, pts4c3}
            g.DrawLines(Pens.Yellow, pts4c)

        ElseIf size1 = 0 And size3 = 0 And size4 = 0 Then
            ' With all three sizes zero, only the middle outline's span (length/24 to 7*length/24)
            ' is drawn, with its top at width/4, as a single bottom-open rectangle.
            Dim pts5a, pts5b, pts5c, pts5d As PointF
            pts5a = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width * 5 / 12))
            pts5b = New PointF(leftx + CSng(length * 7 / 24), lefty + CSng(width / 4))
            pts5c = New PointF(leftx + CSng(length / 24), lefty + CSng(width / 4))
            pts5d = New PointF(leftx + CSng(length / 24), lefty + CSng(width * 5 / 12))
            pts4c = {pts5a, pts5b, pts5c, pts5d}
            g.DrawLines(Pens.Yellow, pts4c)
        End If

    End Sub


#End Region


#End Region

End Class
