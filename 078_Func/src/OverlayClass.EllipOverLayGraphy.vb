' Finds which parts of a circle, built from an ellipse block's bounding rectangle, lie inside a
' fill region or on top of another graphic, and returns those parts as arcs in ArcObjs. The circle
' is cut at every point where it crosses obj: each polyline segment, each union member, or the
' other arc or ellipse. Each resulting sub-arc is kept or dropped by testing its midpoint against
' obj's outline and against Path. Kept pieces are merged by UnionArc and rebuilt with
' ConstructGraphy. IsMbrOver, OrderArc, GetMidPt, IsOnObjPath and UnionArc are shared helpers of
' the partial class.
Option Strict Off
Option Explicit On

Imports CadLib
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class OverlayClass

    '椭圆压着图形
    '参数说明
    'EllipObj  圆弧
    'IsLineOver 是否此线被压住 true  in ArcObjs 否则出界的直线段
    'ArcObjs 此线被压住弧集合
    Public Shared Sub EllipOverLayGraphy(ByVal EllipObj As CadLib.EllipseBlock, ByVal mbr1 As CadLib.MBRDoubleVar, ByVal mbrcol1 As Collection, ByVal obj As CadLib.GraphicsBlock, ByVal mbr2 As CadLib.MBRDoubleVar, ByVal mbrcol2 As Collection, ByVal Path As Drawing2D.GraphicsPath, ByVal IsLineOver As Boolean, ByRef ArcObjs() As CadLib.ArcBlock)

        ' A Nothing obj exits before ArcObjs is reset, so the caller's array is left as it was;
        ' every later exit leaves ArcObjs Nothing unless arcs were added.
        If obj Is Nothing Then Exit Sub
        ArcObjs = Nothing
        If Not IsMbrOver(mbr1, mbr2) Then Exit Sub

        ' The ellipse is handled as a circle whose centre and radius are both derived from its
        ' double MBR.
        Dim ObjP As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(EllipObj.DblMbr)
        Dim EllipR As Double = Func.ComponentMath.GetRadiusByMbr(EllipObj.DblMbr)
        ' A 0 to 360 sweep makes SourArcBlock a full circle, and the points at both sweep ends
        ' seed the list of cut points.
        Dim StartAngle As Double = 0
        Dim EndAngle As Double = 360
        Dim StartP As New CadLib.PointDouble
        Dim EndP As New CadLib.PointDouble
        StartP = Func.ComponentMath.GetExtendPt(ObjP, StartAngle, EllipR)
        EndP = Func.ComponentMath.GetExtendPt(ObjP, EndAngle, EllipR)
        ' Seeding Ps1 with both sweep ends lets consecutive cut points cover the whole circle; a
        ' crossing equal to either end is skipped so it is not added twice.
        Dim EndPs(1) As CadLib.PointDouble
        EndPs(0) = StartP
        EndPs(1) = EndP
        Dim SourArcBlock As ArcBlock = Func.LayerObjectClass.ConstructGraphy(ObjP, EllipR, StartAngle, EndAngle)
        If TypeOf obj Is PolyLineBlock Then
            Dim Ps1(1) As CadLib.PointDouble
            Ps1(0) = EndPs(0)
            Ps1(1) = EndPs(1)
            Dim PS() As CadLib.PointDouble
            Dim ArcInterPs() As CadLib.PointDouble
            PS = CType(obj, CadLib.PolyLineBlock).ps
            For i As Integer = 0 To PS.Length - 2
                ' mbrcol2 is a 1-based Collection holding one box per segment, so segment i (PS(i)
                ' to PS(i+1)) is gated by item i+1; a segment whose box misses mbr1 is never
                ' intersected.
                If Not IsMbrOver(mbr1, mbrcol2.Item(i + 1)) Then Continue For
                ArcInterPs = Nothing
                Func.ComponentMath.GetArcLineIntersectPt(PS(i), PS(i + 1), ObjP, EllipR, StartAngle, EndAngle, ArcInterPs)
                ' An intersection result with fewer than two points adds no cut points for this
                ' segment.
                If ArcInterPs Is Nothing OrElse ArcInterPs.Length < 2 Then Continue For

                For j As Integer = 0 To ArcInterPs.Length - 1
                    ' A point counts only if it lies on the circle's sweep and within the segment
                    ' itself, not on the segment's extension.
                    If Func.ComponentMath.IsBreakArc(ObjP, EllipR, StartAngle, EndAngle, ArcInterPs(j)) Then
                        If Func.ComponentMath.IsBreakLine(PS(i), PS(i + 1), ArcInterPs(j)) Then
                            If Func.ComponentMath.IsSamePoint(ArcInterPs(j), Ps1(0)) Or Func.ComponentMath.IsSamePoint(ArcInterPs(j), Ps1(1)) Then
                                Continue For
                            Else
                                ' Grows Ps1 by one slot, so the new crossing is appended after the
                                ' two seeded ends.
                                ReDim Preserve Ps1(Ps1.Length)
                                Ps1(Ps1.Length - 1) = ArcInterPs(j)
                            End If
                        End If
                    End If
                Next
            Next
            ' OrderArc may set Ps1 to Nothing, hence the check that follows. Consecutive entries
            ' are then read as sub-arc ends: for example, ends at 0° and 360° with crossings at
            ' 90° and 270° give sub-arcs 0–90, 90–270 and 270–360.
            OrderArc(Ps1, SourArcBlock)
            If Ps1 Is Nothing Then Exit Sub
            Dim TestP As PointF
            Dim Ps2() As CadLib.PointDouble = Nothing
            For i As Integer = 0 To Ps1.Length - 2
                ' Each sub-arc is judged by its midpoint on SourArcBlock, converted to a
                ' single-precision PointF for the GraphicsPath test.
                TestP = Func.ComponentMath.PointDblToPointF(GetMidPt(SourArcBlock, Ps1(i), Ps1(i + 1)))
                ' A midpoint off obj's outline is kept only if it falls inside Path's fill region;
                ' a midpoint on the outline is kept only when IsLineOver is True.
                If Not IsOnObjPath(obj, New CadLib.PointDouble(TestP.X, TestP.Y)) Then
                    If Not Path.IsVisible(TestP) Then Continue For
                Else
                    If Not IsLineOver Then Continue For
                End If
                If Ps2 Is Nothing Then
                    ReDim Ps2(1)
                Else
                    ' Ps2 grows by two slots per kept sub-arc. For example, length 2 becomes 4,
                    ' and the pair is written to indices 2 and 3, so Ps2 stays a flat list of
                    ' start/end pairs.
                    ReDim Preserve Ps2(Ps2.Length + 1)
                End If
                Ps2(Ps2.Length - 2) = Ps1(i)
                Ps2(Ps2.Length - 1) = Ps1(i + 1)
            Next
            If Ps2 Is Nothing Then Exit Sub
            Dim UnionArea() As Double = Nothing
            ' UnionArc merges the kept pairs about centre ObjP into UnionArea, which is then read
            ' two values at a time as a start angle and an end angle.
            UnionArc(Ps2, ObjP, UnionArea)
            For i As Integer = 0 To UnionArea.Length - 1 Step 2
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ' Each merged pair becomes an arc on the same circle, with the angles passed in
                ' the same positions as the full sweep at the top.
                ArcObjs(ArcObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(ObjP, EllipR, UnionArea(i), UnionArea(i + 1))
            Next
        ElseIf TypeOf obj Is UnionBlock Then
            Dim ps1(1) As CadLib.PointDouble
            ps1(0) = EndPs(0)
            ps1(1) = EndPs(1)
            Dim objTemp As CadLib.GraphicsBlock = Nothing
            ' Union members are read 1 to Count, and mbrcol2 item c is member c's box; members
            ' whose box misses mbr1 contribute no cut points.
            For c As Integer = 1 To CType(obj, CadLib.UnionBlock).data.Count
                If Not IsMbrOver(mbr1, mbrcol2.Item(c)) Then Continue For
                objTemp = CType(obj, CadLib.UnionBlock).data.Item(c)
                If TypeOf objTemp Is CadLib.PolyLineBlock Then
                    Dim PS() As CadLib.PointDouble
                    Dim ArcInterPs() As CadLib.PointDouble
                    PS = CType(objTemp, CadLib.PolyLineBlock).ps
                    For i As Integer = 0 To PS.Length - 2
                        ArcInterPs = Nothing
                        Func.ComponentMath.GetArcLineIntersectPt(PS(i), PS(i + 1), ObjP, EllipR, StartAngle, EndAngle, ArcInterPs)
                        If ArcInterPs Is Nothing OrElse ArcInterPs.Length < 2 Then Continue For
                        For j As Integer = 0 To ArcInterPs.Length - 1
                            If Func.ComponentMath.IsBreakArc(ObjP, EllipR, StartAngle, EndAngle, ArcInterPs(j)) Then
                                If Func.ComponentMath.IsBreakLine(PS(i), PS(i + 1), ArcInterPs(j)) Then
                                    If Func.ComponentMath.IsSamePoint(ArcInterPs(j), ps1(0)) Or Func.ComponentMath.IsSamePoint(ArcInterPs(j), ps1(1)) Then
                                        Continue For
                                    Else
                                        ReDim Preserve ps1(ps1.Length)
                                        ps1(ps1.Length - 1) = ArcInterPs(j)
                                    End If
                                End If
                            End If
                        Next
                    Next
                Else
                    ' Any member that is not a polyline is treated as a circle from its MBR, and
                    ' its sweep is read through an ArcBlock cast.
                    Dim OtherP As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(objTemp.DblMbr)
                    Dim objR As Double = Func.ComponentMath.GetRadiusByMbr(objTemp.DblMbr)
                    Dim arcInterPs() As CadLib.PointDouble = Nothing
                    Func.ComponentMath.GetTowArcIntersectPt(ObjP, EllipR, OtherP, objR, arcInterPs)
                    If arcInterPs Is Nothing OrElse arcInterPs.Length < 2 Then Continue For
                    For j As Integer = 0 To arcInterPs.Length - 1
                        If Func.ComponentMath.IsBreakArc(ObjP, EllipR, StartAngle, EndAngle, arcInterPs(j)) Then
                            ' The member's sweep is mirrored as 360 − EndAng to 360 − StartAng;
                            ' for example, StartAng 30 and EndAng 120 are tested as 240 to 330.
                            If Func.ComponentMath.IsBreakArc(OtherP, objR, 360 - CType(objTemp, CadLib.ArcBlock).EndAng, 360 - CType(objTemp, CadLib.ArcBlock).StartAng, arcInterPs(j)) Then
                                If Func.ComponentMath.IsSamePoint(arcInterPs(j), ps1(0)) Or Func.ComponentMath.IsSamePoint(arcInterPs(j), ps1(1)) Then
                                    Continue For
                                Else
                                    ReDim Preserve ps1(ps1.Length)
                                    ps1(ps1.Length - 1) = arcInterPs(j)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' From here the cut points go through the same ordering, midpoint selection and merge
            ' as in the polyline branch.
            OrderArc(ps1, SourArcBlock)
            If ps1 Is Nothing Then Exit Sub
            Dim TestP As PointF
            Dim Ps2() As CadLib.PointDouble = Nothing
            For i As Integer = 0 To ps1.Length - 2
                TestP = Func.ComponentMath.PointDblToPointF(GetMidPt(SourArcBlock, ps1(i), ps1(i + 1)))
                If Not IsOnObjPath(obj, New CadLib.PointDouble(TestP.X, TestP.Y)) Then
                    If Not Path.IsVisible(TestP) Then Continue For
                Else
                    If Not IsLineOver Then Continue For
                End If
                If Ps2 Is Nothing Then
                    ReDim Ps2(1)
                Else
                    ReDim Preserve Ps2(Ps2.Length + 1)
                End If
                Ps2(Ps2.Length - 2) = ps1(i)
                Ps2(Ps2.Length - 1) = ps1(i + 1)
            Next
            If Ps2 Is Nothing Then Exit Sub
            Dim UnionArea() As Double = Nothing
            UnionArc(Ps2, ObjP, UnionArea)
            For i As Integer = 0 To UnionArea.Length - 1 Step 2
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(ObjP, EllipR, UnionArea(i), UnionArea(i + 1))
            Next
        ElseIf TypeOf obj Is CadLib.ArcBlock Or TypeOf obj Is CadLib.EllipseBlock Then

            Dim Ps1(1) As CadLib.PointDouble
            Ps1(0) = EndPs(0)
            Ps1(1) = EndPs(1)
            Dim ObjTemp As CadLib.GraphicsBlock = Nothing
            '解决非重合的大半径圆弧自相交的问题--
            If Not IsMbrOver(mbr1, mbr2) Then Exit Sub
            ObjTemp = obj

            ' The other arc or ellipse is also reduced to a circle from its own MBR before the two
            ' circles are intersected.
            Dim OtherP As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(ObjTemp.DblMbr)
            Dim objR As Double = Func.ComponentMath.GetRadiusByMbr(ObjTemp.DblMbr)
            Dim ArcInterPs() As CadLib.PointDouble = Nothing
            Func.ComponentMath.GetTowArcIntersectPt(ObjP, EllipR, OtherP, objR, ArcInterPs)
            ' Without two crossings, an arc is produced only when both centres coincide; it is
            ' then the full circle of EllipR. Circles that are not concentric yield nothing.
            If ArcInterPs Is Nothing OrElse ArcInterPs.Length < 2 Then
                If Func.ComponentMath.IsSamePoint(ObjP, OtherP) Then
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    Dim TempR As Double = 0
                    If EllipR < objR Then
                        TempR = EllipR
                    Else
                        TempR = objR
                    End If
                    ArcObjs(ArcObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(ObjP, EllipR, 0, 360)
                End If
            Else
                ' An ellipse obj keeps the full 0 to 360 range, while an ArcBlock uses its
                ' mirrored sweep.
                Dim OtherStart As Double = StartAngle
                Dim OtherEnd As Double = EndAngle
                If TypeOf ObjTemp Is CadLib.ArcBlock Then
                    OtherStart = 360 - CType(ObjTemp, CadLib.ArcBlock).EndAng
                    OtherEnd = 360 - CType(ObjTemp, CadLib.ArcBlock).StartAng
                End If
                For j As Integer = 0 To ArcInterPs.Length - 1
                    If Func.ComponentMath.IsBreakArc(ObjP, EllipR, StartAngle, EndAngle, ArcInterPs(j)) Then
                        ' Same mirrored range as for union members when obj is an ArcBlock; an
                        ' ellipse is tested over the full circle.
                        If Func.ComponentMath.IsBreakArc(OtherP, objR, OtherStart, OtherEnd, ArcInterPs(j)) Then
                            If Func.ComponentMath.IsSamePoint(ArcInterPs(j), Ps1(0)) Or Func.ComponentMath.IsSamePoint(ArcInterPs(j), Ps1(1)) Then
                                Continue For
                            Else
                                ReDim Preserve Ps1(Ps1.Length)
                                Ps1(Ps1.Length - 1) = ArcInterPs(j)
                            End If
                        End If
                    End If
                Next
                ' Same ordering and empty-result exit as in the other branches; consecutive cut
                ' points become the sub-arcs to test.
                OrderArc(Ps1, SourArcBlock)
                If Ps1 Is Nothing Then Exit Sub
                Dim TestP As PointF
                Dim Ps2() As CadLib.PointDouble = Nothing
                ' Midpoint selection uses the same rule: inside Path's fill when off obj's
                ' outline, or on the outline only when IsLineOver is True.
                For i As Integer = 0 To Ps1.Length - 2
                    TestP = Func.ComponentMath.PointDblToPointF(GetMidPt(SourArcBlock, Ps1(i), Ps1(i + 1)))
                    If Not IsOnObjPath(obj, New CadLib.PointDouble(TestP.X, TestP.Y)) Then
                        If Not Path.IsVisible(TestP) Then Continue For
                    Else
                        If Not IsLineOver Then Continue For
                    End If
                    If Ps2 Is Nothing Then
                        ReDim Ps2(1)
                    Else
                        ReDim Preserve Ps2(Ps2.Length + 1)
                    End If
                    Ps2(Ps2.Length - 2) = Ps1(i)
                    Ps2(Ps2.Length - 1) = Ps1(i + 1)
                Next
                If Ps2 Is Nothing Then Exit Sub

                Dim UnionArea() As Double = Nothing
                UnionArc(Ps2, ObjP, UnionArea)
                ' UnionArea is consumed in start/end pairs, and each pair is appended to ArcObjs
                ' as one arc of radius EllipR about ObjP.
                For i As Integer = 0 To UnionArea.Length - 1 Step 2
                    If ArcObjs Is Nothing Then
                        ReDim ArcObjs(0)
                    Else
                        ReDim Preserve ArcObjs(ArcObjs.Length)
                    End If
                    ArcObjs(ArcObjs.Length - 1) = Func.LayerObjectClass.ConstructGraphy(ObjP, EllipR, UnionArea(i), UnionArea(i + 1))
                Next
            End If
        End If
    End Sub

End Class
