' The grid recognition (轴网识别) that 069 CADIntoLibIxreVik's axis conversion (AxisFrom.AxisChanglehs) hands the
' graphics of the drawing's axis-line and axis-sign layers to, written from that caller and from what AxisChangeClass
' reads of its results; the tree lacks it. The steps follow the drawing-canvas version of the same recognition
' (CADChangeAxisClass2 with AxisFrom's sign reading): the lines and arcs of the axis-line layers become axis lines
' (ComponentLib.line / Arcline), a circle of the sign layers with a text at its middle becomes an axis sign (zfSign)
' with its leader, each sign is hung on the axis line (or arc) it marks, and the lines are grouped by direction.
Imports CadLib

Namespace Global.RebarChange
    Public Class Axischange
        ''' <summary>The graphics of the axis-line layers.</summary>
        Private zlGraphicsCol As Collection
        ''' <summary>The graphics of the axis-sign layers (circles, texts, leaders).</summary>
        Private zfGraphicsCol As Collection

        Public Sub InitInfo(ByVal zlGraphicsCol As Collection, ByVal zfGraphicsCol As Collection)
            Me.zlGraphicsCol = zlGraphicsCol
            Me.zfGraphicsCol = zfGraphicsCol
        End Sub

        ''' <summary>
        ''' Recognises the axes. Gives, by position: (0) a Collection of the groups (ArrayList of at least two lines
        ''' parallel to each other), (1) an ArrayList of the lines parallel to no other, (2) a Collection of the groups of
        ''' concentric arcs (ArrayList), (3) an ArrayList of the arcs with no concentric partner. Each line and arc carries
        ''' the signs hung on it (zfsign, Nothing when none).
        ''' </summary>
        Public Function AxisChangeMain() As List(Of Object)
            Dim lines As New List(Of ComponentLib.line)
            Dim arcs As New List(Of ComponentLib.Arcline)
            If zlGraphicsCol IsNot Nothing Then
                For Each obj As GraphicsBlock In zlGraphicsCol
                    ReadAxisLine(obj, lines, arcs)
                Next
            End If

            Dim circles As New List(Of ComponentLib.ArcShape)
            Dim texts As New List(Of ComponentLib.zftext)
            Dim leaders As New List(Of LineShape)
            If zfGraphicsCol IsNot Nothing Then
                For Each obj As GraphicsBlock In zfGraphicsCol
                    ReadSignPart(obj, circles, texts, leaders)
                Next
            End If
            Dim signs As List(Of ComponentLib.zfSign) = MakeSigns(JoinCircles(circles), texts, leaders)

            ' the signs left by the lines are tried on the arcs
            Dim leaveSigns As New List(Of ComponentLib.zfSign)
            For Each sign As ComponentLib.zfSign In signs
                If Not SignToLine(sign, lines) Then leaveSigns.Add(sign)
            Next
            For Each sign As ComponentLib.zfSign In leaveSigns
                SignToArc(sign, arcs)
            Next

            Dim lineGroupCol As New Collection
            Dim noGroupLeList As New ArrayList
            GroupLines(lines, lineGroupCol, noGroupLeList)
            Dim arcGroupCol As New Collection
            Dim noGroupArcList As New ArrayList
            GroupArcs(arcs, arcGroupCol, noGroupArcList)
            Return New List(Of Object) From {lineGroupCol, noGroupLeList, arcGroupCol, noGroupArcList}
        End Function

        ''' <summary>A polyline gives one axis line per segment, an arc one axis arc; union blocks are walked.</summary>
        Private Sub ReadAxisLine(ByVal obj As GraphicsBlock, ByVal lines As List(Of ComponentLib.line), ByVal arcs As List(Of ComponentLib.Arcline))
            If TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
                If ps Is Nothing Then Return
                For d As Integer = 0 To ps.Length - 2
                    Dim le As New ComponentLib.line
                    le.linept0 = ps(d)
                    le.linept1 = ps(d + 1)
                    lines.Add(le)
                Next
            ElseIf TypeOf obj Is ArcBlock Then
                Dim arc As New ComponentLib.Arcline
                arc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                arc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                arc.StartAngle = 360 - CType(obj, ArcBlock).EndAng
                arc.EndAngle = 360 - CType(obj, ArcBlock).StartAng
                arcs.Add(arc)
            ElseIf TypeOf obj Is UnionBlock Then
                For Each part As GraphicsBlock In CType(obj, UnionBlock).data
                    ReadAxisLine(part, lines, arcs)
                Next
            End If
        End Sub

        ''' <summary>Sorts the sign layers' objects into arcs (of the circles), texts and leader segments.</summary>
        Private Sub ReadSignPart(ByVal obj As GraphicsBlock, ByVal circles As List(Of ComponentLib.ArcShape), ByVal texts As List(Of ComponentLib.zftext), ByVal leaders As List(Of LineShape))
            If TypeOf obj Is EllipseBlock OrElse TypeOf obj Is ArcBlock Then
                Dim circle As New ComponentLib.ArcShape
                circle.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                circle.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                circle.StartAngle = 0
                circle.EndAngle = 360
                If TypeOf obj Is ArcBlock Then
                    circle.StartAngle = 360 - CType(obj, ArcBlock).EndAng
                    circle.EndAngle = 360 - CType(obj, ArcBlock).StartAng
                End If
                circles.Add(circle)
            ElseIf TypeOf obj Is TextObjectBlock Then
                Dim t As TextObjectBlock = CType(obj, TextObjectBlock)
                If String.IsNullOrEmpty(t.TextStr) Then Return
                Dim txt As New ComponentLib.zftext
                txt.zfpt = New PointDouble(t.X, t.Y)
                ' the middle of the text's box; a text without a box has its anchor only
                If t.DblMbr.XMax > t.DblMbr.XMin Then
                    txt.mbrzpt = ComponentMath.GetOriginPtByMbr(t.DblMbr)
                Else
                    txt.mbrzpt = txt.zfpt
                End If
                txt.zfstr = t.TextStr.Trim()
                texts.Add(txt)
            ElseIf TypeOf obj Is PolyLineBlock Then
                Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
                If ps Is Nothing Then Return
                For d As Integer = 0 To ps.Length - 2
                    Dim seg As New LineShape
                    seg.Pt1 = ps(d)
                    seg.pt2 = ps(d + 1)
                    leaders.Add(seg)
                Next
            ElseIf TypeOf obj Is UnionBlock Then
                For Each part As GraphicsBlock In CType(obj, UnionBlock).data
                    ReadSignPart(part, circles, texts, leaders)
                Next
            End If
        End Sub

        ''' <summary>The arcs of the sign layers about one centre with one radius that close the circle (a circle of
        ''' the drawing may come in two halves) make one circle; arcs that leave it open are no circle.</summary>
        Private Function JoinCircles(ByVal arcs As List(Of ComponentLib.ArcShape)) As List(Of ComponentLib.ArcShape)
            Dim circles As New List(Of ComponentLib.ArcShape)
            Dim rest As New List(Of ComponentLib.ArcShape)(arcs)
            While rest.Count > 0
                Dim seed As ComponentLib.ArcShape = rest(0)
                Dim same = rest.Where(Function(a) ComponentMath.IsSamePoint(a.OriginPt, seed.OriginPt) AndAlso Math.Abs(a.Radius - seed.Radius) <= 1).ToList()   ' radius within 1: chosen here
                rest.RemoveAll(Function(a) same.Contains(a))
                If same.Sum(Function(a) a.EndAngle - a.StartAngle) >= 359.99 Then   ' a full circle, less rounding: chosen here
                    seed.StartAngle = 0
                    seed.EndAngle = 360
                    circles.Add(seed)
                End If
            End While
            Return circles
        End Function

        ''' <summary>
        ''' A circle with a text whose middle lies in it is a sign (the text nearest the centre wins, and serves one
        ''' circle only); its leader starts at a segment with an end in the circle and runs on through the segments joined
        ''' end to end. Signs at the same point with the same label are kept once.
        ''' </summary>
        Private Function MakeSigns(ByVal circles As List(Of ComponentLib.ArcShape), ByVal texts As List(Of ComponentLib.zftext), ByVal leaders As List(Of LineShape)) As List(Of ComponentLib.zfSign)
            Dim signs As New List(Of ComponentLib.zfSign)
            For Each circle As ComponentLib.ArcShape In circles
                Dim index As Integer = -1
                Dim d As Double = 0
                For i As Integer = 0 To texts.Count - 1
                    If ComponentMath.CalcDistance(texts(i).mbrzpt, circle.OriginPt) <= circle.Radius + 1 Then
                        Dim d1 As Double = ComponentMath.CalcDistance(texts(i).mbrzpt, circle.OriginPt)
                        If index < 0 OrElse d1 < d Then
                            index = i
                            d = d1
                        End If
                    End If
                Next
                If index < 0 Then Continue For
                Dim sign As New ComponentLib.zfSign
                sign.origpt = circle.OriginPt
                sign.r = circle.Radius
                sign.zftext = texts(index)
                texts.RemoveAt(index)
                GetSignLine(sign, leaders)
                If signs.Any(Function(s) ComponentMath.IsSamePoint(s.origpt, sign.origpt) AndAlso s.zftext.zfstr = sign.zftext.zfstr) Then Continue For
                signs.Add(sign)
            Next
            Return signs
        End Function

        Private Sub GetSignLine(ByRef sign As ComponentLib.zfSign, ByVal leaders As List(Of LineShape))
            Dim pts As New List(Of PointDouble)
            For i As Integer = 0 To leaders.Count - 1
                If ComponentMath.CalcDistance(sign.origpt, leaders(i).Pt1) <= sign.r + 1 Then
                    pts.Add(leaders(i).Pt1) : pts.Add(leaders(i).pt2)
                ElseIf ComponentMath.CalcDistance(sign.origpt, leaders(i).pt2) <= sign.r + 1 Then
                    pts.Add(leaders(i).pt2) : pts.Add(leaders(i).Pt1)
                Else
                    Continue For
                End If
                leaders.RemoveAt(i)
                Exit For
            Next
            If pts.Count = 0 Then Return
            Dim found As Boolean = True
            While found
                found = False
                Dim last As PointDouble = pts(pts.Count - 1)
                For i As Integer = 0 To leaders.Count - 1
                    If ComponentMath.IsSamePoint(last, leaders(i).Pt1) Then
                        pts.Add(leaders(i).pt2)
                    ElseIf ComponentMath.IsSamePoint(last, leaders(i).pt2) Then
                        pts.Add(leaders(i).Pt1)
                    Else
                        Continue For
                    End If
                    leaders.RemoveAt(i)
                    found = True
                    Exit For
                Next
            End While
            sign.lines = pts.ToArray()
        End Sub

        ''' <summary>
        ''' Hangs a sign on the axis line it marks: a sign with a leader on the line whose carrier the leader's far end
        ''' lies on (within 10), else on the line whose carrier passes through the circle (within two radii); the nearest
        ''' carrier wins, and between carriers alike (within 2) the line with the end nearest the sign.
        ''' </summary>
        Private Function SignToLine(ByVal sign As ComponentLib.zfSign, ByVal lines As List(Of ComponentLib.line)) As Boolean
            Dim pt As PointDouble = sign.origpt
            Dim tolerance As Double = sign.r * 2
            If sign.lines IsNot Nothing AndAlso sign.lines.Length >= 2 Then
                pt = sign.lines(sign.lines.Length - 1)
                tolerance = 10   ' chosen here
            End If
            Dim best As Integer = -1
            Dim bestDist As Double = 0, bestEnd As Double = 0
            For i As Integer = 0 To lines.Count - 1
                Dim le As ComponentLib.line = lines(i)
                Dim dist As Double = ComponentMath.GetPtToLine(le.linept0, le.linept1, pt)
                If dist > tolerance Then Continue For
                Dim endDist As Double = Math.Min(ComponentMath.CalcDistance(le.linept0, pt), ComponentMath.CalcDistance(le.linept1, pt))
                If best < 0 OrElse (Math.Abs(bestDist - dist) < 2 AndAlso endDist < bestEnd) OrElse (Math.Abs(bestDist - dist) >= 2 AndAlso dist < bestDist) Then   ' ties within 2: chosen here
                    best = i
                    bestDist = dist
                    bestEnd = endDist
                End If
            Next
            If best < 0 Then Return False
            Dim target As ComponentLib.line = lines(best)
            AddSign(target.zfsign, sign)
            target.count = target.zfsign.Length
            lines(best) = target
            Return True
        End Function

        ''' <summary>Hangs a sign on the axis arc whose circle passes by it (within three radii), next to one of its ends.</summary>
        Private Sub SignToArc(ByVal sign As ComponentLib.zfSign, ByVal arcs As List(Of ComponentLib.Arcline))
            Dim pt As PointDouble = sign.origpt
            If sign.lines IsNot Nothing AndAlso sign.lines.Length >= 2 Then pt = sign.lines(sign.lines.Length - 1)
            Dim best As Integer = -1
            Dim bestDist As Double = 0
            For i As Integer = 0 To arcs.Count - 1
                Dim arc As ComponentLib.Arcline = arcs(i)
                If Math.Abs(ComponentMath.CalcDistance(pt, arc.OriginPt) - arc.Radius) >= sign.r * 3 Then Continue For
                Dim ends() As PointDouble = Nothing
                ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, ends)
                Dim dist As Double = Math.Min(ComponentMath.CalcDistance(pt, ends(0)), ComponentMath.CalcDistance(pt, ends(1)))
                If dist >= sign.r * 3 Then Continue For
                If best < 0 OrElse dist < bestDist Then
                    best = i
                    bestDist = dist
                End If
            Next
            If best < 0 Then Return
            Dim target As ComponentLib.Arcline = arcs(best)
            AddSign(target.zfsign, sign)
            target.count = target.zfsign.Length
            arcs(best) = target
        End Sub

        Private Shared Sub AddSign(ByRef zfsign() As ComponentLib.zfSign, ByVal sign As ComponentLib.zfSign)
            If zfsign Is Nothing OrElse zfsign.Length = 0 Then
                ReDim zfsign(0)
            Else
                ReDim Preserve zfsign(zfsign.Length)
            End If
            zfsign(zfsign.Length - 1) = sign
        End Sub

        ''' <summary>Lines parallel to the first line left form a group with it (sorted across their direction); a line
        ''' parallel to no other stands alone.</summary>
        Private Sub GroupLines(ByVal lines As List(Of ComponentLib.line), ByVal lineGroupCol As Collection, ByVal noGroupLeList As ArrayList)
            Dim rest As New List(Of ComponentLib.line)(lines)
            Dim comp As New ComponentLib.myReverserClass1
            While rest.Count > 0
                Dim seed As ComponentLib.line = rest(0)
                rest.RemoveAt(0)
                Dim grp As New ArrayList From {seed}
                Dim i As Integer = 0
                While i < rest.Count
                    If ComponentMath.IsParallel(seed.linept0, seed.linept1, rest(i).linept0, rest(i).linept1) Then
                        grp.Add(rest(i))
                        rest.RemoveAt(i)
                    Else
                        i += 1
                    End If
                End While
                If grp.Count > 1 Then
                    grp.Sort(comp)
                    lineGroupCol.Add(grp)
                Else
                    noGroupLeList.Add(seed)
                End If
            End While
        End Sub

        ''' <summary>Arcs about the same centre form a group; an arc with no concentric partner stands alone.</summary>
        Private Sub GroupArcs(ByVal arcs As List(Of ComponentLib.Arcline), ByVal arcGroupCol As Collection, ByVal noGroupArcList As ArrayList)
            Dim rest As New List(Of ComponentLib.Arcline)(arcs)
            While rest.Count > 0
                Dim seed As ComponentLib.Arcline = rest(0)
                rest.RemoveAt(0)
                Dim grp As New ArrayList From {seed}
                Dim i As Integer = 0
                While i < rest.Count
                    If ComponentMath.IsSamePoint(seed.OriginPt, rest(i).OriginPt) Then
                        grp.Add(rest(i))
                        rest.RemoveAt(i)
                    Else
                        i += 1
                    End If
                End While
                If grp.Count > 1 Then
                    arcGroupCol.Add(grp)
                Else
                    noGroupArcList.Add(seed)
                End If
            End While
        End Sub
    End Class
End Namespace
