' Turns CAD geometry into drawable outlines and point lists: a UnionBlock's chain of line and arc
' members, or a traced list of UserPoint records, becomes a GraphicsPath, and unions or single
' blocks become PointDouble arrays. UnionTransPath and UnionTransOrderPs both anchor on the joint
' the first member shares with the second, then walk the members in collection order, matching
' each previous end point against the next member's begin or end. PsTransPath resolves each
' point's member through CadCore.GetObjValue and takes arc angles from GetBegEndPtAngle.
' GetUnionIntPt combines UnionTransPath and GraphyTransPs to find a point just inside a union's
' outline. Stored arc angles are used mirrored, as 360 minus their value, and Option Strict Off
' lets Object items and Double values be assigned without casts.
Option Explicit On
Option Strict Off
Imports System.Data.SqlServerCe
Imports System.Drawing.Drawing2D
Imports System.IO

Imports CadLib
Imports CadLib.CadCore
Imports CadLib.Layer
Imports SqlDB.DBSqlServerCE


Partial Public Class LayerObjectClass
    ''' <summary>
    ''' Chains the union's members into one open figure: PrePt carries the point the last segment
    ''' ended at, and each member is drawn starting from whichever of its ends equals PrePt.
    ''' </summary>
    Public Shared Sub UnionTransPath(ByVal Union As UnionBlock, ByRef Path As Drawing2D.GraphicsPath)

        ' Path stays Nothing when the union is Nothing, its data is Nothing or empty, so callers
        ' must check before using it.
        Path = Nothing

        Dim Obj As GraphicsBlock
        Dim PreObj As GraphicsBlock
        Dim NextObj As GraphicsBlock

        Dim PrePt As PointDouble
        Dim NextPt As PointDouble
        Dim PreObjBegPt As PointDouble
        Dim PreObjEndPt As PointDouble
        Dim NextObjBegPt As PointDouble
        Dim NextObjEndPt As PointDouble

        If Union Is Nothing Then Exit Sub
        If Not Union.data Is Nothing Then
            If Union.data.Count = 0 Then Exit Sub

            Dim BegPt As New PointDouble

            Path = New Drawing2D.GraphicsPath

            ' Collection is 1-based, so this needs at least two members; with one, Item(2) throws
            ' here, outside the Try.
            PreObj = Union.data.Item(1)
            NextObj = Union.data.Item(2)

            PreObj.GetBegEndPoint(PreObjBegPt, PreObjEndPt)
            NextObj.GetBegEndPoint(NextObjBegPt, NextObjEndPt)

            ' BegPt is the first member's end that touches the second: if the first runs A→B and
            ' the second starts at B, A matches neither end of the second, so BegPt = B.
            If IsSamePoint(PreObjBegPt, NextObjBegPt) OrElse IsSamePoint(PreObjBegPt, NextObjEndPt) Then
                BegPt = PreObjBegPt
            Else
                BegPt = PreObjEndPt
            End If
            Try
                For i As Integer = 1 To Union.data.Count
                    Obj = Union.data.Item(i)
                    If Obj Is Nothing Then Continue For
                    If TypeOf Obj Is PolyLineBlock Then
                        ' PrePt is still unset only for the first member drawn, which is oriented
                        ' to finish at BegPt so the next member can continue from the joint.
                        If IsPtDblNothing(PrePt) Then
                            If IsSamePoint(BegPt, (CType(Obj, PolyLineBlock)).ps(0)) Then
                                Path.AddLine(PointDblToPoint((CType(Obj, PolyLineBlock)).ps(1)), _
                                             PointDblToPoint((CType(Obj, PolyLineBlock)).ps(0)))
                                PrePt = (CType(Obj, PolyLineBlock)).ps(0)
                            Else
                                Path.AddLine(PointDblToPoint((CType(Obj, PolyLineBlock)).ps(0)), _
                                             PointDblToPoint((CType(Obj, PolyLineBlock)).ps(1)))
                                PrePt = (CType(Obj, PolyLineBlock)).ps(1)
                            End If
                        Else
                            ' Later lines start at PrePt rather than at their own stored end, so
                            ' the figure stays continuous even when the ends differ slightly
                            ' within IsSamePoint's match.
                            If (IsSamePoint(PrePt, (CType(Obj, PolyLineBlock)).ps(0))) Then
                                Path.AddLine(PointDblToPoint(PrePt), _
                                             PointDblToPoint((CType(Obj, PolyLineBlock)).ps(1)))
                                PrePt = (CType(Obj, PolyLineBlock)).ps(1)
                            Else
                                Path.AddLine(PointDblToPoint(PrePt), _
                                             PointDblToPoint((CType(Obj, PolyLineBlock)).ps(0)))
                                PrePt = (CType(Obj, PolyLineBlock)).ps(0)
                            End If
                        End If
                    ElseIf TypeOf Obj Is ArcBlock Then
                        ' The arc is drawn on a circle whose diameter is the box width; the Double
                        ' bounds narrow to Single here.
                        Dim ArcReg As New RectangleF
                        ArcReg.X = (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Y = (CType(Obj, ArcBlock)).DblMbr.YMin
                        ArcReg.Width = (CType(Obj, ArcBlock)).DblMbr.XMax - (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Height = ArcReg.Width

                        Dim ps(1) As PointDouble
                        If IsPtDblNothing(PrePt) Then
                            ' ps(0) and ps(1) are the arc's ends at the mirrored angles 360−EndAng
                            ' and 360−StartAng, in that order.
                            GetArcTowPs(GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), _
                                        360.0 - CType(Obj, ArcBlock).EndAng, 360.0 - (CType(Obj, ArcBlock)).StartAng, ps)
                            If IsSamePoint(BegPt, ps(0)) Then
                                ' Sweeps from 360−StartAng back to 360−EndAng, e.g. StartAng 30,
                                ' EndAng 90 gives start 330 and sweep −60, ending at 270, the
                                ' ps(0) angle, so PrePt = ps(0).
                                Path.AddArc(ArcReg, 360.0 - (CType(Obj, ArcBlock)).StartAng, (CType(Obj, ArcBlock)).StartAng - (CType(Obj, ArcBlock)).EndAng)
                                PrePt = (ps(0))
                            Else
                                Path.AddArc(ArcReg, 360.0 - (CType(Obj, ArcBlock)).EndAng, (CType(Obj, ArcBlock)).EndAng - (CType(Obj, ArcBlock)).StartAng)
                                PrePt = (ps(1))
                            End If
                        Else
                            GetArcTowPs(GetOriginPtByMbr(Obj.DblMbr), GetRadiusByMbr(Obj.DblMbr), _
                                        360.0 - CType(Obj, ArcBlock).EndAng, 360.0 - (CType(Obj, ArcBlock)).StartAng, ps)
                            ' Arriving at ps(0) means the arc is traced forward from 360−EndAng to
                            ' 360−StartAng and leaves PrePt at ps(1); otherwise it runs backward
                            ' and ends at ps(0).
                            If IsSamePoint(PrePt, ps(0)) Then
                                Path.AddArc(ArcReg, 360.0 - CType(Obj, ArcBlock).EndAng, (CType(Obj, ArcBlock)).EndAng - (CType(Obj, ArcBlock)).StartAng)
                                PrePt = (ps(1))
                            Else
                                Path.AddArc(ArcReg, 360.0 - (CType(Obj, ArcBlock)).StartAng, (CType(Obj, ArcBlock)).StartAng - (CType(Obj, ArcBlock)).EndAng)
                                PrePt = (ps(0))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ' On any error the path keeps the segments already added and is not reset to
                ' Nothing.
                MsgBox("得个Path出错！" & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds a path from a traced point list: segment i runs from point i−1 to point i, along the
    ''' member named by point i's fno and fid.
    ''' </summary>
    Public Shared Sub PsTransPath(ByVal CadObj As CadCore, ByVal ps As Collection, ByRef Path As Drawing2D.GraphicsPath)
        Path = Nothing

        If ps Is Nothing OrElse ps.Count = 0 Then Exit Sub
        ' When the first point's X is negative, every straight segment is shifted by adding
        ' 5000000 to its X values; arc rectangles are built from the block bounds as stored.
        If CSng(CType(ps.Item(1), UserPoint).Pt.X) < 0.0F Then
            Dim OffSet As Single = 5000000.0
            Dim Obj As GraphicsBlock = Nothing
            Path = New Drawing2D.GraphicsPath
            Try
                For i As Integer = 2 To ps.Count
                    ' fid −1 marks a plain connecting segment drawn straight without looking up
                    ' any member.
                    If CType(ps.Item(i), UserPoint).fid = -1 Then
                        Path.AddLine(CSng(CType(ps.Item(i - 1), UserPoint).Pt.X) + OffSet, CSng(CType(ps.Item(i - 1), UserPoint).Pt.Y), _
                                     CSng(CType(ps.Item(i), UserPoint).Pt.X) + OffSet, CSng(CType(ps.Item(i), UserPoint).Pt.Y))
                        Continue For
                    End If
                    Obj = CadObj.GetObjValue(CType(ps.Item(i), UserPoint).fno, CType(ps.Item(i), UserPoint).fid)
                    ' A member that cannot be found adds nothing; the next segment still joins on
                    ' because consecutive figure segments are linked.
                    If Obj Is Nothing Then Continue For
                    If TypeOf Obj Is PolyLineBlock Then
                        Path.AddLine(CSng(CType(ps.Item(i - 1), UserPoint).Pt.X) + OffSet, CSng(CType(ps.Item(i - 1), UserPoint).Pt.Y), _
                                     CSng(CType(ps.Item(i), UserPoint).Pt.X) + OffSet, CSng(CType(ps.Item(i), UserPoint).Pt.Y))
                    Else
                        ' Any non-polyline member is treated as an ArcBlock; another type makes
                        ' the cast throw, which ends the loop in the Catch.
                        Dim ArcReg As New RectangleF
                        ArcReg.X = (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Y = (CType(Obj, ArcBlock)).DblMbr.YMin
                        Dim OriginPt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
                        ArcReg.Width = (CType(Obj, ArcBlock)).DblMbr.XMax - (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Height = ArcReg.Width
                        Dim EndAng As Double = 0
                        Dim BegAng As Double = 0
                        ' BegAng and EndAng come back as the two points' angles about the centre,
                        ' ordered by GetBegEndPtAngle.
                        GetBegEndPtAngle(CType(ps.Item(i - 1), UserPoint).Pt, CType(ps.Item(i), UserPoint).Pt, CType(Obj, ArcBlock), BegAng, EndAng)
                        Dim LineAng As Double = GetLineAngle(CType(ps.Item(i - 1), UserPoint).Pt, OriginPt)
                        ' Starting at the angle of the previous point keeps the arc running in the
                        ' list's direction: forward from BegAng if that is where point i−1 lies,
                        ' otherwise backward from EndAng.
                        If IsSameAngle1(LineAng, BegAng) Then
                            Path.AddArc(ArcReg, BegAng, EndAng - BegAng)
                        Else
                            Path.AddArc(ArcReg, EndAng, -EndAng + BegAng)
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("得个Path出错！" & ex.Message)
            End Try

        Else

            Dim Obj As GraphicsBlock = Nothing
            Path = New Drawing2D.GraphicsPath

            Try
                ' Same walk as above without the X shift.
                For i As Integer = 2 To ps.Count
                    If CType(ps.Item(i), UserPoint).fid = -1 Then
                        Path.AddLine(CSng(CType(ps.Item(i - 1), UserPoint).Pt.X), CSng(CType(ps.Item(i - 1), UserPoint).Pt.Y), _
                                     CSng(CType(ps.Item(i), UserPoint).Pt.X), CSng(CType(ps.Item(i), UserPoint).Pt.Y))
                        Continue For
                    End If
                    Obj = CadObj.GetObjValue(CType(ps.Item(i), UserPoint).fno, CType(ps.Item(i), UserPoint).fid)
                    If Obj Is Nothing Then Continue For
                    If TypeOf Obj Is PolyLineBlock Then
                        Path.AddLine(CSng(CType(ps.Item(i - 1), UserPoint).Pt.X), CSng(CType(ps.Item(i - 1), UserPoint).Pt.Y), _
                                     CSng(CType(ps.Item(i), UserPoint).Pt.X), CSng(CType(ps.Item(i), UserPoint).Pt.Y))
                    Else
                        Dim ArcReg As New RectangleF
                        ArcReg.X = (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Y = (CType(Obj, ArcBlock)).DblMbr.YMin
                        Dim OriginPt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
                        ArcReg.Width = (CType(Obj, ArcBlock)).DblMbr.XMax - (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Height = ArcReg.Width
                        Dim EndAng As Double = 0
                        Dim BegAng As Double = 0
                        GetBegEndPtAngle(CType(ps.Item(i - 1), UserPoint).Pt, CType(ps.Item(i), UserPoint).Pt, CType(Obj, ArcBlock), BegAng, EndAng)
                        Dim LineAng As Double = GetLineAngle(CType(ps.Item(i - 1), UserPoint).Pt, OriginPt)
                        If IsSameAngle1(LineAng, BegAng) Then
                            Path.AddArc(ArcReg, BegAng, EndAng - BegAng)
                        Else
                            Path.AddArc(ArcReg, EndAng, -EndAng + BegAng)
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("得个Path出错！" & ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' ArrayList overload: 0-based, so pairs run from items (0,1) up to (Count−2, Count−1), and a
    ''' single point gives an empty path; connecting segments use PointDblToPointF.
    ''' </summary>
    Public Shared Sub PsTransPath(ByVal CadObj As CadCore, ByVal ps As ArrayList, ByRef Path As Drawing2D.GraphicsPath)

        Path = Nothing
        If Not ps Is Nothing Then
            If ps.Count = 0 Then Exit Sub

            Dim Obj As GraphicsBlock = Nothing
            Path = New Drawing2D.GraphicsPath
            Try
                For i As Integer = 1 To ps.Count - 1
                    If CType(ps.Item(i), UserPoint).fid = -1 Then
                        Path.AddLine(PointDblToPointF(CType(ps.Item(i - 1), UserPoint).Pt),
                                     PointDblToPointF(CType(ps.Item(i), UserPoint).Pt))
                        Continue For
                    End If
                    Obj = CadObj.GetObjValue(CType(ps.Item(i), UserPoint).fno, CType(ps.Item(i), UserPoint).fid)
                    If Obj Is Nothing Then Continue For
                    If TypeOf Obj Is PolyLineBlock Then
                        Path.AddLine(CSng(CType(ps.Item(i - 1), UserPoint).Pt.X), CSng(CType(ps.Item(i - 1), UserPoint).Pt.Y), _
                                     CSng(CType(ps.Item(i), UserPoint).Pt.X), CSng(CType(ps.Item(i), UserPoint).Pt.Y))
                    Else
                        Dim ArcReg As New RectangleF
                        ArcReg.X = (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Y = (CType(Obj, ArcBlock)).DblMbr.YMin
                        Dim OriginPt As PointDouble = GetOriginPtByMbr(Obj.DblMbr)
                        ArcReg.Width = (CType(Obj, ArcBlock)).DblMbr.XMax - (CType(Obj, ArcBlock)).DblMbr.XMin
                        ArcReg.Height = ArcReg.Width
                        Dim EndAng As Double = 0
                        Dim BegAng As Double = 0
                        ' Obj is passed uncast; GetBegEndPtAngle casts it to ArcBlock itself.
                        GetBegEndPtAngle(CType(ps.Item(i - 1), UserPoint).Pt, CType(ps.Item(i), UserPoint).Pt, Obj, BegAng, EndAng)
                        Dim LineAng As Double = GetLineAngle(CType(ps.Item(i - 1), UserPoint).Pt, OriginPt)
                        If IsSameAngle1(LineAng, BegAng) Then
                            Path.AddArc(ArcReg, BegAng, EndAng - BegAng)
                        Else
                            Path.AddArc(ArcReg, EndAng, -EndAng + BegAng)
                        End If

                    End If
                Next
            Catch ex As Exception
                MsgBox("得个Path出错！" & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Produces the union's vertices as a closed ring in walking order, first point repeated at the
    ''' end, with the direction picked by a visibility test.
    ''' </summary>
    Public Shared Sub UnionTransOrderPs(ByVal Union As UnionBlock, ByRef ps() As PointDouble)
        ps = Nothing

        If Union Is Nothing Then Exit Sub
        If Union.data.Count = 0 Then Exit Sub
        Dim Obj As GraphicsBlock = Nothing

        Dim Pt11 As New PointDouble
        Dim Pt12 As New PointDouble
        Dim Pt21 As New PointDouble
        Dim Pt22 As New PointDouble
        Dim RefPt As New PointDouble

        CType(Union.data.Item(1), GraphicsBlock).GetBegEndPoint(Pt11, Pt12)
        CType(Union.data.Item(2), GraphicsBlock).GetBegEndPoint(Pt21, Pt22)

        ' RefPt starts at the joint between the first and second members, so ps(0) is that joint
        ' and the first member's other end arrives last, as the final member's far end, when the
        ' chain closes.
        If IsSamePoint(Pt11, Pt21) Or IsSamePoint(Pt11, Pt22) Then
            RefPt = Pt11
        Else
            RefPt = Pt12
        End If

        ReDim ps(0)
        ps(0) = RefPt
        ' Each member contributes the end that is not RefPt, so a member that matches at neither
        ' end still adds its begin point.
        For i As Integer = 2 To Union.data.Count

            Obj = CType(Union.data.Item(i), GraphicsBlock)
            Obj.GetBegEndPoint(Pt11, Pt12)
            If IsSamePoint(Pt11, RefPt) Then
                RefPt = Pt12
            Else
                RefPt = Pt11
            End If
            ' ReDim Preserve with the old Length as the new upper bound grows the array by exactly
            ' one.
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = RefPt
        Next

        Dim IntPt As New PointDouble
        ' Uses ps(0), ps(1) and ps(2), so the union needs at least three members; IsVisible on the
        ' resulting point decides whether to reverse.
        GetLineLineIntOutPt(ps(0), 10.0, ps(2), 10.0, ps(1), IntPt)
        If IsVisible(Union, IntPt) Then
            ' Keeps ps(0) first and reverses the rest: [A,B,C,D] becomes [A,D,C,B,A].
            Dim newps(ps.Length) As PointDouble
            newps(0) = ps(0)
            For i As Integer = 1 To ps.Length - 1
                newps(i) = ps(ps.Length - i)
            Next
            newps(newps.Length - 1) = newps(0)
            ps = newps
        Else
            ' Unreversed, the ring is closed by appending ps(0): [A,B,C,D] becomes [A,B,C,D,A].
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = ps(0)
        End If

    End Sub
    ''' <summary>
    ''' Returns a block's points: polyline vertices, an arc's two end points, or a union's flattened
    ''' end pairs; any other type leaves ps as Nothing.
    ''' </summary>
    Public Shared Sub GraphyTransPs(ByVal Obj As GraphicsBlock, ByRef ps() As PointDouble)
        ps = Nothing

        If Obj Is Nothing Then Exit Sub
        Dim CadObj As GraphicsBlock = Nothing

        Dim Pt11 As New PointDouble
        Dim Pt12 As New PointDouble

        If TypeOf Obj Is PolyLineBlock Then
            ' Arrays are reference types, so ps refers to the polyline's own array and writes
            ' through it change the block.
            ps = CType(Obj, PolyLineBlock).ps
        ElseIf TypeOf Obj Is ArcBlock Then
            ReDim ps(1)
            Obj.GetBegEndPoint(ps(0), ps(1))
        ElseIf TypeOf Obj Is UnionBlock Then
            UnionTransPs(CType(Obj, UnionBlock), ps)
        End If

    End Sub
    ''' <summary>
    ''' Flattens members to end pairs in collection order: member k yields ps(2k−2) and ps(2k−1), so
    ''' shared joints appear twice and nothing is reordered.
    ''' </summary>
    Public Shared Sub UnionTransPs(ByVal Union As UnionBlock, ByRef ps() As PointDouble)
        ps = Nothing

        If Union Is Nothing Then Exit Sub
        If Union.data.Count = 0 Then Exit Sub

        Dim Obj As GraphicsBlock = Nothing

        Dim Pt11 As New PointDouble
        Dim Pt12 As New PointDouble

        For i As Integer = 1 To Union.data.Count
            Obj = CType(Union.data.Item(i), GraphicsBlock)
            Obj.GetBegEndPoint(Pt11, Pt12)
            If ps Is Nothing Then
                ReDim ps(1)
            Else
                ' Growing the upper bound to Length+1 adds two slots, one per end.
                ReDim Preserve ps(ps.Length + 1)
            End If
            ps(ps.Length - 2) = Pt11
            ps(ps.Length - 1) = Pt12
        Next

    End Sub
    ''' <summary>
    ''' Finds the angles about the arc's centre of two points on it and orders them so the arc
    ''' between them is swept from sAng to eAng; ArcObj must be an ArcBlock.
    ''' </summary>
    Public Shared Sub GetBegEndPtAngle(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal ArcObj As GraphicsBlock, _
                                       ByRef sAng As Double, ByRef eAng As Double)
        Dim CenterPt As PointDouble = GetOriginPtByMbr(ArcObj.DblMbr)
        Dim Radius As Double = GetRadiusByMbr(ArcObj.DblMbr)

        ' Mirrored angles, e.g. StartAng 30, EndAng 120 give BegAng 330 and EndAng 240.
        Dim EndAng As Double = 360.0 - CType(ArcObj, ArcBlock).EndAng
        Dim BegAng As Double = 360.0 - CType(ArcObj, ArcBlock).StartAng

        Dim Ang1 As Double = GetLineAngle(pt1, CenterPt)
        Dim Ang2 As Double = GetLineAngle(pt2, CenterPt)

        Dim EndPt As PointDouble = GetExtendPt(CenterPt, EndAng, Radius)
        Dim BegPt As PointDouble = GetExtendPt(CenterPt, BegAng, Radius)

        Dim Ang11, Ang12 As Double

        ' Ang11 and Ang12 measure each point from the mirrored end point EndPt about the centre.
        Ang11 = GetTowLinesAngle(EndPt, pt1, CenterPt)
        Ang12 = GetTowLinesAngle(EndPt, pt2, CenterPt)


        ' TmpAng is the arc's span, original EndAng minus StartAng: 90 in the example above; a
        ' point whose angle from EndPt is within it plus 0.5 is treated as inside that span.
        Dim TmpAng As Double = BegAng - EndAng
        ' Both points inside: the one nearer EndPt becomes the start.
        If Ang11 < TmpAng + 0.5 And Ang12 < TmpAng + 0.5 Then
            If Ang11 < Ang12 Then
                sAng = Ang1
                eAng = Ang2
            Else
                sAng = Ang2
                eAng = Ang1
            End If
        ElseIf Ang11 < TmpAng + 0.5 Then
            Dim AngEnd1 As Double = GetTowLinesAngle(pt2, EndPt, CenterPt)
            Dim AngbBeg1 As Double = GetTowLinesAngle(BegPt, pt2, CenterPt)
            If AngEnd1 > AngbBeg1 Then
                sAng = Ang1
                eAng = Ang2
            Else
                sAng = Ang2
                eAng = Ang1
            End If
        ElseIf Ang12 < TmpAng + 0.5 Then
            Dim AngEnd1 As Double = GetTowLinesAngle(pt1, EndPt, CenterPt)
            Dim AngbBeg1 As Double = GetTowLinesAngle(BegPt, pt1, CenterPt)
            If AngEnd1 > AngbBeg1 Then
                sAng = Ang2
                eAng = Ang1
            Else
                sAng = Ang1
                eAng = Ang2
            End If
        Else
            Dim AngEnd1 As Double = GetTowLinesAngle(pt1, EndPt, CenterPt)
            Dim AngEnd2 As Double = GetTowLinesAngle(pt2, EndPt, CenterPt)
            If AngEnd1 > AngEnd2 Then
                sAng = Ang2
                eAng = Ang1
            Else
                sAng = Ang1
                eAng = Ang2
            End If
        End If

        ' Fixes a start past the end: sAng 350, eAng 20, TmpAng 90 gives a wrapped sweep of 30,
        ' not above 270, so eAng becomes 380; sAng 30, eAng 20 gives 350, above 270, so the two
        ' swap.
        If sAng > eAng Then
            If (eAng + 360 - sAng) > 180 + TmpAng Then
                Dim swp As Double = sAng
                sAng = eAng
                eAng = swp
            Else
                eAng = eAng + 360.0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns a point 5 units from the union's second vertex along the bisector of the corner
    ''' formed by its first two segments, on the side inside the path.
    ''' </summary>
    Public Shared Function GetUnionIntPt(ByVal Union As UnionBlock) As PointDouble
        Dim Path As Drawing2D.GraphicsPath = Nothing
        Call UnionTransPath(Union, Path)

        Dim ps() As PointDouble = Nothing
        Call GraphyTransPs(Union, ps)
        Dim Pt1, Pt2, Pt3 As PointDouble

        ' Pt1 and Pt2 are the first segment's ends and Pt3 is the second segment's end that is not
        ' Pt2, so the union needs at least two segments.
        Pt1 = ps(0)
        Pt2 = ps(1)
        If IsSamePoint(ps(2), Pt2) Then
            Pt3 = ps(3)
        Else
            Pt3 = ps(2)
        End If

        Dim Ang As Double = 0
        Dim IntPt As New PointDouble

        ' Turning from the Pt2→Pt3 direction by half the corner angle points along the bisector
        ' between the two segments.
        Dim BaseAng As Double = GetLineAngle(Pt3, Pt2)
        Ang = GetTowLinesAngle(Pt3, Pt1, Pt2)
        BaseAng = BaseAng + Ang / 2

        IntPt = GetExtendPt(Pt2, BaseAng, 5.0)
        ' The test runs before Dispose, which frees the path built by UnionTransPath; it needs a
        ' non-empty union, since Path is Nothing otherwise.
        Dim Inside As Boolean = Path.IsVisible(CSng(IntPt.X), CSng(IntPt.Y))
        Path.Dispose()
        If Inside Then
            Return IntPt
        Else
            ' The opposite bisector direction is returned without testing it.
            BaseAng = BaseAng + 180
            IntPt = GetExtendPt(Pt2, BaseAng, 5.0)
            Return IntPt
        End If

    End Function


End Class
