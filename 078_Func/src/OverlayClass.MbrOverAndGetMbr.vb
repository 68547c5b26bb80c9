' Tests whether segments, arcs and boxes touch a rectangular search box, and builds bounding boxes
' for the CadLib drawing objects those tests need. Box builders pad their sides by 1.0 taken from
' segment or arc endpoints, and IsMbrOver also allows 1.0 of slack, so near-touching shapes count
' as overlapping. IsArcOverMbr runs GetMbrByAreaObj, then GetMbrByLineObj, then GetMbrByArc, then
' IsMbrOver. IsLineOverMbr instead clips the segment edge by edge, using GetAreaBitValue codes and
' the points GetPt returns. Every member is Shared and keeps no state between calls.
Imports CadLib

Partial Public Class OverlayClass


    ''' <summary>
    ''' Returns True when the segment pt1-pt2 is taken to touch mbr. The trivial cases are settled
    ''' from the endpoint region codes. Otherwise the segment is cut against the XMin, XMax, YMin
    ''' and YMax edge lines in that order. Each cut keeps only the part whose codes do not put both
    ''' ends outside the same side. pt1 and pt2 are ByVal, so the trimming never reaches the caller.
    ''' </summary>
    Public Shared Function IsLineOverMbr(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal mbr As MBRDoubleVar) As Boolean

        ' Each code is an Integer bit set. A code of 0 means the point lies in the box, and the
        ' shared-bit tests below treat a common set bit as "both points beyond the same side".
        Dim areabit1 As Integer = GetAreaBitValue(pt1, mbr)
        Dim areabit2 As Integer = GetAreaBitValue(pt2, mbr)
        ' Both endpoints lie inside, so the whole segment does.
        If areabit1 = 0 AndAlso areabit2 = 0 Then Return True
        ' The Integer result of And becomes Boolean, so any nonzero common bit rejects the
        ' segment: both ends lie outside the same side and it cannot reach the box.
        If (areabit1 And areabit2) Then Return False
        ' The endpoint codes share no bit here. A segment whose two X values, or two Y values,
        ' differ by less than 1.0 is then accepted at once, without the edge clipping below.
        If Math.Abs(pt1.X - pt2.X) < 1.0 Then
            Return True
        End If
        If Math.Abs(pt1.Y - pt2.Y) < 1.0 Then
            Return True
        End If

        ' First cut, against the line through the XMin edge. ptl1 and ptl2 are that edge's two
        ' corners.
        Dim ptl1 As New PointDouble(mbr.XMin, mbr.YMin)
        Dim ptl2 As New PointDouble(mbr.XMin, mbr.YMax)
        ' ptmid is the point GetPt returns for the segment and the edge line. The code uses it as
        ' the split point between the two halves pt1-ptmid and ptmid-pt2.
        Dim ptmid As PointDouble = GetPt(pt1, pt2, ptl1, ptl2)
        ' tmp2 and tmp4 are both the code of ptmid. tmp1 and tmp2 describe the half pt1-ptmid, and
        ' tmp3 and tmp4 describe the half ptmid-pt2.
        Dim tmp1 As Integer = GetAreaBitValue(pt1, mbr)
        Dim tmp2 As Integer = GetAreaBitValue(ptmid, mbr)
        Dim tmp3 As Integer = GetAreaBitValue(pt2, mbr)
        Dim tmp4 As Integer = GetAreaBitValue(ptmid, mbr)
        ' If both halves lie wholly beyond some side, nothing of the segment can be in the box.
        If (tmp1 And tmp2) AndAlso (tmp3 And tmp4) Then
            Return False
        ElseIf (tmp1 And tmp2) Then
            pt1 = ptmid
            pt2 = pt2
        ElseIf (tmp3 And tmp4) Then
            pt1 = pt1
            pt2 = ptmid
        End If
        ' Second cut, against the XMax edge. It works on the segment left over from the XMin cut,
        ' so the order of cuts matters.
        ptl1 = New PointDouble(mbr.XMax, mbr.YMin)
        ptl2 = New PointDouble(mbr.XMax, mbr.YMax)
        ptmid = GetPt(pt1, pt2, ptl1, ptl2)
        tmp1 = GetAreaBitValue(pt1, mbr)
        tmp2 = GetAreaBitValue(ptmid, mbr)
        tmp3 = GetAreaBitValue(pt2, mbr)
        tmp4 = GetAreaBitValue(ptmid, mbr)
        If (tmp1 And tmp2) AndAlso (tmp3 And tmp4) Then
            Return False
        ElseIf (tmp1 And tmp2) Then
            pt1 = ptmid
            pt2 = pt2
        ElseIf (tmp3 And tmp4) Then
            pt1 = pt1
            pt2 = ptmid
        End If
        ' Third cut, against the YMin edge, again on the already trimmed segment.
        ptl1 = New PointDouble(mbr.XMin, mbr.YMin)
        ptl2 = New PointDouble(mbr.XMax, mbr.YMin)
        ptmid = GetPt(pt1, pt2, ptl1, ptl2)
        tmp1 = GetAreaBitValue(pt1, mbr)
        tmp2 = GetAreaBitValue(ptmid, mbr)
        tmp3 = GetAreaBitValue(pt2, mbr)
        tmp4 = GetAreaBitValue(ptmid, mbr)
        If (tmp1 And tmp2) AndAlso (tmp3 And tmp4) Then
            Return False
        ElseIf (tmp1 And tmp2) Then
            pt1 = ptmid
            pt2 = pt2
        ElseIf (tmp3 And tmp4) Then
            pt1 = pt1
            pt2 = ptmid
        End If
        ' Last cut, against the YMax edge. It only rejects and never trims, because no later step
        ' would use a trimmed segment.
        ptl1 = New PointDouble(mbr.XMin, mbr.YMax)
        ptl2 = New PointDouble(mbr.XMax, mbr.YMax)
        ptmid = GetPt(pt1, pt2, ptl1, ptl2)
        tmp1 = GetAreaBitValue(pt1, mbr)
        tmp2 = GetAreaBitValue(ptmid, mbr)
        tmp3 = GetAreaBitValue(pt2, mbr)
        tmp4 = GetAreaBitValue(ptmid, mbr)
        If (tmp1 And tmp2) AndAlso (tmp3 And tmp4) Then
            Return False
        End If

        ' No cut ruled the segment out, so it counts as touching the box.
        Return True
    End Function

    ''' <summary>
    ''' Only bounding boxes are compared. An arc whose box overlaps mbr passes even when the curve
    ''' itself misses it. The one-argument GetMbrByAreaObj sends an ArcBlock through GetMbrByLineObj
    ''' to GetMbrByArc.
    ''' </summary>
    Public Shared Function IsArcOverMbr(ByVal Obj As ArcBlock, ByVal mbr As MBRDoubleVar) As Boolean
        Dim Objmbr As MBRDoubleVar = GetMbrByAreaObj(Obj)
        Return IsMbrOver(Objmbr, mbr)
    End Function


    ''' <summary>
    ''' Two boxes count as overlapping unless one lies more than 1.0 beyond the other on some axis.
    ''' Example: mbr1.XMin = 10.5 and mbr2.XMax = 10 gives 10.5 &gt; 11, which is False, so they
    ''' still overlap. With XMin = 11.5 they do not.
    ''' </summary>
    Public Shared Function IsMbrOver(ByVal mbr1 As MBRDoubleVar, ByVal mbr2 As MBRDoubleVar) As Boolean
        If mbr1.XMin > mbr2.XMax + 1.0 Then Return False
        If mbr1.XMax < mbr2.XMin - 1.0 Then Return False
        If mbr1.YMin > mbr2.YMax + 1.0 Then Return False
        If mbr1.YMax < mbr2.YMin - 1.0 Then Return False
        Return True
    End Function

#Region "根据几何对象求mbr"
    ''' <summary>
    ''' Builds the box of a segment, widened by 1.0 on every side. Example: (3,5) and (1,2) give X
    ''' from 0 to 4 and Y from 1 to 6. Equal coordinates take the Else branch, which gives the same
    ''' box.
    ''' </summary>
    Public Shared Function GetMbrByLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As MBRDoubleVar
        Dim mbr As New MBRDoubleVar
        If pt1.X < pt2.X Then
            mbr.XMin = pt1.X - 1.0
            mbr.XMax = pt2.X + 1.0
        Else
            mbr.XMin = pt2.X - 1.0
            mbr.XMax = pt1.X + 1.0
        End If
        If pt1.Y < pt2.Y Then
            mbr.YMin = pt1.Y - 1.0
            mbr.YMax = pt2.Y + 1.0
        Else
            mbr.YMin = pt2.Y - 1.0
            mbr.YMax = pt1.Y + 1.0
        End If
        Return mbr
    End Function
    ''' <summary>
    ''' Builds the box of the arc from sAng to eAng around ori with radius r. The code expects sAng
    ''' in 0..360 and eAng greater than sAng, and eAng may pass 360 (up to 540) when the arc wraps.
    ''' The sweep eAng - sAng picks a branch, and the start quadrant and eAng then tell which of 90,
    ''' 180, 270, 360, 450 or 540 the arc passes. Each side so passed is taken from the full
    ''' circle's box. The remaining sides come from the endpoints, padded by 1.0.
    ''' </summary>
    Public Shared Function GetMbrByArc(ByVal ori As PointDouble, ByVal r As Double, ByVal sAng As Double, ByVal eAng As Double) As MBRDoubleVar
        Dim allmbr As New MBRDoubleVar
        ' Box of the whole circle. Unlike the endpoint-derived sides, it has no 1.0 padding.
        allmbr.XMin = ori.X - r
        allmbr.XMax = ori.X + r
        allmbr.YMin = ori.Y - r
        allmbr.YMax = ori.Y + r


        ' pts and pt2 are the arc's start and end points on the circle, at sAng and eAng.
        Dim pts As PointDouble = ComponentMath.GetExtendPt(ori, sAng, r)
        Dim pt2 As PointDouble = ComponentMath.GetExtendPt(ori, eAng, r)

        ' Every side of mbr gets set only inside the branch that matches sweep and start angle.
        ' Any case that matches no branch returns mbr as it was created.
        Dim mbr As New MBRDoubleVar
        '半径起作用的个数为mbr的边数;
        If eAng - sAng >= 270.0 Then
            ' A sweep of 270 or more always passes at least three of the axis directions. The
            ' whole circle box is used here, even though one side may be slightly larger than the
            ' arc.
            Return allmbr
        ElseIf eAng - sAng >= 180.0 Then
            ' Sweep 180 to 270, starting at or before 90. The arc always passes 90 and 180 (top
            ' and left). If eAng reaches 270 it also passes the bottom, leaving only the right
            ' side to the endpoints.
            If sAng <= 90.0 Then
                If eAng >= 270 Then
                    '圆弧穿过三个象限,整个圆的外接矩形适用
                    mbr.XMin = allmbr.XMin
                    mbr.YMax = allmbr.YMax
                    mbr.YMin = allmbr.YMin
                    ' The right side is the larger endpoint X plus padding. For this start range,
                    ' 0 (or 360) is not inside the arc.
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                Else
                    '圆弧穿过两个象限,宽度和高度起作用
                    mbr.XMin = allmbr.XMin
                    mbr.YMax = allmbr.YMax
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                End If
            ElseIf sAng <= 180.0 Then
                '当起始角度大于90度小于180度时,圆弧只能跨三个象限最大
                If eAng >= 360 Then
                    '圆弧跨三个象限,圆的外接矩形适用
                    mbr.XMin = allmbr.XMin
                    mbr.XMax = allmbr.XMax
                    mbr.YMin = allmbr.YMin
                    ' Start in 90..180 with eAng at least 360: the arc passes 180, 270 and 360, so
                    ' only the top comes from the endpoints.
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                Else
                    '圆弧穿过两个象限,宽度和高度起作用
                    mbr.XMin = allmbr.XMin
                    mbr.YMin = allmbr.YMin
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                End If
            ElseIf sAng <= 270 Then
                '当起始角度大于180度小于270度时,圆弧只能跨三个象限最大
                If eAng >= 450 Then
                    '圆弧跨三个象限,圆的外接矩形适用
                    mbr.XMax = allmbr.XMax
                    mbr.YMax = allmbr.YMax
                    mbr.YMin = allmbr.YMin
                    ' Start in 180..270 with eAng at least 450: the arc passes 270, 360 and 450
                    ' (which is 90 again), so only the left side comes from the endpoints.
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                Else
                    '圆弧穿过两个象限,宽度和高度起作用
                    mbr.XMax = allmbr.XMax
                    mbr.YMin = allmbr.YMin
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                End If
            ElseIf sAng <= 360.0 Then
                ' Start in 270..360 with eAng at least 540: the arc passes 360, 450 and 540
                ' (right, top, left), so only the bottom comes from the endpoints.
                If eAng >= 540.0 Then
                    mbr.XMax = allmbr.XMax
                    mbr.XMin = allmbr.XMin
                    mbr.YMax = allmbr.YMax
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                Else
                    ' Start in 270..360 with eAng below 540: only 360 and 450 are passed, giving
                    ' right and top. Left and bottom come from the endpoints.
                    mbr.XMax = allmbr.XMax
                    mbr.YMax = allmbr.YMax
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                End If
            End If
        ElseIf eAng - sAng >= 90.0 Then
            '当角度大于90度时,两个端点的矩形在圆矩形边界上的修改起作用
            If sAng <= 90.0 Then
                '圆弧跨两个象限起始角度在第一象限时,圆的最大外接矩形给了上边界和左边界;
                If eAng >= 180.0 Then
                    ' Sweep 90 to 180 from a start at or before 90: the arc always passes 90
                    ' (top). With eAng at 180 or more it also passes 180 (left).
                    mbr.XMin = allmbr.XMin
                    mbr.YMax = allmbr.YMax
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                Else
                    '否则圆弧只跨了两个象限,在圆的外接矩形的上边界起作用;
                    mbr.YMax = allmbr.YMax
                    ' Only the top is crossed, so both X sides come from the endpoints, in
                    ' whichever order their X values fall.
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                        mbr.XMin = pt2.X - 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                        mbr.XMin = pts.X - 1.0
                    End If
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                End If
            ElseIf sAng <= 180.0 Then
                '角度跨越两个象限,且起始角度在第二象限,则最大圆的外接矩形给定了左边界和下边界
                If eAng >= 270.0 Then
                    mbr.XMin = allmbr.XMin
                    mbr.YMin = allmbr.YMin
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                Else
                    '圆弧只跨越了两个象限，则圆的外接矩形在左边界上起作用
                    mbr.XMin = allmbr.XMin
                    If pts.X > pt2.X Then
                        mbr.XMax = pts.X + 1.0
                    Else
                        mbr.XMax = pt2.X + 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                        mbr.YMin = pt2.Y - 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                        mbr.YMin = pts.Y - 1.0
                    End If
                End If
            ElseIf sAng <= 270 Then
                ' Start in 180..270 reaching 360: the bottom (270) and right (360) come from the
                ' circle. Otherwise only the bottom is crossed.
                If eAng >= 360 Then
                    mbr.XMax = allmbr.XMax
                    mbr.YMin = allmbr.YMin
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                Else
                    '只跨两个象限
                    mbr.YMin = allmbr.YMin
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                        mbr.XMax = pt2.X + 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                        mbr.XMax = pts.X + 1.0
                    End If
                    If pts.Y > pt2.Y Then
                        mbr.YMax = pts.Y + 1.0
                    Else
                        mbr.YMax = pt2.Y + 1.0
                    End If
                End If
            ElseIf sAng <= 360 Then
                ' Start in 270..360: 360 is always crossed (right). Reaching 450 adds the top.
                If eAng >= 450 Then
                    '圆弧跨越了两个象限
                    mbr.XMax = allmbr.XMax
                    mbr.YMax = allmbr.YMax
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                    End If
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                Else
                    ' Only the right side is crossed, so top and bottom both come from the
                    ' endpoint Y values.
                    mbr.XMax = allmbr.XMax
                    If pts.Y < pt2.Y Then
                        mbr.YMin = pts.Y - 1.0
                        mbr.YMax = pt2.Y + 1.0
                    Else
                        mbr.YMin = pt2.Y - 1.0
                        mbr.YMax = pts.Y + 1.0
                    End If
                    If pts.X < pt2.X Then
                        mbr.XMin = pts.X - 1.0
                    Else
                        mbr.XMin = pt2.X - 1.0
                    End If
                End If
            End If
        ElseIf eAng - sAng < 90.0 Then
            '角度小于90度时,两个端点的矩形都起作用
            If sAng <= 90.0 Then
                '起始角度在第一象限
                If pts.X < pt2.X Then
                    ' Sweep under 90: the box starts as the padded box of the two endpoints. A
                    ' side is then widened to the circle only when the arc crosses the next axis
                    ' direction after its start quadrant.
                    mbr.XMin = pts.X - 1.0
                    mbr.XMax = pt2.X + 1.0
                Else
                    mbr.XMin = pt2.X - 1.0
                    mbr.XMax = pts.X + 1.0
                End If
                If pts.Y < pt2.Y Then
                    mbr.YMin = pts.Y - 1.0
                    mbr.YMax = pt2.Y + 1.0
                Else
                    mbr.YMin = pt2.Y - 1.0
                    mbr.YMax = pts.Y + 1.0
                End If

                ' Example: sAng 60 and eAng 120 cross 90, so YMax becomes the circle's top. With
                ' eAng 80 the endpoint box stays as it is.
                If eAng >= 90 Then
                    mbr.YMax = allmbr.YMax
                End If
            ElseIf sAng <= 180 Then
                '起始角度在第二象限
                If pts.X < pt2.X Then
                    mbr.XMin = pts.X - 1.0
                    mbr.XMax = pt2.X + 1.0
                Else
                    mbr.XMin = pt2.X - 1.0
                    mbr.XMax = pts.X + 1.0
                End If
                If pts.Y < pt2.Y Then
                    mbr.YMin = pts.Y - 1.0
                    mbr.YMax = pt2.Y + 1.0
                Else
                    mbr.YMin = pt2.Y - 1.0
                    mbr.YMax = pts.Y + 1.0
                End If
                ' Crossing 180 moves the left side out to the circle.
                If eAng >= 180 Then
                    mbr.XMin = allmbr.XMin
                End If
            ElseIf sAng <= 270 Then
                '起始角度在第三象限
                If pts.X < pt2.X Then
                    mbr.XMin = pts.X - 1.0
                    mbr.XMax = pt2.X + 1.0
                Else
                    mbr.XMin = pt2.X - 1.0
                    mbr.XMax = pts.X + 1.0
                End If
                If pts.Y < pt2.Y Then
                    mbr.YMin = pts.Y - 1.0
                    mbr.YMax = pt2.Y + 1.0
                Else
                    mbr.YMin = pt2.Y - 1.0
                    mbr.YMax = pts.Y + 1.0
                End If
                ' Crossing 270 moves the bottom out to the circle.
                If eAng >= 270.0 Then
                    mbr.YMin = allmbr.YMin
                End If

            ElseIf sAng <= 360 Then
                '起始角度在第四象限
                If pts.X < pt2.X Then
                    mbr.XMin = pts.X - 1.0
                    mbr.XMax = pt2.X + 1.0
                Else
                    mbr.XMin = pt2.X - 1.0
                    mbr.XMax = pts.X + 1.0
                End If
                If pts.Y < pt2.Y Then
                    mbr.YMin = pts.Y - 1.0
                    mbr.YMax = pt2.Y + 1.0
                Else
                    mbr.YMin = pt2.Y - 1.0
                    mbr.YMax = pts.Y + 1.0
                End If
                ' Crossing 360 moves the right side out to the circle.
                If eAng >= 360.0 Then
                    mbr.XMax = allmbr.XMax
                End If
            End If
        End If

        ' An sAng outside 0..360 matches no start branch, and the box keeps the fields of a new
        ' MBRDoubleVar.
        Return mbr
    End Function

    '注意:以下几个几何对象的外接矩形均不包括宽度的1/2,所以有的地方要注意;
    Public Shared Function GetMbrByLineObj(ByVal Lineobj As GraphicsBlock) As MBRDoubleVar
        ' Returns Nothing for a null object and for any type other than PolyLineBlock, ArcBlock,
        ' EllipseBlock or TextObjectBlock.
        If Lineobj Is Nothing Then Return Nothing
        Dim mbr As New MBRDoubleVar
        Dim BegP As PointDouble, EndP As PointDouble
        ' BegP and EndP are filled from the object. Only the PolyLineBlock branch uses them.
        Lineobj.GetBegEndPoint(BegP, EndP)
        If TypeOf Lineobj Is PolyLineBlock Then
            ' The box covers only the first and last points, padded by 1.0. Interior vertices of
            ' the polyline do not widen it.
            Return GetMbrByLine(BegP, EndP)
        ElseIf TypeOf Lineobj Is ArcBlock Then
            ' The centre and radius are taken from the arc's stored box.
            Dim ori As PointDouble = ComponentMath.GetOriginPtByMbr(Lineobj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(Lineobj.DblMbr)
            ' The stored angles are reflected and swapped, which keeps sAng below eAng when
            ' StartAng is below EndAng. Example: StartAng 30 and EndAng 120 give sAng 240 and eAng
            ' 330, a 90 sweep starting in 180..270.
            Dim sAng As Double = 360.0 - CType(Lineobj, ArcBlock).EndAng
            Dim eAng As Double = 360.0 - CType(Lineobj, ArcBlock).StartAng
            Return GetMbrByArc(ori, r, sAng, eAng)
        ElseIf TypeOf Lineobj Is EllipseBlock Then
            ' Ellipses and text use their stored box as it is, without the 1.0 padding.
            Return Lineobj.DblMbr
        ElseIf TypeOf Lineobj Is TextObjectBlock Then
            Return Lineobj.DblMbr
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the object's overall box and fills mbrcol with the boxes of its parts: one per
    ''' polyline segment, one per union member, or a single box for an ellipse or arc. mbrcol is a
    ''' one-based VB Collection.
    ''' </summary>
    Public Shared Function GetMbrByAreaObj(ByVal AreaObj As GraphicsBlock, ByRef mbrcol As Collection) As MBRDoubleVar
        ' mbrcol starts as Nothing, so a null or unsupported object leaves the caller with Nothing
        ' in both results.
        mbrcol = Nothing
        If AreaObj Is Nothing Then Return Nothing
        If TypeOf AreaObj Is PolyLineBlock Then
            mbrcol = New Collection
            ' ps.Length - 1 segments each add one padded box. With fewer than two points the loop
            ' does not run and mbrcol stays empty.
            For i As Integer = 0 To CType(AreaObj, PolyLineBlock).ps.Length - 2
                Dim mbr As New MBRDoubleVar
                mbr = GetMbrByLine(CType(AreaObj, PolyLineBlock).ps(i), CType(AreaObj, PolyLineBlock).ps(i + 1))
                mbrcol.Add(mbr)
            Next
            ' The overall box is the polyline's stored box, not the union of the segment boxes.
            Return AreaObj.DblMbr
        ElseIf TypeOf AreaObj Is UnionBlock Then
            Dim mbr As New MBRDoubleVar
            ' Starting from inverted extremes lets the first member's box replace every side. An
            ' empty union returns this inverted box, with XMin greater than XMax.
            mbr.XMax = Integer.MinValue
            mbr.YMax = Integer.MinValue
            mbr.XMin = Integer.MaxValue
            mbr.YMin = Integer.MaxValue
            Dim tmpmbr As MBRDoubleVar
            mbrcol = New Collection
            Dim t As GraphicsBlock
            ' data is indexed from 1 to Count. Each member goes through GetMbrByLineObj, so
            ' members are boxed as lines, arcs, ellipses or text.
            For i As Integer = 1 To CType(AreaObj, UnionBlock).data.Count
                t = CType(AreaObj, UnionBlock).data(i)
                tmpmbr = GetMbrByLineObj(t)
                mbrcol.Add(tmpmbr)
                ' Each side is widened to enclose this member's box, so the result is the union of
                ' all member boxes.
                If tmpmbr.XMax > mbr.XMax Then
                    mbr.XMax = tmpmbr.XMax
                End If
                If tmpmbr.YMax > mbr.YMax Then
                    mbr.YMax = tmpmbr.YMax
                End If
                If tmpmbr.XMin < mbr.XMin Then
                    mbr.XMin = tmpmbr.XMin
                End If
                If tmpmbr.YMin < mbr.YMin Then
                    mbr.YMin = tmpmbr.YMin
                End If
            Next
            Return mbr
        ElseIf TypeOf AreaObj Is EllipseBlock Then
            ' An ellipse is a single part, so its stored box is both the only entry and the
            ' overall result.
            mbrcol = New Collection
            mbrcol.Add(AreaObj.DblMbr)
            Return AreaObj.DblMbr
        ElseIf TypeOf AreaObj Is ArcBlock Then

            ' An arc is boxed from its reflected angles in the same way as in GetMbrByLineObj, and
            ' that one box is both the only entry and the result.
            Dim ori As PointDouble = ComponentMath.GetOriginPtByMbr(AreaObj.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(AreaObj.DblMbr)
            Dim sAng As Double = 360.0 - CType(AreaObj, ArcBlock).EndAng
            Dim eAng As Double = 360.0 - CType(AreaObj, ArcBlock).StartAng
            Dim mbr As MBRDoubleVar = GetMbrByArc(ori, r, sAng, eAng)
            mbrcol = New Collection
            mbrcol.Add(mbr)
            Return mbr
        Else
            ' mbrcol stays Nothing for other types.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same overall box as the overload above, but without the per-part collection.
    ''' </summary>
    Public Shared Function GetMbrByAreaObj(ByVal AreaObj As GraphicsBlock) As MBRDoubleVar
        If AreaObj Is Nothing Then Return Nothing
        If TypeOf AreaObj Is PolyLineBlock Then
            ' A polyline returns its stored box, whereas GetMbrByLineObj would box only its end
            ' points.
            Return AreaObj.DblMbr
        ElseIf TypeOf AreaObj Is UnionBlock Then
            ' Union members are merged in the same way as above. An empty union again gives an
            ' inverted box.
            Dim mbr As New MBRDoubleVar
            mbr.XMax = Integer.MinValue
            mbr.YMax = Integer.MinValue
            mbr.XMin = Integer.MaxValue
            mbr.YMin = Integer.MaxValue
            Dim tmpmbr As MBRDoubleVar
            Dim t As GraphicsBlock
            For i As Integer = 1 To CType(AreaObj, UnionBlock).data.Count
                t = CType(AreaObj, UnionBlock).data(i)
                tmpmbr = GetMbrByLineObj(t)
                If tmpmbr.XMax > mbr.XMax Then
                    mbr.XMax = tmpmbr.XMax
                End If
                If tmpmbr.YMax > mbr.YMax Then
                    mbr.YMax = tmpmbr.YMax
                End If
                If tmpmbr.XMin < mbr.XMin Then
                    mbr.XMin = tmpmbr.XMin
                End If
                If tmpmbr.YMin < mbr.YMin Then
                    mbr.YMin = tmpmbr.YMin
                End If
            Next
            Return mbr
        ElseIf TypeOf AreaObj Is EllipseBlock Then
            Return AreaObj.DblMbr
        Else
            ' All other types, including ArcBlock and TextObjectBlock, go through GetMbrByLineObj,
            ' which returns Nothing for types it does not handle.
            Return GetMbrByLineObj(AreaObj)

        End If
    End Function

#End Region

End Class
