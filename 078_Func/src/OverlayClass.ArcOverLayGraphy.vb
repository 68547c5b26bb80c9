' Clips an arc against a target shape and returns the pieces of the arc that survive. The target
' can be a polyline, a union of polylines and arcs, or another arc. ArcOverLayGraphy starts with
' the arc's two end points, adds the crossings with the target, and sorts and filters them with
' OrderArc. It then probes the middle of each piece with GetMidPt, keeps or drops the piece
' through IsOnObjPath and the visible GraphicsPath, merges the kept pairs with UnionArc, and
' builds new arcs with ConstructGraphy. Every arc test here first mirrors the stored angles as 360
' minus the value and takes centre and radius from the object's bounding rectangle. The remaining
' helpers test whether a point or a two-point line lies on a shape's outline, cut a line or arc by
' a shape, sort points along a line, and intersect axis-aligned lines.
Imports CadLib
Partial Public Class OverlayClass
    ''' <summary>
    ''' 弧形和图形叠加
    ''' </summary>
    ''' <param name="ArcObj">弧形线</param>
    ''' <param name="mbr1">弧形线mbr1</param>
    ''' <param name="mbrcol1">弧形线mbr1范围内的mbr集合</param>
    ''' <param name="obj">图形</param>
    ''' <param name="mbr2">图形mbr2</param>
    ''' <param name="mbrcol2">图形mbr2范围内的mbr集合</param>
    ''' <param name="Path">可视Path</param>
    ''' <param name="IsLineOver">是否只有叠加区域内的弧形都存在</param>
    ''' <param name="ArcObjs">相交部分弧线集合</param>
    Public Shared Sub ArcOverLayGraphy(ByVal ArcObj As ArcBlock, _
                                       ByVal mbr1 As MBRDoubleVar, ByVal mbrcol1 As Collection, ByVal obj As GraphicsBlock, ByVal mbr2 As MBRDoubleVar, ByVal mbrcol2 As Collection, _
                                        ByVal Path As System.Drawing.Drawing2D.GraphicsPath, ByVal IsLineOver As Boolean, _
                                       ByRef ArcObjs() As ArcBlock)
        ' A null target returns before ArcObjs is reset, so in that case the caller's array is
        ' left as it was; every later early exit leaves ArcObjs as Nothing.
        If obj Is Nothing Then Exit Sub
        ArcObjs = Nothing

        ' If the two bounding rectangles do not overlap, the call ends with no result arcs and no
        ' intersection maths is done.
        If IsMbrOver(mbr1, mbr2) = False Then Exit Sub

        ' Centre and radius are derived from the arc's bounding rectangle (DblMbr), not from
        ' separate fields.
        Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr)
        Dim r As Double = ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)

        ' The stored angles are mirrored before use, and the end angle is passed first to
        ' ComponentMath. For example, StartAng 30 and EndAng 120 give StAng 330 and EnAng 240.
        Dim EnAng As Double = 360.0 - ArcObj.EndAng
        Dim StAng As Double = 360.0 - ArcObj.StartAng


        Dim PArcPt1 As New PointDouble
        Dim PArcPt2 As New PointDouble
        ' PArcPt1 lies at the mirrored end angle and PArcPt2 at the mirrored start angle. Seeding
        ' the break list with them makes the arc's own ends piece boundaries as well as the
        ' crossings.
        PArcPt1 = ComponentMath.GetExtendPt(orPt, EnAng, r)
        PArcPt2 = ComponentMath.GetExtendPt(orPt, StAng, r)

        Dim PArcPt(1) As PointDouble
        PArcPt(0) = PArcPt1
        PArcPt(1) = PArcPt2


        If TypeOf obj Is PolyLineBlock Then


            '----------------------------弧形交点-------

            Dim CPT(1) As PointDouble
            ' Slots 0 and 1 always hold the arc ends; each accepted crossing is appended after
            ' them, unsorted until OrderArc runs.
            CPT(0) = PArcPt(0)
            CPT(1) = PArcPt(1)

            ' Segment i2 runs from P2(i2) to P2(i2 + 1), so a polyline with n points has n - 1
            ' segments.
            Dim P2() As PointDouble = CType(obj, PolyLineBlock).ps
            Dim i2, ipt2 As Integer
            Dim tmppts() As PointDouble
            For i2 = 0 To P2.Length - 2
                ' mbrcol2 is a 1-based Collection, so entry i2 + 1 is the rectangle of segment i2.
                ' A segment whose rectangle misses the arc's rectangle is skipped before any
                ' intersection is computed.
                If IsMbrOver(mbr1, mbrcol2(i2 + 1)) = False Then Continue For
                tmppts = Nothing
                ' Results with fewer than two entries are discarded on the next line, so a single
                ' reported touch point adds no break.
                ComponentMath.GetArcLineIntersectPt(P2(i2), P2(i2 + 1), orPt, r, EnAng, StAng, tmppts)
                If tmppts Is Nothing OrElse tmppts.Length < 2 Then Continue For
                For ipt2 = 0 To tmppts.Length - 1
                    ' A crossing is kept only if it lies inside the arc's mirrored span and inside
                    ' the segment's extent, and it does not match either arc end.
                    If ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, tmppts(ipt2)) = False Then Continue For
                    If ComponentMath.IsBreakLine(P2(i2), P2(i2 + 1), tmppts(ipt2)) = False Then Continue For
                    If ComponentMath.IsSamePoint(tmppts(ipt2), CPT(0)) Or ComponentMath.IsSamePoint(tmppts(ipt2), CPT(1)) Then Continue For
                    ' ReDim Preserve CPT(CPT.Length) grows the array by exactly one slot. For
                    ' example, length 2 becomes length 3, and the new point goes in the last slot.
                    ReDim Preserve CPT(CPT.Length)
                    CPT(CPT.Length - 1) = tmppts(ipt2)
                Next
            Next
            ' OrderArc sorts the points along the arc and drops those off its span. It sets CPT to
            ' Nothing when none remain, which the following check relies on.
            OrderArc(CPT, ArcObj)
            '----得到可视的多段线------------------
            If CPT Is Nothing Then Exit Sub


            Dim st3 As System.Drawing.PointF
            Dim listpt3() As PointDouble = Nothing

            For i2 = 0 To CPT.Length - 2
                ' Each consecutive pair of sorted break points bounds one piece of the arc. The
                ' piece's angular midpoint stands for the whole piece and is converted to PointF
                ' for the GraphicsPath test.
                st3 = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, CPT(i2), CPT(i2 + 1)))

                ' A piece off the target's outline is kept only if its midpoint is inside Path; a
                ' piece lying on the outline is kept only when IsLineOver is True. For example,
                ' break points A, B, C with A-B inside Path and B-C outside give listpt3 = {A, B}.
                If IsOnObjPath(obj, New PointDouble(st3.X, st3.Y)) = False Then
                    If Path.IsVisible(st3) = False Then Continue For
                Else
                    If IsLineOver = False Then Continue For
                End If

                ' listpt3 grows by two per kept piece: ReDim to upper bound 1 gives two slots, and
                ' each later Length + 1 adds two. The pair therefore always fills the last two
                ' slots.
                If listpt3 Is Nothing Then
                    ReDim listpt3(1)
                Else
                    ReDim Preserve listpt3(listpt3.Length + 1)
                End If
                listpt3(listpt3.Length - 2) = CPT(i2)
                listpt3(listpt3.Length - 1) = CPT(i2 + 1)
            Next

            If listpt3 Is Nothing Then Exit Sub

            Dim lines3() As Double = Nothing
            ' UnionArc merges the kept pairs around the centre into lines3. lines3 is then read
            ' two values at a time as the bounds of each output arc, which keeps the original
            ' centre and radius.
            UnionArc(listpt3, orPt, lines3)
            For i2 = 0 To lines3.Length - 1 Step 2
                ' ArcObjs starts from Nothing and grows by one element per output arc.
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(orPt, r, lines3(i2), lines3(i2 + 1))
            Next

        ElseIf TypeOf obj Is UnionBlock Then


            '----------------------------弧形交点-------

            Dim CPT(1) As PointDouble
            ' The break list is seeded with the arc ends, the same as in the polyline branch.
            CPT(0) = PArcPt(0)
            CPT(1) = PArcPt(1)

            Dim tmpg As GraphicsBlock = Nothing
            Dim P2() As PointDouble
            Dim i2, ipt2 As Integer
            Dim tmppts() As PointDouble
            ' UnionBlock.data is 1-based, and here mbrcol2(i2) is the rectangle of member i2. This
            ' differs from the polyline branch, where the collection is indexed per segment.
            For i2 = 1 To CType(obj, UnionBlock).data.Count
                If IsMbrOver(mbr1, mbrcol2(i2)) = False Then Continue For
                tmpg = CType(obj, UnionBlock).data(i2)
                ' Every segment of a polyline member runs through the same three filters as above.
                ' The whole member is gated by a single rectangle test.
                If TypeOf tmpg Is PolyLineBlock Then
                    P2 = CType(tmpg, PolyLineBlock).ps
                    For i3 As Integer = 0 To P2.Length - 2
                        tmppts = Nothing
                        ComponentMath.GetArcLineIntersectPt(P2(i3), P2(i3 + 1), orPt, r, EnAng, StAng, tmppts)
                        If tmppts Is Nothing OrElse tmppts.Length < 2 Then Continue For
                        For ipt2 = 0 To tmppts.Length - 1
                            If ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, tmppts(ipt2)) = False Then Continue For
                            If ComponentMath.IsBreakLine(P2(i3), P2(i3 + 1), tmppts(ipt2)) = False Then Continue For
                            If ComponentMath.IsSamePoint(tmppts(ipt2), CPT(0)) Or ComponentMath.IsSamePoint(tmppts(ipt2), CPT(1)) Then Continue For
                            ReDim Preserve CPT(CPT.Length)
                            CPT(CPT.Length - 1) = tmppts(ipt2)
                        Next
                    Next
                Else
                    ' Any member that is not a polyline is handled as an arc; the ArcBlock casts
                    ' below require it to be one.
                    Dim orp2 As PointDouble = ComponentMath.GetOriginPtByMbr(CType(tmpg, GraphicsBlock).DblMbr)
                    Dim r2 As Double = ComponentMath.GetRadiusByMbr(CType(tmpg, GraphicsBlock).DblMbr)
                    tmppts = Nothing
                    ' The two full circles are intersected. The following two IsBreakArc tests
                    ' keep a point only if it lies inside both arcs' mirrored spans.
                    ComponentMath.GetTowArcIntersectPt(orPt, r, orp2, r2, tmppts)
                    If tmppts Is Nothing OrElse tmppts.Length < 2 Then Continue For
                    For ipt2 = 0 To tmppts.Length - 1
                        If ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, tmppts(ipt2)) = False Then Continue For
                        If ComponentMath.IsBreakArc(orp2, r2, 360 - CType(tmpg, ArcBlock).EndAng, 360 - CType(tmpg, ArcBlock).StartAng, tmppts(ipt2)) = False Then Continue For
                        If ComponentMath.IsSamePoint(tmppts(ipt2), CPT(0)) Or ComponentMath.IsSamePoint(tmppts(ipt2), CPT(1)) Then Continue For
                        ReDim Preserve CPT(CPT.Length)
                        CPT(CPT.Length - 1) = tmppts(ipt2)
                    Next
                End If
            Next
            ' From here the flow matches the polyline branch: sort and filter, probe each piece's
            ' midpoint, merge, and build the output arcs.
            OrderArc(CPT, ArcObj)
            '----得到可视的多段线------------------

            If CPT Is Nothing Then Exit Sub


            Dim st3 As System.Drawing.PointF
            Dim listpt3() As PointDouble = Nothing

            For i2 = 0 To CPT.Length - 2
                st3 = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, CPT(i2), CPT(i2 + 1)))

                If IsOnObjPath(obj, New PointDouble(st3.X, st3.Y)) = False Then
                    If Path.IsVisible(st3) = False Then Continue For
                Else
                    If IsLineOver = False Then Continue For
                End If

                If listpt3 Is Nothing Then
                    ReDim listpt3(1)
                Else
                    ReDim Preserve listpt3(listpt3.Length + 1)
                End If
                listpt3(listpt3.Length - 2) = CPT(i2)
                listpt3(listpt3.Length - 1) = CPT(i2 + 1)
            Next

            If listpt3 Is Nothing Then Exit Sub

            Dim lines3() As Double = Nothing
            UnionArc(listpt3, orPt, lines3)
            For i2 = 0 To lines3.Length - 1 Step 2
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(orPt, r, lines3(i2), lines3(i2 + 1))
            Next

        ElseIf TypeOf obj Is ArcBlock Then


            '----------------------------弧形交点-------

            Dim CPT(1) As PointDouble
            CPT(0) = PArcPt(0)
            CPT(1) = PArcPt(1)

            Dim tmpg As GraphicsBlock = Nothing
            Dim tmppts() As PointDouble
            If IsMbrOver(mbr1, mbr2) = False Then Exit Sub
            tmpg = obj
            ' The target arc's centre and radius are taken from its rectangle, the same way as for
            ' the source arc.
            Dim orp2 As PointDouble = ComponentMath.GetOriginPtByMbr(CType(tmpg, GraphicsBlock).DblMbr)
            Dim r2 As Double = ComponentMath.GetRadiusByMbr(CType(tmpg, GraphicsBlock).DblMbr)
            tmppts = Nothing
            ComponentMath.GetTowArcIntersectPt(orPt, r, orp2, r2, tmppts)
            Dim ipt2 As Integer
            ' If the two circles do not give two crossings and the arcs are concentric, the result
            ' is one full 0 to 360 circle of radius r, after which the routine ends. With distinct
            ' centres, the whole arc is kept or dropped by the tests below.
            If (tmppts Is Nothing OrElse tmppts.Length < 2) AndAlso ComponentMath.IsSamePoint(orPt, orp2) Then
                If ComponentMath.IsSamePoint(orPt, orp2) = True Then
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    Dim r3 As Double = 0.0
                    If (r < r2) Then
                        r3 = r
                    Else
                        r3 = r2
                    End If
                    ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(orPt, r, 0.0, 360.0)
                    Exit Sub
                End If
            Else
                ' Using an empty array lets the loop run zero times, so CPT keeps only the two arc
                ' ends and forms a single piece.
                If tmppts Is Nothing OrElse tmppts.Length < 2 Then tmppts = New PointDouble() {}
                For ipt2 = 0 To tmppts.Length - 1
                    If ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, tmppts(ipt2)) = False Then Continue For
                    If ComponentMath.IsBreakArc(orp2, r2, 360 - CType(tmpg, ArcBlock).EndAng, 360 - CType(tmpg, ArcBlock).StartAng, tmppts(ipt2)) = False Then Continue For
                    If ComponentMath.IsSamePoint(tmppts(ipt2), CPT(0)) Or ComponentMath.IsSamePoint(tmppts(ipt2), CPT(1)) Then Continue For
                    ReDim Preserve CPT(CPT.Length)
                    CPT(CPT.Length - 1) = tmppts(ipt2)
                Next

                ' Sorting and filtering happen only in this branch, because the concentric case
                ' above has already ended the routine.
                OrderArc(CPT, ArcObj)

                '----得到可视的点序列------------------
                If CPT Is Nothing Then Exit Sub

                Dim st3 As System.Drawing.PointF
                Dim listpt3() As PointDouble = Nothing
                Dim i2 As Integer
                ' The midpoint probe and the keep rule are the same as in the other two branches.
                For i2 = 0 To CPT.Length - 2
                    st3 = ComponentMath.PointDblToPointF(GetMidPt(ArcObj, CPT(i2), CPT(i2 + 1)))

                    If IsOnObjPath(obj, New PointDouble(st3.X, st3.Y)) = False Then
                        If Path.IsVisible(st3) = False Then Continue For
                    Else
                        If IsLineOver = False Then Continue For
                    End If

                    If listpt3 Is Nothing Then
                        ReDim listpt3(1)
                    Else
                        ReDim Preserve listpt3(listpt3.Length + 1)
                    End If
                    listpt3(listpt3.Length - 2) = CPT(i2)
                    listpt3(listpt3.Length - 1) = CPT(i2 + 1)
                Next

                If listpt3 Is Nothing Then Exit Sub

                '----------------弧形求交------
                Dim lines3() As Double = Nothing
                UnionArc(listpt3, orPt, lines3)
                For i2 = 0 To lines3.Length - 1 Step 2
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(orPt, r, lines3(i2), lines3(i2 + 1))
                Next
                ' The routine ends here once the result arcs are built.
                Exit Sub
            End If
        End If
    End Sub


    ''' <summary>
    ''' 判断pt是否在obj路径上
    ''' </summary>
    Public Shared Function IsOnObjPath(ByVal obj As GraphicsBlock, ByVal pt As PointDouble) As Boolean
        ' Returning the function's own name returns its current value, which is still the default
        ' False.
        If obj Is Nothing Then Return IsOnObjPath

        ' The function returns True on the first segment that IsOnSect reports as containing pt.
        If TypeOf obj Is PolyLineBlock Then

            Dim P2() As PointDouble = CType(obj, PolyLineBlock).ps
            If P2 Is Nothing Then Return IsOnObjPath
            Dim i2 As Integer

            For i2 = 0 To P2.Length - 2
                If ComponentMath.IsOnSect(pt, P2(i2), P2(i2 + 1)) Then Return True
            Next

        ElseIf TypeOf obj Is ArcBlock Then

            ' For an arc target, membership is decided by IsBreakArc over the mirrored span of the
            ' circle derived from the rectangle.
            Dim EnAng As Double
            Dim StAng As Double
            Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            EnAng = 360.0 - CType(obj, ArcBlock).EndAng
            StAng = 360.0 - CType(obj, ArcBlock).StartAng
            Dim IsBreakArc As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt)
            If IsBreakArc Then Return True
            Return False

        ElseIf TypeOf obj Is UnionBlock Then

            Dim tmpg As GraphicsBlock = Nothing
            Dim P2() As PointDouble
            Dim i2 As Integer

            ' The data members are walked from index 1; any member that is not a polyline is cast
            ' to ArcBlock and tested by angle.
            For i2 = 1 To CType(obj, UnionBlock).data.Count
                tmpg = CType(obj, UnionBlock).data(i2)
                If TypeOf tmpg Is PolyLineBlock Then
                    P2 = CType(tmpg, PolyLineBlock).ps
                    For i3 As Integer = 0 To P2.Length - 2
                        If ComponentMath.IsOnSect(pt, P2(i3), P2(i3 + 1)) Then Return True
                    Next
                Else
                    Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(tmpg.DblMbr)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(tmpg.DblMbr)
                    Dim EnAng As Double = 360.0 - CType(tmpg, ArcBlock).EndAng
                    Dim StAng As Double = 360.0 - CType(tmpg, ArcBlock).StartAng
                    Dim IsBreakArc As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt)
                    If IsBreakArc Then Return True
                End If
            Next
        Else
            Return False
        End If
        ' When no polyline segment or union member matched, the unassigned function value False is
        ' returned.
        Return IsOnObjPath
    End Function
    ''' <summary>
    ''' 判断直线是否和obj相交
    ''' </summary>
    ''' <param name="obj">obj需为UnionBlock,Arc,PolyLine中一种</param>
    ''' <param name="Lineobj">table类型，点一定为0，0</param>
    Public Shared Function IsOnObjPath(ByVal obj As GraphicsBlock, ByVal Lineobj As GraphicsBlock) As Boolean
        ' Null inputs return the default False.
        If obj Is Nothing Then Return IsOnObjPath
        If Lineobj Is Nothing Then Return IsOnObjPath
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        ' Only the begin and end points of Lineobj are tested; points between them are never
        ' checked.
        Lineobj.GetBegEndPoint(pt1, pt2)


        If TypeOf obj Is PolyLineBlock Then

            Dim P2() As PointDouble = CType(obj, PolyLineBlock).ps
            If P2 Is Nothing Then Return IsOnObjPath
            Dim i2 As Integer

            For i2 = 0 To P2.Length - 2
                ' Both end points must fall on the same segment. For example, a line (0,0)-(5,0)
                ' on segment (0,0)-(10,0) returns True, but a line whose ends sit on two different
                ' segments returns False.
                If ComponentMath.IsOnSect(pt1, P2(i2), P2(i2 + 1)) AndAlso ComponentMath.IsOnSect(pt2, P2(i2), P2(i2 + 1)) Then
                    Return True
                End If
            Next

        ElseIf TypeOf obj Is ArcBlock Then

            Dim EnAng As Double
            Dim StAng As Double
            Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            EnAng = 360.0 - CType(obj, ArcBlock).EndAng
            StAng = 360.0 - CType(obj, ArcBlock).StartAng
            Dim IsBreakArc1 As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt1)
            Dim IsBreakArc2 As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt2)
            ' For an arc target, both end points must lie within the arc's mirrored span.
            If IsBreakArc1 AndAlso IsBreakArc2 Then Return True
            Return False

        ElseIf TypeOf obj Is UnionBlock Then

            Dim tmpg As GraphicsBlock = Nothing
            Dim P2() As PointDouble
            Dim i2 As Integer

            For i2 = 1 To CType(obj, UnionBlock).data.Count
                tmpg = CType(obj, UnionBlock).data(i2)
                If TypeOf tmpg Is PolyLineBlock Then
                    P2 = CType(tmpg, PolyLineBlock).ps
                    For i3 As Integer = 0 To P2.Length - 2
                        ' Each union member is tested independently, so both end points must lie
                        ' on the same segment or the same member arc.
                        If ComponentMath.IsOnSect(pt1, P2(i3), P2(i3 + 1)) AndAlso ComponentMath.IsOnSect(pt2, P2(i3), P2(i3 + 1)) Then Return True
                    Next
                Else
                    Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(tmpg.DblMbr)
                    Dim r As Double = ComponentMath.GetRadiusByMbr(tmpg.DblMbr)
                    Dim EnAng As Double = 360.0 - CType(tmpg, ArcBlock).EndAng
                    Dim StAng As Double = 360.0 - CType(tmpg, ArcBlock).StartAng
                    Dim IsBreakArc1 As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt1)
                    Dim IsBreakArc2 As Boolean = ComponentMath.IsBreakArc(orPt, r, EnAng, StAng, pt2)
                    If IsBreakArc1 AndAlso IsBreakArc2 Then Return True
                End If
            Next
        Else
            Return False
        End If
        Return IsOnObjPath
    End Function

    ''' <summary>
    ''' 求得线或者弧形在obj上的符合的部分段
    ''' </summary>
    ''' <param name="obj">目标（已知）：线或者弧形</param>
    ''' <param name="Lineobj">对应的图形</param>
    ''' <param name="reObjs">返回</param>
    ''' <remarks>对Lineobj是复杂类型时，有BUG。obj是简单型时，正常</remarks>
    Public Shared Sub GetOnObjPath(ByVal obj As GraphicsBlock, ByVal Lineobj As GraphicsBlock, ByRef reObjs() As GraphicsBlock)
        ' reObjs is cleared first, so null inputs and cases with no overlap both return Nothing.
        reObjs = Nothing
        If obj Is Nothing Then Exit Sub
        If Lineobj Is Nothing Then Exit Sub
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Lineobj.GetBegEndPoint(pt1, pt2)

        If TypeOf obj Is PolyLineBlock Then

            Dim P2() As PointDouble = CType(obj, PolyLineBlock).ps
            If P2 Is Nothing Then Exit Sub
            Dim i2 As Integer
            Dim tmpg As GraphicsBlock
            Dim tmpg2 As GraphicsBlock
            For i2 = 0 To P2.Length - 2
                ' Each polyline segment is made into its own line object, so GetCrossPartObj works
                ' on one segment at a time. Results are appended in segment order, and segments
                ' with no overlap are skipped.
                tmpg2 = LayerObjectClass.ConstructGraphy(P2(i2), P2(i2 + 1))
                tmpg = LayerObjectClass.GetCrossPartObj(tmpg2, Lineobj)
                If tmpg Is Nothing Then Continue For
                If reObjs Is Nothing Then
                    ReDim reObjs(0)
                Else
                    ReDim Preserve reObjs(reObjs.Length)
                End If
                reObjs(reObjs.Length - 1) = tmpg
            Next

        ElseIf TypeOf obj Is ArcBlock Then

            ' An arc target needs only one GetCrossPartObj call, which yields at most one result.
            Dim tmpg As GraphicsBlock = LayerObjectClass.GetCrossPartObj(obj, Lineobj)
            If tmpg Is Nothing = False Then
                If reObjs Is Nothing Then
                    ReDim reObjs(0)
                Else
                    ReDim Preserve reObjs(reObjs.Length)
                End If
                reObjs(reObjs.Length - 1) = tmpg
            End If

        ElseIf TypeOf obj Is UnionBlock Then

            Dim tmpg As GraphicsBlock = Nothing
            Dim tmpg2 As GraphicsBlock = Nothing

            Dim i2 As Integer
            ' Both branches pass the member itself to GetCrossPartObj. Unlike the polyline case
            ' above, polyline members of a union are not split into segments.
            For i2 = 1 To CType(obj, UnionBlock).data.Count
                tmpg = CType(obj, UnionBlock).data(i2)
                If TypeOf tmpg Is PolyLineBlock Then
                    tmpg2 = LayerObjectClass.GetCrossPartObj(tmpg, Lineobj)
                    If tmpg2 Is Nothing = False Then
                        If reObjs Is Nothing Then
                            ReDim reObjs(0)
                        Else
                            ReDim Preserve reObjs(reObjs.Length)
                        End If
                        reObjs(reObjs.Length - 1) = tmpg2
                    End If
                Else
                    tmpg2 = LayerObjectClass.GetCrossPartObj(tmpg, Lineobj)
                    If tmpg2 Is Nothing = False Then
                        If reObjs Is Nothing Then
                            ReDim reObjs(0)
                        Else
                            ReDim Preserve reObjs(reObjs.Length)
                        End If
                        reObjs(reObjs.Length - 1) = tmpg2
                    End If
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' 线段点排序
    ''' </summary>
    ''' <param name="Ps">点集合 (按顺序输出)</param>
    ''' <param name="pt1">线的开始点</param>
    Public Shared Sub OrderLine(ByRef Ps() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        ' A null list returns unchanged.
        If Ps Is Nothing Then Return

        ' OrderLineArc receives Ps together with a new, empty PolyLineBlock as the shape argument;
        ' OrderArc instead passes the real ArcBlock.
        ComponentMath.OrderLineArc(Ps, New PolyLineBlock)

        Dim tmppts() As PointDouble = Nothing
        Dim i As Integer
        For i = 0 To Ps.Length - 1
            ' Only points within the pt1-pt2 extent are kept, in their sorted order. Ps becomes
            ' Nothing when none remain.
            If ComponentMath.IsBreakLine(pt1, pt2, Ps(i)) Then
                If tmppts Is Nothing Then
                    ReDim tmppts(0)
                Else
                    ReDim Preserve tmppts(tmppts.Length)
                End If
                tmppts(tmppts.Length - 1) = Ps(i)
            End If
        Next
        Ps = tmppts
    End Sub

    ''' <summary>
    ''' 弧形测试
    ''' </summary>
    ''' <param name="Ps">点序列-----处理后输出</param>
    ''' <param name="obj">弧形</param>
    Public Shared Sub OrderArc(ByRef Ps() As PointDouble, ByVal obj As ArcBlock)
        ' Centre and radius are read before the null check on Ps, so obj must not be Nothing even
        ' when Ps is.
        Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)

        If Ps Is Nothing Then Return
        ComponentMath.OrderLineArc(Ps, obj)

        Dim tmppts() As PointDouble = Nothing
        Dim i As Integer
        Dim pt1, pt2 As New PointDouble
        obj.GetBegEndPoint(pt1, pt2)
        For i = 0 To Ps.Length - 1
            ' Points are filtered against the same mirrored span used by the callers, and the
            ' order set by OrderLineArc is kept. If every point is dropped, Ps becomes Nothing,
            ' which each caller checks.
            If ComponentMath.IsBreakArc(orPt, r, 360.0 - obj.EndAng, 360.0 - obj.StartAng, Ps(i)) Then
                If tmppts Is Nothing Then
                    ReDim tmppts(0)
                Else
                    ReDim Preserve tmppts(tmppts.Length)
                End If
                tmppts(tmppts.Length - 1) = Ps(i)
            End If
        Next
        Ps = tmppts
    End Sub
    ''' <summary>
    ''' 求得两点夹角的弧形的其中一点
    ''' </summary>
    ''' <param name="obj">弧形</param>
    ''' <param name="Pt1">弧形上的一个点</param>
    ''' <param name="Pt2">弧形上的另一个点</param>
    Public Shared Function GetMidPt(ByVal obj As ArcBlock, ByVal Pt1 As PointDouble, ByVal Pt2 As PointDouble) As PointDouble
        Dim orPt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
        Dim StAngle As Double = 0.0
        Dim EnAngle As Double = 0.0
        ' GetBegEndPtAngle turns the two points into angles on obj. Their plain average is taken:
        ' for example, 40 and 100 give 70, and GetExtendPt places the result at that angle on
        ' radius r.
        Call LayerObjectClass.GetBegEndPtAngle(Pt1, Pt2, obj, StAngle, EnAngle)
        Dim LineAngle As Double = (StAngle + EnAngle) / 2.0
        GetMidPt = ComponentMath.GetExtendPt(orPt, LineAngle, r)
    End Function
    ''' <summary>
    ''' 求得2条直线的交点
    ''' </summary>
    ''' <param name="line1pt1">线1的点1</param>
    ''' <param name="line1pt2">线1的点2</param>
    ''' <param name="line2pt1">线2的点1</param>
    ''' <param name="line2pt2">线2的点2</param>
    Public Shared Function GetPt(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As PointDouble
        Dim sectPt As New PointDouble
        If Math.Abs(line2pt1.X - line2pt2.X) < 1.0 Then
            If Math.Abs(line1pt1.X - line1pt2.X) < 1.0 Then Return Nothing
            sectPt.X = line2pt1.X
            sectPt.Y = (line1pt1.Y - line1pt2.Y) / (line1pt1.X - line1pt2.X) * (line2pt1.X - line1pt1.X) + line1pt1.Y
        ElseIf Math.Abs(line2pt1.Y - line2pt2.Y) < 1.0 Then
            If Math.Abs(line1pt1.Y - line1pt2.Y) < 1.0 Then Return Nothing
            sectPt.Y = line2pt1.Y
            sectPt.X = (line1pt1.X - line1pt2.X) / (line1pt1.Y - line1pt2.Y) * (line2pt1.Y - line1pt1.Y) + line1pt1.X
        Else
            Return Nothing
        End If
        Return sectPt

    End Function
    ''' <summary>
    ''' 测试x轴向的线和MBR是否相交
    ''' </summary>
    Public Shared Function IsLineOverMbr(ByVal Obj As GraphicsBlock, ByVal mbr As MBRDoubleVar) As Boolean
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        ' The object's begin and end points are passed to the two-point IsLineOverMbr overload.
        Obj.GetBegEndPoint(pt1, pt2)
        IsLineOverMbr = IsLineOverMbr(pt1, pt2, mbr)
    End Function

  
End Class
