' Fits the ends of wall outlines where one wall segment meets two neighbouring segments, working
' on shared per-segment arrays. In these arrays segment k's points sit at indices 2k and 2k+1 of
' MediPs (middle line), InnerPs and OuterPs (the two edges), and its type is in SelectTypes(k).
' ZWallAdjust rewrites the end points of segment k's inner and outer edges in place.
' GetLineLineLineMidPt and GetArcArcLineMidPt only return a cut point for a given line.
' GetLineLineArcMidPt trims the start or end angle of an arc passed by reference. None of these
' methods calls another, so the caller decides their order.
Imports CadLib.DrawFunc
Imports CadLib
Imports Func.DBOperationClass
Imports Func.ComponentMath
Imports SqlDB.DbOperationSQL
Imports Cad3DLib


Partial Public Class AdjustClass
    Inherits BaseComponet

    ''''' <summary>
    '''''对墙体做自动调整
    '''''</summary>
    '''''<param name="k1">前一条中线段索引</param>
    '''''<param name="k2">后一条中线段索引</param>
    '''''<param name="k">当前所需要调整的边索引</param>
    Private Sub ZWallAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal k As Integer)
        ' With the same neighbour on both sides there is no corner to build, so nothing is
        ' changed.
        If k1 = k2 Then Exit Sub
        Dim t0Type As Integer = SelectTypes(k1) '前一个墙体类型
        Dim t1Type As Integer = SelectTypes(k2) '后一个墙体类型
        ' Wall thickness comes from the wall type, and only half of it is used, as the offset from
        ' a middle line to its edge. Integer division truncates, so a ply of 245 gives an offset
        ' of 122.
        Dim t0Ply As Integer = GetWallPlyByType(t0Type)
        Dim t1Ply As Integer = GetWallPlyByType(t1Type)
        ' The k1 middle line's end point (index 2*k1+1) is taken as the corner the two neighbours
        ' share.
        Dim ang0 As Double = GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
        Dim ang1 As Double = GetLineAngle(MediPs(k2 * 2), MediPs(k2 * 2 + 1))
        Dim intPt As PointDouble = MediPs(k1 * 2 + 1)

        Dim line1IntPt As New PointDouble, line2IntPt As New PointDouble
        ' Non-parallel neighbours give one corner point that both boundary lines share. For
        ' parallel ones the two points are pushed from the corner at ang0+90 and ang1-90. Since
        ' the angles match, the points land on opposite sides of the corner, each by its own
        ' wall's half thickness.
        If Not IsSameAngle(ang0, ang1) Then
            GetLineLineIntOutPt(MediPs(k1 * 2), t0Ply \ 2, MediPs(k2 * 2), t1Ply \ 2, intPt, line1IntPt)
            line2IntPt = line1IntPt
        Else
            line1IntPt = GetExtendPt(intPt, ang0 + 90, t0Ply \ 2)
            line2IntPt = GetExtendPt(intPt, ang1 - 90, t1Ply \ 2)
        End If
        Dim pArray(1) As PointDouble
        Dim leftUp As New PointDouble, leftDown As New PointDouble
        Dim rightUp As New PointDouble, rightDown As New PointDouble
        ' The boundary line for k1 starts from whichever edge of k1 (inner or outer start point)
        ' lies on the same side of k1's middle line as the corner point. It ends at that corner
        ' point.
        pArray(0) = InnerPs(k1 * 2)
        pArray(1) = line1IntPt
        If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), pArray) Then
            leftUp = InnerPs(k1 * 2)
            leftDown = line1IntPt
        Else
            leftUp = OuterPs(k1 * 2)
            leftDown = line1IntPt
        End If
        ' The k2 boundary line is chosen the same way, against k2's middle line and line2IntPt.
        pArray(0) = InnerPs(k2 * 2)
        pArray(1) = line2IntPt
        If IsSameSideToLine(MediPs(k2 * 2), MediPs(k2 * 2 + 1), pArray) Then
            rightUp = InnerPs(k2 * 2)
            rightDown = line2IntPt
        Else
            rightUp = OuterPs(k2 * 2)
            rightDown = line2IntPt
        End If

        ' The pen code follows the type of the segment being adjusted (k), not its neighbours.
        Dim penCode As Integer = GetLayPenCode(SelectTypes(k))
        ' Pass 0 adjusts the inner edge of segment k and pass 1 the outer edge. Each pass treats
        ' the edge's start point as fixed and only its end point can move.
        For j As Integer = 0 To 1 '求得交点，目前只考虑墙体之间是直线的情况
            Dim pt As PointDouble = New PointDouble
            Dim cPt As PointDouble = New PointDouble
            If j = 0 Then
                pt = InnerPs(k * 2)
                cPt = InnerPs(k * 2 + 1)
            Else
                pt = OuterPs(k * 2)
                cPt = OuterPs(k * 2 + 1)
            End If

            Dim pt1 As PointDouble = New PointDouble
            Dim pt2 As PointDouble = New PointDouble
            ' Each edge line is cut with both neighbour boundary lines. Only cuts that IsBreakLine
            ' accepts for that boundary segment are kept below.
            pt1 = GetTowLineIntersecPt(leftUp, leftDown, pt, cPt)
            pt2 = GetTowLineIntersecPt(rightUp, rightDown, pt, cPt)

            ' The accepted cut nearest the edge's start point wins. For example, a left cut 300
            ' from pt and a right cut 120 from pt give the right one. On a tie the left cut stays,
            ' because the test is strictly greater.
            Dim currLen As Double = Double.MaxValue
            Dim refPt As PointDouble = New PointDouble
            If IsBreakLine(leftUp, leftDown, pt1) Then
                Dim len As Double = CalcDistance(pt, pt1)
                currLen = len
                refPt = pt1
            End If
            If IsBreakLine(rightUp, rightDown, pt2) Then
                Dim len As Double = CalcDistance(pt, pt2)
                If currLen > len Then
                    currLen = len
                    refPt = pt2
                End If
            End If
            ' When neither boundary accepts a cut, a short cross line is tried instead. It runs
            ' through a neighbour's middle-line start point, perpendicular to that neighbour and
            ' one wall thickness long.
            If IsPtDblNothing(refPt) Then
                Dim ang As Double = GetTowLinesAngle(MediPs(k * 2), pt, MediPs(k * 2 + 1))
                Dim lLeft As PointDouble = New PointDouble
                Dim lRight As PointDouble = New PointDouble
                ' The angle at segment k's middle line picks the neighbour for the cross line:
                ' above 180 uses k1, otherwise k2.
                If ang > 180 Then
                    lLeft = GetExtendPt(MediPs(k1 * 2), ang0 + 90, t0Ply \ 2)
                    ' Unary minus is applied before \, so this is (-t0Ply)\2. VB truncates toward
                    ' zero, so a ply of 245 gives -122, matching the +122 on the other side.
                    lRight = GetExtendPt(MediPs(k1 * 2), ang0 + 90, -t0Ply \ 2)
                Else
                    lLeft = GetExtendPt(MediPs(k2 * 2), ang1 + 90, t1Ply \ 2)
                    lRight = GetExtendPt(MediPs(k2 * 2), ang1 + 90, -t1Ply \ 2)
                End If
                pt1 = GetTowLineIntersecPt(lLeft, lRight, pt, cPt)
                ' If the cross line also rejects the cut, this edge's end point is left unchanged
                ' for this pass.
                If IsBreakLine(lLeft, lRight, pt1) Then
                    If j = 0 Then
                        ' DeleteCloseLine receives segment k's current end points before the next
                        ' line overwrites InnerPs(k*2+1). Arguments are evaluated at the call, so
                        ' it sees the old values. Moving the assignment above the call would
                        ' change what it gets.
                        DeleteCloseLine(MediPs(k * 2), MediPs(k * 2 + 1), _
                            InnerPs(k * 2), InnerPs(k * 2 + 1), OuterPs(k * 2), OuterPs(k * 2 + 1), MediPs(k * 2 + 1), penCode)
                        InnerPs(k * 2 + 1) = pt1
                    ElseIf j = 1 Then
                        DeleteCloseLine(MediPs(k * 2), MediPs(k * 2 + 1), _
                           InnerPs(k * 2), InnerPs(k * 2 + 1), OuterPs(k * 2), OuterPs(k * 2 + 1), MediPs(k * 2 + 1), penCode)
                        OuterPs(k * 2 + 1) = pt1
                    End If
                End If
            Else
                ' Main path: the nearest accepted boundary cut replaces the edge's end point,
                ' after DeleteCloseLine has been given the old points.
                If j = 0 Then
                    DeleteCloseLine(MediPs(k * 2), MediPs(k * 2 + 1), _
                           InnerPs(k * 2), InnerPs(k * 2 + 1), OuterPs(k * 2), OuterPs(k * 2 + 1), MediPs(k * 2 + 1), penCode)
                    InnerPs(k * 2 + 1) = refPt
                ElseIf j = 1 Then
                    DeleteCloseLine(MediPs(k * 2), MediPs(k * 2 + 1), _
                           InnerPs(k * 2), InnerPs(k * 2 + 1), OuterPs(k * 2), OuterPs(k * 2 + 1), MediPs(k * 2 + 1), penCode)
                    OuterPs(k * 2 + 1) = refPt
                End If
            End If
        Next

    End Sub

    ''''' <summary>
    '''''取得两条中线与指定线段求得交点或取得中点,方式1
    '''''</summary>
    '''''<param name="k1">直线起点中线索引</param>
    '''''<param name="k2">直线终点中线索引</param>
    '''''<param name="cPt">指定线段的起始点</param>
    '''''<param name="Pt">指定线段的终止点</param>
    Private Function GetLineLineLineMidPt(ByVal k1 As Integer, ByVal k2 As Integer,
                                 ByVal Pt As PointDouble, ByVal cPt As PointDouble) As PointDouble
        ' When both indices name the same wall, that wall's middle line is offset to both sides by
        ' half its thickness. The given line is cut against each offset copy.
        If k1 = k2 Then
            Dim wPly As Integer = GetWallPlyByType(SelectTypes(k1))
            Dim mPts(1) As PointDouble, mPtsr(1) As PointDouble
            mPts(0) = MediPs(k1 * 2)
            mPts(1) = MediPs(k1 * 2 + 1)
            mPtsr(0) = MediPs(k1 * 2)
            mPtsr(1) = MediPs(k1 * 2 + 1)
            ' MoveByCross is given +half ply for one copy and -half ply for the other. The two
            ' arrays start as the same middle-line points.
            MoveByCross(mPts(0), mPts(1), wPly \ 2)
            MoveByCross(mPtsr(0), mPtsr(1), -wPly \ 2)
            Dim sPt1 As PointDouble = GetTowLineIntersecPt(mPts(0), mPts(1), Pt, cPt)
            Dim sPt2 As PointDouble = GetTowLineIntersecPt(mPtsr(0), mPtsr(1), Pt, cPt)
            Dim len0 As Double = CalcDistance(Pt, sPt1)
            Dim len1 As Double = CalcDistance(Pt, sPt2)
            ' Only the cut nearer to Pt is checked with IsBreakLine. If it is rejected the method
            ' returns Nothing, and the farther cut is never tried. For example, cuts at 80 and 200
            ' from Pt test only the 80 one.
            If len0 < len1 Then
                If IsBreakLine(mPts(0), mPts(1), sPt1) Then
                    Return sPt1
                Else
                    Return Nothing
                End If
            Else
                If IsBreakLine(mPtsr(0), mPtsr(1), sPt2) Then
                    Return sPt2
                Else
                    Return Nothing
                End If
            End If
        End If
        ' Two different walls are handled like ZWallAdjust, with one difference: cPt, not the end
        ' of k1's middle line, is the corner reference for the shared point.
        Dim t0Type As Integer = SelectTypes(k1) '前一个墙体类型
        Dim t1Type As Integer = SelectTypes(k2) '后一个墙体类型
        Dim t0Ply As Integer = GetWallPlyByType(t0Type)
        Dim t1Ply As Integer = GetWallPlyByType(t1Type)
        Dim ang0 As Double = GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
        Dim ang1 As Double = GetLineAngle(MediPs(k2 * 2), MediPs(k2 * 2 + 1))

        Dim line1IntPt As New PointDouble, line2IntPt As New PointDouble
        If Not IsSameAngle(ang0, ang1) Then
            ' As in ZWallAdjust: one shared corner point for non-parallel neighbours, or two
            ' points pushed to opposite sides of cPt when parallel.
            GetLineLineIntOutPt(MediPs(k1 * 2), t0Ply \ 2, MediPs(k2 * 2), t1Ply \ 2, cPt, line1IntPt)
            line2IntPt = line1IntPt
        Else
            line1IntPt = GetExtendPt(cPt, ang0 + 90, t0Ply \ 2)
            line2IntPt = GetExtendPt(cPt, ang1 - 90, t1Ply \ 2)
        End If
        Dim pArray(1) As PointDouble
        Dim leftUp As New PointDouble, leftDown As New PointDouble
        Dim rightUp As New PointDouble, rightDown As New PointDouble
        ' Each boundary line starts at the edge of its wall that lies on the corner point's side
        ' of that wall's middle line.
        pArray(0) = InnerPs(k1 * 2)
        pArray(1) = line1IntPt
        If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), pArray) Then
            leftUp = InnerPs(k1 * 2)
            leftDown = line1IntPt
        Else
            leftUp = OuterPs(k1 * 2)
            leftDown = line1IntPt
        End If
        pArray(0) = InnerPs(k2 * 2)
        pArray(1) = line2IntPt
        If IsSameSideToLine(MediPs(k2 * 2), MediPs(k2 * 2 + 1), pArray) Then
            rightUp = InnerPs(k2 * 2)
            rightDown = line2IntPt
        Else
            rightUp = OuterPs(k2 * 2)
            rightDown = line2IntPt
        End If

        ' The given line Pt–cPt is cut with both boundary lines.
        Dim pt1 As PointDouble = GetTowLineIntersecPt(leftUp, leftDown, Pt, cPt)
        Dim pt2 As PointDouble = GetTowLineIntersecPt(rightUp, rightDown, Pt, cPt)

        ' The accepted cut nearest Pt is kept; a tie keeps the left cut.
        Dim currLen As Double = Double.MaxValue
        Dim refPt As PointDouble = New PointDouble
        If IsBreakLine(leftUp, leftDown, pt1) Then
            Dim len As Double = CalcDistance(Pt, pt1)
            currLen = len
            refPt = pt1
        End If
        If IsBreakLine(rightUp, rightDown, pt2) Then
            Dim len As Double = CalcDistance(Pt, pt2)
            If currLen > len Then
                currLen = len
                refPt = pt2
            End If
        End If
        ' Fallback when no boundary cut is accepted. Cross lines one thickness long are built
        ' through the start points of both neighbours' middle lines, perpendicular to each.
        If IsPtDblNothing(refPt) Then
            leftUp = GetExtendPt(MediPs(k1 * 2), ang0 + 90, t0Ply \ 2)
            leftDown = GetExtendPt(MediPs(k1 * 2), ang0 + 90, -t0Ply \ 2)
            rightUp = GetExtendPt(MediPs(k2 * 2), ang1 + 90, t1Ply \ 2)
            rightDown = GetExtendPt(MediPs(k2 * 2), ang1 + 90, -t1Ply \ 2)
            pt1 = GetTowLineIntersecPt(leftUp, leftDown, cPt, Pt)
            pt2 = GetTowLineIntersecPt(rightUp, rightDown, cPt, Pt)
            ' The k1 cross-line cut is returned when IsLineLineBreak accepts it. Otherwise the k2
            ' cut is returned without any check.
            If IsLineLineBreak(leftUp, leftDown, cPt, Pt, pt1) Then
                Return pt1
            Else
                Return pt2
            End If
        End If
        ' refPt is the nearest accepted boundary cut from above.
        Return refPt
    End Function

    ''''' <summary>
    '''''取得两条中线与指定圆弧求得交点或取得中点,方式2
    '''''</summary>
    '''''<param name="k1">直线起点中线索引</param>
    '''''<param name="k2">直线终点中线索引</param>
    '''''<param name="arc">圆弧结构</param>
    Private Sub GetLineLineArcMidPt(ByVal k1 As Integer, ByVal k2 As Integer,
                                  ByRef arc As ArcShape)
        ' The arc is cut with the inner and outer edges of both neighbours. pt0 and pt1 come from
        ' k1, pt2 and pt3 from k2, and each call also receives that wall's middle line.
        Dim pt0 As PointDouble = GetArcLineIntersectPt(InnerPs(k1 * 2), InnerPs(k1 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, _
                                                       MediPs(k1 * 2), MediPs(k1 * 2 + 1))
        Dim pt1 As PointDouble = GetArcLineIntersectPt(OuterPs(k1 * 2), OuterPs(k1 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, _
                                                       MediPs(k1 * 2), MediPs(k1 * 2 + 1))
        Dim pt2 As PointDouble = GetArcLineIntersectPt(InnerPs(k2 * 2), InnerPs(k2 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, _
                                                       MediPs(k2 * 2), MediPs(k2 * 2 + 1))
        Dim pt3 As PointDouble = GetArcLineIntersectPt(OuterPs(k2 * 2), OuterPs(k2 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, _
                                                       MediPs(k2 * 2), MediPs(k2 * 2 + 1))
        Dim oriPt As PointDouble = New PointDouble, cpt As PointDouble = New PointDouble
        Dim arrayPts() As PointDouble = Nothing
        ' The arc's two end points are read into arrayPts. Which one matches the k1 middle-line
        ' end decides which angle is trimmed.
        GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, arrayPts)
        ' If the first arc end point sits on the k1 middle line's end, StartAngle is replaced.
        ' Angles are then measured against the other end point, cpt. Otherwise EndAngle is
        ' replaced, measured against the first end point.
        If IsSamePoint(arrayPts(0), MediPs(k1 * 2 + 1)) Then
            cpt = arrayPts(1)
            ' The nested comparisons pick the candidate with the smallest angle among pt0–pt3.
            ' First the smaller of pt0/pt1 is found, then the smaller of pt2/pt3, then the smaller
            ' of the two. Equal angles favour the later candidate, since every test is strict.
            If GetTowLinesAngle(pt0, cpt, arc.OriginPt) < _
                GetTowLinesAngle(pt1, cpt, arc.OriginPt) Then
                If GetTowLinesAngle(pt2, cpt, arc.OriginPt) < _
                    GetTowLinesAngle(pt3, cpt, arc.OriginPt) Then
                    If GetTowLinesAngle(pt0, cpt, arc.OriginPt) < _
                        GetTowLinesAngle(pt2, cpt, arc.OriginPt) Then
                        '取起始角aAng0
                        If arc.StartAngle > 360 Then
                            ' Start angles are kept above 360 when the arc was stored that way.
                            ' 360 is added back only if the new start would otherwise leave more
                            ' than 360 before the end. For example, with EndAngle 450 a new angle
                            ' of 20 gives 430 > 360, so StartAngle becomes 380. A new angle of 100
                            ' gives 350, so StartAngle stays 100.
                            If arc.EndAngle - GetLineAngle(pt0, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(pt0, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(pt0, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(pt0, arc.OriginPt)
                        End If
                    Else '取起始角aAng2
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - GetLineAngle(pt2, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(pt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(pt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(pt2, arc.OriginPt)
                        End If
                    End If
                ElseIf GetTowLinesAngle(pt0, cpt, arc.OriginPt) < _
                    GetTowLinesAngle(pt3, cpt, arc.OriginPt) Then '取起始角aAng0
                    If arc.StartAngle > 360 Then
                        If arc.EndAngle - GetLineAngle(pt0, arc.OriginPt) > 360 Then
                            arc.StartAngle = GetLineAngle(pt0, arc.OriginPt) + 360
                        Else
                            arc.StartAngle = GetLineAngle(pt0, arc.OriginPt)
                        End If
                    Else
                        arc.StartAngle = GetLineAngle(pt0, arc.OriginPt)
                    End If
                Else '取起始角aAng3
                    If arc.StartAngle > 360 Then
                        If arc.EndAngle - GetLineAngle(pt3, arc.OriginPt) > 360 Then
                            arc.StartAngle = GetLineAngle(pt3, arc.OriginPt) + 360
                        Else
                            arc.StartAngle = GetLineAngle(pt3, arc.OriginPt)
                        End If
                    Else
                        arc.StartAngle = GetLineAngle(pt3, arc.OriginPt)
                    End If
                End If
            Else
                ' Here pt1 beat pt0 for k1, so the same smallest-angle choice is made between pt1
                ' and the better of pt2/pt3.
                If GetTowLinesAngle(pt2, cpt, arc.OriginPt) < _
                    GetTowLinesAngle(pt3, cpt, arc.OriginPt) Then
                    If GetTowLinesAngle(pt1, cpt, arc.OriginPt) < _
                        GetTowLinesAngle(pt2, cpt, arc.OriginPt) Then
                        '取起始角aAng1
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - GetLineAngle(pt1, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(pt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(pt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(pt1, arc.OriginPt)
                        End If
                    Else '取起始角aAng2
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - GetLineAngle(pt2, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(pt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(pt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(pt2, arc.OriginPt)
                        End If
                    End If
                ElseIf GetTowLinesAngle(pt1, cpt, arc.OriginPt) < _
                    GetTowLinesAngle(pt3, cpt, arc.OriginPt) Then
                    '取起始角aAng1
                    If arc.StartAngle > 360 Then
                        If arc.EndAngle - GetLineAngle(pt1, arc.OriginPt) > 360 Then
                            arc.StartAngle = GetLineAngle(pt1, arc.OriginPt) + 360
                        Else
                            arc.StartAngle = GetLineAngle(pt1, arc.OriginPt)
                        End If
                    Else
                        arc.StartAngle = GetLineAngle(pt1, arc.OriginPt)
                    End If
                Else  '取起始角aAng3
                    If arc.StartAngle > 360 Then
                        If arc.EndAngle - GetLineAngle(pt3, arc.OriginPt) > 360 Then
                            arc.StartAngle = GetLineAngle(pt3, arc.OriginPt) + 360
                        Else
                            arc.StartAngle = GetLineAngle(pt3, arc.OriginPt)
                        End If
                    Else
                        arc.StartAngle = GetLineAngle(pt3, arc.OriginPt)
                    End If
                End If
            End If
        Else
            ' End-trim branch: angles are now measured from the arc's first end point, the one
            ' that did not match the k1 corner.
            oriPt = arrayPts(0)
            If GetTowLinesAngle(oriPt, pt0, arc.OriginPt) < _
                GetTowLinesAngle(oriPt, pt1, arc.OriginPt) Then
                If GetTowLinesAngle(oriPt, pt2, arc.OriginPt) < _
                    GetTowLinesAngle(oriPt, pt3, arc.OriginPt) Then
                    If GetTowLinesAngle(oriPt, pt0, arc.OriginPt) < _
                        GetTowLinesAngle(oriPt, pt2, arc.OriginPt) Then
                        '取截止角aAng0
                        If arc.EndAngle > 360 Then
                            ' Wrapped end angles must stay past the start. With StartAngle 300 and
                            ' EndAngle over 360, a new angle of 30 is not above 300 and becomes
                            ' 390. A new angle of 330 is kept as it is.
                            If GetLineAngle(pt0, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(pt0, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(pt0, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(pt0, arc.OriginPt)
                        End If
                    Else '取截止角aAng2
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(pt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(pt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(pt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(pt2, arc.OriginPt)
                        End If
                    End If
                ElseIf GetTowLinesAngle(oriPt, pt0, arc.OriginPt) < _
                    GetTowLinesAngle(oriPt, pt3, arc.OriginPt) Then
                    '取截止角aAng0
                    If arc.EndAngle > 360 Then
                        If GetLineAngle(pt0, arc.OriginPt) > arc.StartAngle Then
                            arc.EndAngle = GetLineAngle(pt0, arc.OriginPt)
                        Else
                            arc.EndAngle = GetLineAngle(pt0, arc.OriginPt) + 360
                        End If
                    Else
                        arc.EndAngle = GetLineAngle(pt0, arc.OriginPt)
                    End If
                Else '取截止角aAng3
                    If arc.EndAngle > 360 Then
                        If GetLineAngle(pt3, arc.OriginPt) > arc.StartAngle Then
                            arc.EndAngle = GetLineAngle(pt3, arc.OriginPt)
                        Else
                            arc.EndAngle = GetLineAngle(pt3, arc.OriginPt) + 360
                        End If
                    Else
                        arc.EndAngle = GetLineAngle(pt3, arc.OriginPt)
                    End If
                End If
            Else
                ' pt1 beat pt0 for k1 here, so pt1 is compared with the better of pt2/pt3 for the
                ' new end angle.
                If GetTowLinesAngle(oriPt, pt2, arc.OriginPt) < _
                    GetTowLinesAngle(oriPt, pt3, arc.OriginPt) Then
                    If GetTowLinesAngle(oriPt, pt1, arc.OriginPt) < _
                        GetTowLinesAngle(oriPt, pt2, arc.OriginPt) Then
                        '取截止角aAng1
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(pt1, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(pt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(pt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(pt1, arc.OriginPt)
                        End If
                    Else '取截止角aAng2
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(pt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(pt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(pt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(pt2, arc.OriginPt)
                        End If
                    End If
                ElseIf GetTowLinesAngle(oriPt, pt1, arc.OriginPt) < _
                    GetTowLinesAngle(oriPt, pt3, arc.OriginPt) Then
                    '取截止角aAng1
                    If arc.EndAngle > 360 Then
                        If GetLineAngle(pt1, arc.OriginPt) > arc.StartAngle Then
                            arc.EndAngle = GetLineAngle(pt1, arc.OriginPt)
                        Else
                            arc.EndAngle = GetLineAngle(pt1, arc.OriginPt) + 360
                        End If
                    Else
                        arc.EndAngle = GetLineAngle(pt1, arc.OriginPt)
                    End If
                Else '取截止角aAng3
                    If arc.EndAngle > 360 Then
                        If GetLineAngle(pt3, arc.OriginPt) > arc.StartAngle Then
                            arc.EndAngle = GetLineAngle(pt3, arc.OriginPt)
                        Else
                            arc.EndAngle = GetLineAngle(pt3, arc.OriginPt) + 360
                        End If
                    Else
                        arc.EndAngle = GetLineAngle(pt3, arc.OriginPt)
                    End If
                End If
            End If
        End If
    End Sub

    ''''' <summary>
    '''''取得两条中线与指定弧形求得交点或取得中点,方式3
    '''''</summary>
    '''''<param name="k1">直线起点中线索引</param>
    '''''<param name="k2">直线终点中线索引</param>
    '''''<param name="pt">指定线段的起始点</param>
    '''''<param name="cpt">指定线段的终止点</param>
    Private Function GetArcArcLineMidPt(ByVal k1 As Integer, ByVal k2 As Integer,
                                 ByVal pt As PointDouble, ByVal cpt As PointDouble) As PointDouble
        ' The given line pt–cpt is cut with the inner and outer arcs of both walls, held per index
        ' in IntArcs and OutArcs.
        Dim pt0 As PointDouble = GetArcLineIntersectPt(pt, cpt, IntArcs(k1).OriginPt, IntArcs(k1).Radius, _
                                            IntArcs(k1).StartAngle, IntArcs(k1).EndAngle)
        Dim pt1 As PointDouble = GetArcLineIntersectPt(pt, cpt, OutArcs(k1).OriginPt, OutArcs(k1).Radius, _
                                           OutArcs(k1).StartAngle, OutArcs(k1).EndAngle)
        Dim pt2 As PointDouble = GetArcLineIntersectPt(pt, cpt, IntArcs(k2).OriginPt, IntArcs(k2).Radius, _
                                            IntArcs(k2).StartAngle, IntArcs(k2).EndAngle)
        Dim pt3 As PointDouble = GetArcLineIntersectPt(pt, cpt, OutArcs(k2).OriginPt, OutArcs(k2).Radius, _
                                           OutArcs(k2).StartAngle, OutArcs(k2).EndAngle)
        ' Among cuts that IsBreakArc accepts on their own arc, the one nearest pt wins. Ties keep
        ' the earlier candidate, in order: inner k1, outer k1, inner k2, outer k2.
        Dim currLen As Double = Double.MaxValue
        Dim refPt As PointDouble = New PointDouble
        If IsBreakArc(IntArcs(k1).OriginPt, IntArcs(k1).Radius, IntArcs(k1).StartAngle, IntArcs(k1).EndAngle, pt0) Then
            Dim len As Double = CalcDistance(pt, pt0)
            currLen = len
            refPt = pt0
        End If
        If IsBreakArc(OutArcs(k1).OriginPt, OutArcs(k1).Radius, OutArcs(k1).StartAngle, OutArcs(k1).EndAngle, pt1) Then
            Dim len As Double = CalcDistance(pt, pt1)
            If currLen > len Then
                currLen = len
                refPt = pt1
            End If
        End If
        If IsBreakArc(IntArcs(k2).OriginPt, IntArcs(k2).Radius, IntArcs(k2).StartAngle, IntArcs(k2).EndAngle, pt2) Then
            Dim len As Double = CalcDistance(pt, pt2)
            If currLen > len Then
                currLen = len
                refPt = pt2
            End If
        End If
        If IsBreakArc(OutArcs(k2).OriginPt, OutArcs(k2).Radius, OutArcs(k2).StartAngle, OutArcs(k2).EndAngle, pt3) Then
            Dim len As Double = CalcDistance(pt, pt3)
            If currLen > len Then
                currLen = len
                refPt = pt3
            End If
        End If
        ' If no cut is accepted, the newly created PointDouble is returned unchanged.
        Return refPt
    End Function

End Class
