' Splits each member of UnioObj at the points where it meets obj and returns the pieces that lie
' outside Path as new line and arc graphics. The method branches on whether obj is a polyline, a
' UnionBlock of lines and arcs, or an arc. In every branch a member is seeded with its own two end
' points, intersection points lying on both shapes are appended, and OrderLine or OrderArc
' arranges them along the member. Each consecutive pair is judged by a midpoint: a piece on obj's
' outline is kept only when IsLineOver is True, a piece inside Path is dropped, and any other
' piece is kept. Kept pairs are merged by UnionLine or UnionArc, built by
' LayerObjectClass.ConstructGraphy and appended to the ByRef arrays.
Imports System.Data.SqlServerCe
Imports System.Math
Imports CadLib

Partial Public Class OverlayClass
     ''' <summary>
     ''' UnioObj.data is read with a 1-based index, and any member that is not a PolyLineBlock is
     ''' cast to ArcBlock. Line members are used only through ps(0) and ps(1). LineObjs and ArcObjs
     ''' come back as Nothing when no piece is kept.
     ''' </summary>
     Public Shared Sub UnionNotOverLayGraphy(ByVal UnioObj As UnionBlock, ByVal obj As GraphicsBlock, ByVal Path As Drawing2D.GraphicsPath, ByVal IsLineOver As Boolean, ByRef LineObjs() As PolyLineBlock, ByRef ArcObjs() As ArcBlock)
        ' With obj Nothing the method returns before the reset below, so LineObjs and ArcObjs keep
        ' whatever the caller passed in.
        If obj Is Nothing Then Exit Sub
        ' Both outputs start empty and grow by one element for each kept piece, so callers must
        ' test them for Nothing rather than for length zero.
        LineObjs = Nothing
        ArcObjs = Nothing

        If TypeOf obj Is PolyLineBlock Then

            Dim Obj2 As GraphicsBlock
            ' The full vertex list of obj is used here, so every segment of the polyline obj is
            ' tested against each member.
            Dim LinePs() As PointDouble = CType(obj, PolyLineBlock).ps
            ' The outputs are already Nothing at this point, so a polyline without points returns
            ' no pieces at all.
            If LinePs Is Nothing Then Exit Sub
            Obj2 = Nothing


            ' Members of UnioObj are visited in order, and results from all of them go into the
            ' same two output arrays.
            For i As Integer = 1 To UnioObj.data.Count
                Obj2 = CType(UnioObj.data(i), GraphicsBlock)

                If TypeOf Obj2 Is PolyLineBlock Then
                    Dim Cross() As PointDouble
                    Dim IntersecPt As PointDouble
                    ' Cross starts with the member's own end points, so after ordering, its
                    ' consecutive pairs cover the member from end to end.
                    ReDim Cross(1)
                    Cross(0) = CType(Obj2, PolyLineBlock).ps(0)
                    Cross(1) = CType(Obj2, PolyLineBlock).ps(1)

                    For j As Integer = 0 To LinePs.Length - 2

                        IntersecPt = ComponentMath.GetTowLineIntersecPt(CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1), LinePs(j), LinePs(j + 1))

                        ' A segment of obj that does not meet the member gives an empty point and
                        ' adds nothing.
                        If ComponentMath.IsPtDblNothing(IntersecPt) Then Continue For
                        ' A hit on one of the member's end points is skipped because that point is
                        ' already in Cross; adding it again would create a zero-length piece.
                        If ComponentMath.IsSamePoint(IntersecPt, Cross(0)) Or ComponentMath.IsSamePoint(IntersecPt, Cross(1)) Then Continue For

                        ' ReDim Preserve with the current length as the upper bound adds exactly
                        ' one slot at the end. For example, a length of 2 becomes 3, and the new
                        ' point goes to index 2.
                        ReDim Preserve Cross(Cross.Length)
                        Cross(Cross.Length - 1) = IntersecPt
                    Next


                    ' The pieces below are formed from neighbouring entries, so they depend on
                    ' OrderLine leaving Cross in sequence between ps(0) and ps(1). If Cross comes
                    ' back as Nothing, the member is skipped.
                    OrderLine(Cross, CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1))
                    If Cross Is Nothing Then Continue For
                    Dim MidPt As PointF = Nothing
                    Dim newLinePts() As PointDouble = Nothing


                    ' With n ordered points there are n - 1 pieces. For example, (0,0), (4,0) and
                    ' (10,0) give the pieces (0,0)-(4,0) and (4,0)-(10,0).
                    For k As Integer = 0 To Cross.Length - 2
                        ' The midpoint is taken in single precision because Path.IsVisible takes a
                        ' PointF. For the pieces above, the midpoints are (2,0) and (7,0).
                        MidPt.X = CSng(Cross(k).X + Cross(k + 1).X) / 2.0F
                        MidPt.Y = CSng(Cross(k).Y + Cross(k + 1).Y) / 2.0F

                        ' A piece whose midpoint lies on obj's outline is kept only when
                        ' IsLineOver is True. Otherwise a piece whose midpoint is inside Path is
                        ' dropped, and every other piece is kept. For example, if (2,0) is inside
                        ' Path and (7,0) is not, only (4,0)-(10,0) survives.
                        If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                            If IsLineOver = False Then Continue For
                        ElseIf Path.IsVisible(MidPt) Then
                            Continue For
                        End If

                        ' newLinePts holds kept pieces as start/end pairs. ReDim(1) gives the
                        ' first two slots, and each ReDim Preserve to Length + 1 adds two more, so
                        ' a length of 2 becomes 4 and the new pair fills indices 2 and 3.
                        If newLinePts Is Nothing Then
                            ReDim newLinePts(1)
                        Else
                            ReDim Preserve newLinePts(newLinePts.Length + 1)
                        End If

                        newLinePts(newLinePts.Length - 2) = Cross(k)
                        newLinePts(newLinePts.Length - 1) = Cross(k + 1)

                    Next

                    ' When no piece of this member survives, it contributes nothing and the loop
                    ' moves to the next member.
                    If newLinePts Is Nothing Then Continue For

                    '------Union
                    Dim Linept2() As PointDouble = Nothing
                    ' UnionLine merges the kept pairs into Linept2, which is read two points at a
                    ' time to give one line per pair.
                    UnionLine(newLinePts, Linept2)

                    For m As Integer = 0 To Linept2.Length - 1 Step 2

                        If LineObjs Is Nothing Then
                            ReDim LineObjs(0)
                        Else
                            ReDim Preserve LineObjs(LineObjs.Length)
                        End If

                        ' Each merged pair becomes a new two-point line graphic appended to
                        ' LineObjs.
                        LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(Linept2(m), Linept2(m + 1))
                    Next

                Else
                    ' For an arc member, the centre and radius are both derived from its bounding
                    ' rectangle, DblMbr.
                    Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                    Dim OriginPt_Radius As Double = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                    Dim LineEndPt As PointDouble = Nothing
                    Dim LineStartPt As PointDouble = Nothing

                    ' Both angles are mirrored by subtracting them from 360 and are then passed
                    ' end first. For example, StartAng 30 and EndAng 120 give EndAng 240 and
                    ' StartAng 330 here.
                    Dim EndAng As Double = 360 - CType(Obj2, ArcBlock).EndAng
                    Dim StartAng As Double = 360 - CType(Obj2, ArcBlock).StartAng

                    LineEndPt = ComponentMath.GetExtendPt(OriginPt, EndAng, OriginPt_Radius)
                    LineStartPt = ComponentMath.GetExtendPt(OriginPt, StartAng, OriginPt_Radius)
                    ' Cross2 is seeded with the arc's two end points, in the same way Cross is
                    ' seeded for lines.
                    Dim Cross2() As PointDouble = New PointDouble() {LineEndPt, LineStartPt}

                    If Cross2 Is Nothing Then Continue For
                    Dim Cross() As PointDouble

                    For J As Integer = 0 To LinePs.Length - 2
                        Cross = Nothing
                        ' Cross is cleared before each call, so it holds only the candidates for
                        ' the current segment of obj.
                        Call ComponentMath.GetArcLineIntersectPt(LinePs(J), LinePs(J + 1), OriginPt, OriginPt_Radius, EndAng, StartAng, Cross) '求線段與圓弧交點


                        ' Candidates are considered only when the call returns at least two
                        ' points.
                        If Cross IsNot Nothing AndAlso Cross.Length >= 2 Then
                            For k As Integer = 0 To Cross.Length - 1
                                ' A candidate is added only if it lies within the arc's angular
                                ' span and within the segment, and does not coincide with either
                                ' arc end point.
                                If ComponentMath.IsBreakArc(OriginPt, OriginPt_Radius, 360 - CType(Obj2, ArcBlock).EndAng, 360 - CType(Obj2, ArcBlock).StartAng, Cross(k)) Then
                                    If Not ComponentMath.IsBreakLine(LinePs(J), LinePs(J + 1), Cross(k)) Then Continue For
                                    If ComponentMath.IsSamePoint(Cross(k), Cross2(0)) Or ComponentMath.IsSamePoint(Cross(k), Cross2(1)) Then Continue For

                                    ReDim Preserve Cross2(Cross2.Length)
                                    Cross2(Cross2.Length - 1) = Cross(k)
                                End If
                            Next

                            ' Ordering, splitting and emission sit inside the segment loop. They
                            ' run once for each segment that passes the test above, using all
                            ' points gathered in Cross2 so far.
                            OrderArc(Cross2, CType(Obj2, ArcBlock))
                            If Cross2 Is Nothing Then Continue For

                            Dim MidPt As PointF = Nothing
                            Dim newLinePts() As PointDouble = Nothing

                            For k As Integer = 0 To Cross2.Length - 2
                                ' Here the test point is the straight-line midpoint of the two
                                ' break points, not a point on the arc.
                                MidPt.X = CSng(Cross2(k).X + Cross2(k + 1).X) / 2.0F
                                MidPt.Y = CSng(Cross2(k).Y + Cross2(k + 1).Y) / 2.0F

                                If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                                    If IsLineOver = False Then Continue For
                                ElseIf Path.IsVisible(MidPt) Then
                                    Continue For
                                End If

                                If newLinePts Is Nothing Then
                                    ReDim newLinePts(1)
                                Else
                                    ReDim Preserve newLinePts(newLinePts.Length + 1)
                                End If

                                newLinePts(newLinePts.Length - 2) = Cross2(k)
                                newLinePts(newLinePts.Length - 1) = Cross2(k + 1)

                            Next

                            If newLinePts Is Nothing Then Continue For
                            Dim Angs() As Double = Nothing
                            ' UnionArc merges the kept point pairs about OriginPt and returns
                            ' angle pairs in Angs, which are read two at a time.
                            UnionArc(newLinePts, OriginPt, Angs)

                            For k As Integer = 0 To Angs.Length - 1 Step 2
                                If ArcObjs Is Nothing Then
                                    ReDim ArcObjs(0)
                                Else
                                    ReDim Preserve ArcObjs(ArcObjs.Length)
                                End If

                                ' Each angle pair becomes a new arc on the member's own circle,
                                ' with the same centre and radius as the member.
                                ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(OriginPt, OriginPt_Radius, Angs(k), Angs(k + 1))
                            Next
                        End If
                    Next

                End If
            Next

        ElseIf TypeOf obj Is UnionBlock Then

            ' When obj is a UnionBlock, every member of UnioObj is tested against every member of
            ' obj.
            For i As Integer = 1 To UnioObj.data.Count
                Dim Obj2 As GraphicsBlock = CType(UnioObj.data(i), GraphicsBlock)
                ' Empty entries in UnioObj are skipped.
                If Obj2 Is Nothing Then Continue For

                If TypeOf Obj2 Is PolyLineBlock Then


                    '---------------線與線----------------------
                    Dim Cross() As PointDouble
                    Dim IntersecPt As PointDouble
                    ' The seeds stay at indices 0 and 1, because later points are only appended.
                    ' This is why Cross(0) and Cross(1) can still serve as the member's segment
                    ' further down.
                    ReDim Cross(1)
                    Cross(0) = CType(Obj2, PolyLineBlock).ps(0)
                    Cross(1) = CType(Obj2, PolyLineBlock).ps(1)
                    Dim Obj3 As GraphicsBlock = Nothing

                    For j As Integer = 1 To CType(obj, UnionBlock).data.Count
                        Obj3 = CType(CType(obj, UnionBlock).data(j), GraphicsBlock)
                        If TypeOf Obj3 Is PolyLineBlock Then
                            ' Only the first segment, ps(0) to ps(1), of each line in obj is
                            ' intersected.
                            IntersecPt = ComponentMath.GetTowLineIntersecPt(CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1), CType(Obj3, PolyLineBlock).ps(0), CType(Obj3, PolyLineBlock).ps(1))
                            If ComponentMath.IsPtDblNothing(IntersecPt) Then Continue For
                            If ComponentMath.IsSamePoint(IntersecPt, Cross(0)) Or ComponentMath.IsSamePoint(IntersecPt, Cross(1)) Then Continue For

                            ReDim Preserve Cross(Cross.Length)
                            Cross(Cross.Length - 1) = IntersecPt
                        Else
                            '-------線與圓----------
                            Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj3.DblMbr)
                            Dim OriginPt_Radius As Double = ComponentMath.GetRadiusByMbr(Obj3.DblMbr)
                            Dim Cross2() As PointDouble = Nothing

                            ' The arc angles of obj's member are mirrored from 360, as in the
                            ' other branches, before the line-arc intersection.
                            Dim EndAng As Double = 360 - CType(Obj3, ArcBlock).EndAng
                            Dim StartAng As Double = 360 - CType(Obj3, ArcBlock).StartAng

                            Call ComponentMath.GetArcLineIntersectPt(CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1), OriginPt, OriginPt_Radius, EndAng, StartAng, Cross2) '求線段與圓弧交點

                            If Cross2 IsNot Nothing AndAlso Cross2.Length >= 2 Then
                                For k As Integer = 0 To Cross2.Length - 1
                                    If ComponentMath.IsBreakArc(OriginPt, OriginPt_Radius, 360 - CType(Obj3, ArcBlock).EndAng, 360 - CType(Obj3, ArcBlock).StartAng, Cross2(k)) Then
                                        ' A candidate must lie on the member line, which is read
                                        ' from the unchanged seeds Cross(0) and Cross(1), and must
                                        ' not repeat either end point.
                                        If Not ComponentMath.IsBreakLine(Cross(0), Cross(1), Cross2(k)) Then Continue For
                                        If ComponentMath.IsSamePoint(Cross2(k), Cross(0)) Or ComponentMath.IsSamePoint(Cross2(k), Cross(1)) Then Continue For

                                        ReDim Preserve Cross(Cross.Length)
                                        Cross(Cross.Length - 1) = Cross2(k)
                                    End If
                                Next
                            End If
                        End If

                    Next

                    ' From here the steps match the polyline branch: order the points, test each
                    ' piece's midpoint, merge the kept pairs and emit lines.
                    OrderLine(Cross, CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1))
                    If Cross Is Nothing Then Continue For

                    Dim MidPt As PointF = Nothing
                    Dim newLinePts() As PointDouble = Nothing
                    ' Pieces run between neighbouring ordered points, and each is judged by its
                    ' single-precision midpoint as above.
                    For m As Integer = 0 To Cross.Length - 2
                        MidPt.X = CSng(Cross(m).X + Cross(m + 1).X) / 2.0F
                        MidPt.Y = CSng(Cross(m).Y + Cross(m + 1).Y) / 2.0F

                        If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                            If IsLineOver = False Then Continue For
                        ElseIf Path.IsVisible(MidPt) Then
                            Continue For
                        End If

                        If newLinePts Is Nothing Then
                            ReDim newLinePts(1)
                        Else
                            ReDim Preserve newLinePts(newLinePts.Length + 1)
                        End If

                        newLinePts(newLinePts.Length - 2) = Cross(m)
                        newLinePts(newLinePts.Length - 1) = Cross(m + 1)

                    Next

                    If newLinePts Is Nothing Then Continue For

                    '------Union
                    Dim Linept2() As PointDouble = Nothing
                    UnionLine(newLinePts, Linept2)

                    For m As Integer = 0 To Linept2.Length - 1 Step 2

                        If LineObjs Is Nothing Then
                            ReDim LineObjs(0)
                        Else
                            ReDim Preserve LineObjs(LineObjs.Length)
                        End If

                        LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(Linept2(m), Linept2(m + 1))
                    Next
                Else
                    Dim Obj4 As GraphicsBlock = Nothing
                    '-----------圓-與圓----------
                    Dim CrossArcPts() As PointDouble = New PointDouble(1) {}

                    Dim Arcortr As PointDouble
                    ' The arc centre is the midpoint of its bounding rectangle, and the radius is
                    ' half its width. For example, XMin 2 and XMax 8 give a centre X of 5 and a
                    ' radius of 3.
                    Arcortr.X = (CType(Obj2, ArcBlock).DblMbr.XMax + CType(Obj2, ArcBlock).DblMbr.XMin) / 2.0
                    Arcortr.Y = (CType(Obj2, ArcBlock).DblMbr.YMax + CType(Obj2, ArcBlock).DblMbr.YMin) / 2.0
                    Dim ArcRadius As Double = Abs((CType(Obj2, ArcBlock).DblMbr.XMax - CType(Obj2, ArcBlock).DblMbr.XMin) / 2.0)

                    Dim LineEndPt As PointDouble = Nothing
                    Dim LineStartPt As PointDouble = Nothing
                    ' The mirrored angles are kept here and reused for the end points and the
                    ' intersection calls that follow.
                    Dim LineEndAng As Double = 360 - CType(Obj2, ArcBlock).EndAng
                    Dim LineStartAng As Double = 360 - CType(Obj2, ArcBlock).StartAng

                    LineEndPt = ComponentMath.GetExtendPt(Arcortr, LineEndAng, ArcRadius)
                    LineStartPt = ComponentMath.GetExtendPt(Arcortr, LineStartAng, ArcRadius)

                    CrossArcPts(0) = LineEndPt
                    ' CrossArcPts is seeded with the arc's end points, so the ordered list spans
                    ' the whole arc.
                    CrossArcPts(1) = LineStartPt

                    If CrossArcPts Is Nothing Then Continue For

                    Dim Arcortr2 As PointDouble
                    Dim ArcRadius2 As Double
                    Dim Cross() As PointDouble
                    ' Every member of obj, whether line or arc, can add break points to
                    ' CrossArcPts.
                    For j As Integer = 1 To CType(obj, UnionBlock).data.Count
                        Obj4 = CType(CType(obj, UnionBlock).data(j), GraphicsBlock)

                        If TypeOf Obj4 Is PolyLineBlock Then
                            '-----------圓-與線-------------------
                            Dim LinePs() As PointDouble = CType(Obj4, PolyLineBlock).ps
                            ' An element of obj without points is skipped, and the next element
                            ' is tested.
                            If LinePs Is Nothing Then Continue For

                            For k As Integer = 0 To LinePs.Length - 2
                                Cross = Nothing
                                ' Each segment of the line in obj is intersected with the arc in
                                ' turn, and Cross is cleared before each call.
                                ComponentMath.GetArcLineIntersectPt(LinePs(k), LinePs(k + 1), Arcortr, ArcRadius, LineEndAng, LineStartAng, Cross)

                                If Cross IsNot Nothing AndAlso Cross.Length >= 2 Then
                                    For m2 As Integer = 0 To Cross.Length - 1
                                        ' A candidate is added only if it is on the arc's span and
                                        ' on the segment, and differs from both arc end points.
                                        If ComponentMath.IsBreakArc(Arcortr, ArcRadius, 360 - CType(Obj2, ArcBlock).EndAng, 360 - CType(Obj2, ArcBlock).StartAng, Cross(m2)) Then
                                            If Not ComponentMath.IsBreakLine(LinePs(k), LinePs(k + 1), Cross(m2)) Then Continue For
                                            If ComponentMath.IsSamePoint(Cross(m2), CrossArcPts(0)) Or ComponentMath.IsSamePoint(Cross(m2), CrossArcPts(1)) Then Continue For

                                            ReDim Preserve CrossArcPts(CrossArcPts.Length)
                                            CrossArcPts(CrossArcPts.Length - 1) = Cross(m2)
                                        End If
                                    Next
                                End If
                            Next

                        Else
                            '----------------圓與圓------------------------
                            Arcortr2.X = (CType(Obj4, ArcBlock).DblMbr.XMax + CType(Obj4, ArcBlock).DblMbr.XMin) / 2
                            Arcortr2.Y = (CType(Obj4, ArcBlock).DblMbr.YMax + CType(Obj4, ArcBlock).DblMbr.YMin) / 2
                            ArcRadius2 = Abs((CType(Obj4, ArcBlock).DblMbr.XMax - CType(Obj4, ArcBlock).DblMbr.XMin) / 2)

                            Dim CrossPoint() As PointDouble = Nothing
                            ' GetTowArcIntersectPt is given only the centres and radii, so the two
                            ' IsBreakArc checks below are what restrict the points to both arcs'
                            ' spans.
                            Call ComponentMath.GetTowArcIntersectPt(Arcortr, ArcRadius, Arcortr2, ArcRadius2, CrossPoint) '求2個圓弧交點

                            If CrossPoint IsNot Nothing AndAlso CrossPoint.Length >= 2 Then
                                For k As Integer = 0 To CrossPoint.Length - 1
                                    If ComponentMath.IsBreakArc(Arcortr, ArcRadius, LineEndAng, LineStartAng, CrossPoint(k)) Then

                                        If Not ComponentMath.IsBreakArc(Arcortr2, ArcRadius2, 360 - CType(Obj4, ArcBlock).EndAng, 360 - CType(Obj4, ArcBlock).StartAng, CrossPoint(k)) Then Continue For
                                        ' Points equal to an end point of Obj2 are skipped, since
                                        ' those end points are already in the list.
                                        If ComponentMath.IsSamePoint(CrossPoint(k), CrossArcPts(0)) Or ComponentMath.IsSamePoint(CrossPoint(k), CrossArcPts(1)) Then Continue For

                                        ReDim Preserve CrossArcPts(CrossArcPts.Length)
                                        CrossArcPts(CrossArcPts.Length - 1) = CrossPoint(k)
                                    End If
                                Next
                            End If

                        End If
                    Next

                    ' After every member of obj has been tested, OrderArc arranges the points
                    ' along Obj2. A Nothing result skips this member.
                    OrderArc(CrossArcPts, CType(Obj2, ArcBlock))
                    If CrossArcPts Is Nothing Then Continue For
                    Dim MidPt As PointF = Nothing
                    Dim newLinePts() As PointDouble = Nothing

                    For m As Integer = 0 To CrossArcPts.Length - 2
                        ' The test point comes from GetMidPt for Obj2 between the two break
                        ' points, rather than from a straight average.
                        MidPt = ComponentMath.PointDblToPointF(GetMidPt(CType(Obj2, ArcBlock), CrossArcPts(m), CrossArcPts(m + 1)))

                        If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                            If IsLineOver = False Then Continue For
                        ElseIf Path.IsVisible(MidPt) Then
                            Continue For
                        End If

                        If newLinePts Is Nothing Then
                            ReDim newLinePts(1)
                        Else
                            ReDim Preserve newLinePts(newLinePts.Length + 1)
                        End If

                        newLinePts(newLinePts.Length - 2) = CrossArcPts(m)
                        newLinePts(newLinePts.Length - 1) = CrossArcPts(m + 1)

                    Next

                    If newLinePts Is Nothing Then Continue For

                    Dim Angs() As Double = Nothing
                    ' The kept pairs are merged about Obj2's centre into angle pairs, read two at
                    ' a time.
                    UnionArc(newLinePts, Arcortr, Angs)

                    For m As Integer = 0 To Angs.Length - 1 Step 2
                        If ArcObjs Is Nothing Then
                            ReDim ArcObjs(0)
                        Else
                            ReDim Preserve ArcObjs(ArcObjs.Length)
                        End If

                        ' New arcs are built on Obj2's circle, using the centre and radius derived
                        ' from its bounding rectangle.
                        ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(Arcortr, ArcRadius, Angs(m), Angs(m + 1))
                    Next

                End If


            Next

        ElseIf TypeOf obj Is ArcBlock Then
            ' When obj is an arc, each member of UnioObj is tested against that single arc.
            Dim Obj2 As GraphicsBlock = Nothing

            For i As Integer = 1 To UnioObj.data.Count
                Obj2 = CType(UnioObj.data(i), GraphicsBlock)

                If TypeOf Obj2 Is PolyLineBlock Then
                    '--------被合併件--線------
                    Dim Cross() As PointDouble
                    ' The line member's end points seed Cross and also bound the segment used in
                    ' the IsBreakLine test.
                    ReDim Cross(1)
                    Cross(0) = CType(Obj2, PolyLineBlock).ps(0)
                    Cross(1) = CType(Obj2, PolyLineBlock).ps(1)

                    '--------主合併件--圓-------
                    Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                    ' The centre and radius come from obj's bounding rectangle, and obj's angles
                    ' are mirrored from 360 below.
                    Dim OriginPt_Radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                    Dim Cross2() As PointDouble = Nothing

                    Dim EndAng As Double = 360 - CType(obj, ArcBlock).EndAng
                    Dim StartAng As Double = 360 - CType(obj, ArcBlock).StartAng

                    Call ComponentMath.GetArcLineIntersectPt(Cross(0), Cross(1), OriginPt, OriginPt_Radius, EndAng, StartAng, Cross2) '求線段與圓弧交點

                    ' All of the splitting and emission is inside this test, so a line for which
                    ' the call returns fewer than two points adds nothing to LineObjs.
                    If Cross2 IsNot Nothing AndAlso Cross2.Length >= 2 Then
                        For k As Integer = 0 To Cross2.Length - 1
                            ' A candidate is kept only if it lies on obj's arc span and on the
                            ' line member, and differs from the member's end points.
                            If ComponentMath.IsBreakArc(OriginPt, OriginPt_Radius, EndAng, StartAng, Cross2(k)) Then
                                If Not ComponentMath.IsBreakLine(Cross(0), Cross(1), Cross2(k)) Then Continue For
                                If ComponentMath.IsSamePoint(Cross2(k), Cross(0)) Or ComponentMath.IsSamePoint(Cross2(k), Cross(1)) Then Continue For
                                ReDim Preserve Cross(Cross.Length)
                                Cross(Cross.Length - 1) = Cross2(k)
                            End If
                        Next

                        ' The points are ordered between the line's two end points before the
                        ' midpoint tests run.
                        OrderLine(Cross, CType(Obj2, PolyLineBlock).ps(0), CType(Obj2, PolyLineBlock).ps(1))
                        If Cross Is Nothing Then Continue For

                        Dim MidPt As PointF = Nothing
                        Dim newLinePts() As PointDouble = Nothing
                        ' Each piece between neighbouring points is judged by its single-precision
                        ' midpoint against obj's outline and Path.
                        For m As Integer = 0 To Cross.Length - 2
                            MidPt.X = CSng(Cross(m).X + Cross(m + 1).X) / 2.0F
                            MidPt.Y = CSng(Cross(m).Y + Cross(m + 1).Y) / 2.0F

                            If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                                If IsLineOver = False Then Continue For
                            ElseIf Path.IsVisible(MidPt) Then
                                Continue For
                            End If

                            If newLinePts Is Nothing Then
                                ReDim newLinePts(1)
                            Else
                                ReDim Preserve newLinePts(newLinePts.Length + 1)
                            End If

                            newLinePts(newLinePts.Length - 2) = Cross(m)
                            newLinePts(newLinePts.Length - 1) = Cross(m + 1)
                        Next

                        If newLinePts Is Nothing Then Continue For

                        '------Union
                        Dim Linept2() As PointDouble = Nothing
                        ' The kept pairs are merged by UnionLine and emitted as line graphics, one
                        ' for each merged pair.
                        UnionLine(newLinePts, Linept2)

                        For m As Integer = 0 To Linept2.Length - 1 Step 2

                            If LineObjs Is Nothing Then
                                ReDim LineObjs(0)
                            Else
                                ReDim Preserve LineObjs(LineObjs.Length)
                            End If

                            LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(Linept2(m), Linept2(m + 1))
                        Next
                    End If
                Else
                    '-----------被併件-與主併件都是圓----------
                    Dim AcOrtr As PointDouble
                    Dim Radius As Double
                    Dim Arcortr As PointDouble
                    Dim ArcRadius As Double

                    ' CrossArcPts starts with two slots for Obj2's end points, and break points
                    ' are appended after them.
                    Dim CrossArcPts() As PointDouble = New PointDouble(1) {}


                    ' AcOrtr and Radius describe obj's circle, taken from the centre and half
                    ' width of its bounding rectangle.
                    AcOrtr.X = (CType(obj, ArcBlock).DblMbr.XMax + CType(obj, ArcBlock).DblMbr.XMin) / 2.0
                    AcOrtr.Y = (CType(obj, ArcBlock).DblMbr.YMax + CType(obj, ArcBlock).DblMbr.YMin) / 2.0
                    Radius = Abs((CType(obj, ArcBlock).DblMbr.XMax - CType(obj, ArcBlock).DblMbr.XMin) / 2.0)

                    ' Arcortr and ArcRadius describe the member Obj2, and the pieces are cut from
                    ' this circle.
                    Arcortr.X = (CType(Obj2, ArcBlock).DblMbr.XMax + CType(Obj2, ArcBlock).DblMbr.XMin) / 2.0
                    Arcortr.Y = (CType(Obj2, ArcBlock).DblMbr.YMax + CType(Obj2, ArcBlock).DblMbr.YMin) / 2.0
                    ArcRadius = Abs((CType(Obj2, ArcBlock).DblMbr.XMax - CType(Obj2, ArcBlock).DblMbr.XMin) / 2.0)

                    Dim LineEndPt As PointDouble = Nothing
                    Dim LineStartPt As PointDouble = Nothing
                    Dim LineEndAng As Double = 360 - CType(Obj2, ArcBlock).EndAng
                    Dim LineStartAng As Double = 360 - CType(Obj2, ArcBlock).StartAng

                    LineEndPt = ComponentMath.GetExtendPt(Arcortr, LineEndAng, ArcRadius)
                    LineStartPt = ComponentMath.GetExtendPt(Arcortr, LineStartAng, ArcRadius)

                    CrossArcPts(0) = LineEndPt
                    CrossArcPts(1) = LineStartPt

                    If CrossArcPts Is Nothing Then Continue For

                    Dim CrossPoint() As PointDouble = Nothing
                    ' The intersection is computed from centres and radii only, and the checks
                    ' below limit the results to both arc spans.
                    Call ComponentMath.GetTowArcIntersectPt(AcOrtr, Radius, Arcortr, ArcRadius, CrossPoint) '求2個圓弧交點

                    ' Everything that follows is gated on at least two returned points, so an arc
                    ' member that does not meet obj produces no output.
                    If CrossPoint IsNot Nothing AndAlso CrossPoint.Length >= 2 Then
                        For k As Integer = 0 To CrossPoint.Length - 1
                            ' A point is appended only if it lies on Obj2's span and on obj's
                            ' span, and is not one of Obj2's end points.
                            If ComponentMath.IsBreakArc(Arcortr, ArcRadius, 360 - CType(Obj2, ArcBlock).EndAng, 360 - CType(Obj2, ArcBlock).StartAng, CrossPoint(k)) Then

                                If Not ComponentMath.IsBreakArc(AcOrtr, Radius, 360 - CType(obj, ArcBlock).EndAng, 360 - CType(obj, ArcBlock).StartAng, CrossPoint(k)) Then Continue For
                                If ComponentMath.IsSamePoint(CrossPoint(k), CrossArcPts(0)) Or ComponentMath.IsSamePoint(CrossPoint(k), CrossArcPts(1)) Then Continue For

                                ReDim Preserve CrossArcPts(CrossArcPts.Length)
                                CrossArcPts(CrossArcPts.Length - 1) = CrossPoint(k)
                            End If
                        Next

                        ' OrderArc arranges the collected points along Obj2, and a Nothing result
                        ' skips the member.
                        OrderArc(CrossArcPts, CType(Obj2, ArcBlock))
                        If CrossArcPts Is Nothing Then Continue For
                        Dim MidPt As PointF = Nothing
                        Dim newLinePts() As PointDouble = Nothing

                        For m As Integer = 0 To CrossArcPts.Length - 2
                            ' The midpoint is taken on Obj2 with GetMidPt and converted to PointF
                            ' for the IsOnObjPath and Path tests.
                            MidPt = ComponentMath.PointDblToPointF(GetMidPt(CType(Obj2, ArcBlock), CrossArcPts(m), CrossArcPts(m + 1)))

                            If IsOnObjPath(obj, New PointDouble(MidPt.X, MidPt.Y)) Then
                                If IsLineOver = False Then Continue For
                            ElseIf Path.IsVisible(MidPt) Then
                                Continue For
                            End If

                            If newLinePts Is Nothing Then
                                ReDim newLinePts(1)
                            Else
                                ReDim Preserve newLinePts(newLinePts.Length + 1)
                            End If

                            newLinePts(newLinePts.Length - 2) = CrossArcPts(m)
                            newLinePts(newLinePts.Length - 1) = CrossArcPts(m + 1)

                        Next

                        If newLinePts Is Nothing Then Continue For

                        Dim Angs() As Double = Nothing
                        ' The kept pairs are merged about Obj2's centre into start and end angle
                        ' pairs.
                        UnionArc(newLinePts, Arcortr, Angs)

                        For m As Integer = 0 To Angs.Length - 1 Step 2
                            If ArcObjs Is Nothing Then
                                ReDim ArcObjs(0)
                            Else
                                ReDim Preserve ArcObjs(ArcObjs.Length)
                            End If

                            ' Each angle pair becomes a new arc with Obj2's centre and radius,
                            ' appended to ArcObjs.
                            ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(Arcortr, ArcRadius, Angs(m), Angs(m + 1))
                        Next
                    End If

                End If
            Next

        End If


    End Sub
End Class
