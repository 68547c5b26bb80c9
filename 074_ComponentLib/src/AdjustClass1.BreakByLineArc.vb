' Breaks existing line segments (MediPs, with parallel InnerPs and OuterPs) and existing arcs
' (MidArcs, with IntArcs and OutArcs) where a new line (rPS) or new arc (rArcs) crosses them, and
' then builds the new shape in pieces between the crossings. Each Old* method tests one kind of
' new shape against one kind of existing member. At every accepted crossing it either trims the
' member back to the crossing after DeleteCloseLine or splits it through SaveOldLineInfo or
' SaveOldArcInfo, and it passes the crossing with the member's fid to SaveCrossPSAndFid.
' NewLineBreak and NewArcBreak then cut the new shape at the points held in CrossPS, using
' CrossFid for the objects met at each point. They create each kept piece through CalNewLineInfo
' or CalNewArcInfo, or the whole shape when CrossPS is empty.
Imports CadLib.CadOperation
Imports CadLib
Imports Func
Partial Public Class AdjustClass1
    Inherits BaseComponet

    ''' <summary>
    ''' Tests every existing segment against the new arc rArcs. At each crossing that IsArcLineBreak
    ''' accepts, it either splits the segment or trims it so that the crossing becomes one of its
    ''' ends, and it records the crossing with the segment's fid in both cases.
    ''' </summary>
    Public Sub OldLineBreakByArc(ByVal CurWallPly As Integer)
        If (MediPs Is Nothing) Then
            Return
        End If
        Dim i As Integer
        Dim nowps() As PointDouble = Nothing
        ' MediPs stores segments as consecutive start/end pairs, so i is always even and i / 2 is
        ' the exact index into SelectTypes and SelectFids. InnerPs and OuterPs are indexed in step
        ' with MediPs.
        For i = 0 To MediPs.Length - 1 Step 2
            ' nowps is overwritten for each segment and may hold several crossings, each handled
            ' on its own below.
            ComponentMath.GetArcLineIntersectPt(MediPs(i), MediPs(i + 1), rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, nowps)
            If Not (nowps Is Nothing OrElse nowps.Length = 0) Then
                Dim k As Integer
                Dim coun As Integer
                Dim a1 As Boolean
                Dim a2 As Boolean

                For k = 0 To nowps.Length - 1
                    ' Half the segment's ply as an Integer: the Double quotient is rounded on
                    ' assignment, with ties going to the even value, so a ply of 240 gives 120 and
                    ' a ply of 25 gives 12.
                    coun = GetPlyByType(SelectTypes((i / 2))) / 2
                    ' Both flags restart as true for each crossing. a1 is cleared when the
                    ' crossing sits on the segment's start and a2 when it sits on its end; the
                    ' ElseIf lets only one of them be cleared.
                    a1 = True
                    a2 = True
                    If (ComponentMath.IsArcLineBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MediPs(i), MediPs(i + 1), nowps(k))) Then
                        If ComponentMath.IsSamePoint(MediPs(i), nowps(k)) Then
                            a1 = False
                        ElseIf ComponentMath.IsSamePoint(MediPs(i + 1), nowps(k)) Then
                            a2 = False
                        Else
                            ' Crossing inside the segment: GetIntOutLine fills ppxx and ppyy with
                            ' the segment's two offset edges at coun, and the new arc's two ends
                            ' are then tested against that rectangle.
                            Dim ppxx() As PointDouble = New PointDouble(1) {}
                            Dim ppyy() As PointDouble = New PointDouble(1) {}

                            GetIntOutLine(ppxx, ppyy, MediPs(i), MediPs(i + 1), coun)

                            Dim nowps1() As PointDouble = Nothing
                            ComponentMath.GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, nowps1)
                            ' Both flags are still true on this path, so an interior crossing
                            ' reaches the split below whatever this test returns.
                            If Not ComponentMath.IsVisibeInRect(ppxx(0), ppxx(1), ppyy(0), ppyy(1), nowps1(0)) AndAlso Not ComponentMath.IsVisibeInRect(ppxx(0), ppxx(1), ppyy(0), ppyy(1), nowps1(1)) Then
                                a1 = True
                                a2 = True
                            End If
                        End If


                        ' Neither end of the segment is on the crossing: the segment is split at
                        ' the crossing.
                        If a1 AndAlso a2 Then
                            SaveOldLineInfo(i, nowps(k))
                            SaveCrossPSAndFid(nowps(k), SelectFids((i / 2)))
                        ElseIf a2 Then
                            ' Crossing on the start point: count the endpoints in MediPs that
                            ' coincide with that start, stopping at 2. The start itself counts
                            ' once, so m = 2 means another endpoint shares the spot.
                            Dim m As Integer = 0
                            Dim j As Integer


                            For j = 0 To MediPs.Length - 1
                                ' The scan stops at once, with m still 0, when the start lies
                                ' within 1.0 of the crossing on both X and Y.
                                If System.Math.Abs(MediPs(i).X - nowps(k).X) <= 1.0 And System.Math.Abs(MediPs(i).Y - nowps(k).Y) <= 1.0 Then
                                    Exit For

                                End If
                                If (ComponentMath.IsSamePoint(MediPs(j), MediPs(i))) Then
                                    m += 1
                                    If m = 2 Then
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Unshared start: the closing line there is removed and the segment is
                            ' reversed, so its old end becomes the start and the crossing the end,
                            ' e.g. A-B crossed at A becomes B-A. InnerPs and OuterPs are swapped
                            ' the same way to stay matched. A shared start is split instead.
                            If m < 2 Then
                                DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))

                                MediPs(i) = MediPs(i + 1)
                                MediPs(i + 1) = nowps(k)
                                ComponentMath.SwapValue(InnerPs(i), InnerPs(i + 1))
                                ComponentMath.SwapValue(OuterPs(i), OuterPs(i + 1))
                                SaveCrossPSAndFid(nowps(k), SelectFids(i / 2))
                            Else
                                SaveOldLineInfo(i, nowps(k))
                                SaveCrossPSAndFid(nowps(k), SelectFids((i / 2)))

                            End If
                        ElseIf a1 Then


                            ' Mirror of the start case for a crossing on the end point; the scan
                            ' counts endpoints coinciding with MediPs(i + 1).
                            Dim m As Integer = 0
                            Dim j As Integer


                            For j = 0 To MediPs.Length - 1
                                If System.Math.Abs(MediPs(i + 1).X - nowps(k).X) <= 1.0 And System.Math.Abs(MediPs(i + 1).Y - nowps(k).Y) <= 1.0 Then
                                    Exit For

                                End If

                                If (ComponentMath.IsSamePoint(MediPs(j), MediPs(i + 1))) Then
                                    m += 1
                                    If m = 2 Then
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Unshared end: the closing line at it is removed and the end is
                            ' snapped to the crossing. The start keeps its place, so the inner and
                            ' outer points need no swap.
                            If m < 2 Then
                                DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))

                                MediPs(i) = MediPs(i)
                                MediPs(i + 1) = nowps(k)
                                SaveCrossPSAndFid(nowps(k), SelectFids(i / 2))
                            Else
                                SaveOldLineInfo(i, nowps(k))
                                SaveCrossPSAndFid(nowps(k), SelectFids((i / 2)))
                            End If
                        Else
                            SelectFids((i / 2)) = -SelectFids((i / 2))
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Tests each existing arc against the new arc. A crossing on one of the arc's two ends removes
    ''' the closing line there through the arc overload of DeleteCloseLine, while an interior
    ''' crossing splits the arc through SaveOldArcInfo. No ply or shared-end count is used here.
    ''' </summary>
    Public Sub OldArcBreakByArc(ByVal CurWallPly As Integer)
        If (MidArcs Is Nothing) Then
            Return
        End If
        Dim i As Integer
        Dim nowps() As PointDouble = Nothing

        For i = 0 To MidArcs.Length - 1
            ' nowps is refilled for each arc i with its crossings with the new arc.
            ComponentMath.GetTowArcIntersectPt(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, nowps)

            ' Only Nothing is skipped; an empty result just runs the inner loop zero times.
            If (nowps Is Nothing) Then
                Continue For

            End If
            Dim lps() As CadLib.PointDouble = Nothing
            ' lps holds arc i's two end points, which tell an end crossing from an interior one.
            ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, lps)
            Dim j As Integer
            For j = 0 To nowps.Length - 1


                If (ComponentMath.IsArcArcBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, nowps(j))) Then
                    ' Or evaluates both comparisons, and a match on either end counts.
                    If ComponentMath.IsSamePoint(lps(0), nowps(j)) Or ComponentMath.IsSamePoint(lps(1), nowps(j)) Then
                        DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), nowps(j))
                        SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))
                    Else
                        SaveOldArcInfo(i, nowps(j))
                        SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))
                    End If
                End If
            Next


        Next

    End Sub

    ''' <summary>
    ''' Intersects the new line rPS(0)-rPS(1) with each existing segment. For each crossing,
    ''' IsNeedOldMediPsInRect returns a status: 1 trims the segment's end, 2 trims its start, 3
    ''' splits the segment, and any other value negates its fid.
    ''' </summary>
    Public Sub OldLineBreakByLine(ByVal CurWallPly As Integer)
        If (MediPs Is Nothing) Then
            Return
        End If
        Dim i As Integer
        Dim Pout As PointDouble = Nothing
        Dim BreakStatus As Integer
        For i = 0 To MediPs.Length - 1 Step 2


            ' Pout is a single point, and IsPtDblNothing reports when the two lines give no
            ' intersection.
            Pout = ComponentMath.GetTowLineIntersecPt(rPS(0), rPS(1), MediPs(i), MediPs(i + 1))
            If (ComponentMath.IsPtDblNothing(Pout)) Then
                Continue For

            End If

            If (ComponentMath.IsLineLineBreak(rPS(0), rPS(1), MediPs(i), MediPs(i + 1), Pout)) Then
                ' Same half-ply rounding as coun in OldLineBreakByArc.
                Dim coun As Integer = GetPlyByType(SelectTypes((i / 2))) / 2
                BreakStatus = IsNeedOldMediPsInRect(i, Pout, coun, CurWallPly)

                Select Case (BreakStatus)
                    Case 1
                        Dim n As Integer = 0
                        Dim j As Integer

                        ' If the end already is the crossing, n stays 0 and the end is trimmed
                        ' without a scan. Otherwise n reaches 2 only when another endpoint in
                        ' MediPs coincides with the end.
                        If ComponentMath.IsSamePoint(MediPs(i + 1), Pout) Then
                            n = 0
                        Else


                            For j = 0 To MediPs.Length - 1
                                If (ComponentMath.IsSamePoint(MediPs(j), MediPs(i + 1))) Then
                                    n += 1
                                    If n = 2 Then
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Unshared end: the closing line at the old end is removed and the end
                        ' moves onto Pout, e.g. (0,0)-(10,0) crossed at (6,0) becomes (0,0)-(6,0).
                        ' A shared end is split instead.
                        If n < 2 Then
                            DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))

                            MediPs(i) = MediPs(i)
                            MediPs(i + 1) = Pout
                            SaveCrossPSAndFid(Pout, SelectFids(i / 2))
                        Else
                            SaveOldLineInfo(i, Pout)
                            SaveCrossPSAndFid(Pout, SelectFids((i / 2)))
                        End If
                    Case 2
                        Dim ln As Integer = 0
                        Dim j As Integer

                        ' Same check for the start: ln stays 0 when the start is the crossing, and
                        ' otherwise counts endpoints coinciding with MediPs(i).
                        If ComponentMath.IsSamePoint(MediPs(i), Pout) Then
                            ln = 0
                        Else
                            For j = 0 To MediPs.Length - 1
                                If (ComponentMath.IsSamePoint(MediPs(j), MediPs(i))) Then
                                    ln += 1
                                    If ln = 2 Then
                                        Exit For
                                    End If
                                End If
                            Next

                        End If

                        If ln < 2 Then
                            DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))

                            ' The kept part runs from the old end to Pout, so the segment is
                            ' reversed, e.g. (0,0)-(10,0) crossed at (4,0) becomes (10,0)-(4,0).
                            ' Swapping InnerPs and OuterPs keeps them paired with the new order.
                            MediPs(i) = MediPs(i + 1)
                            MediPs(i + 1) = Pout
                            ComponentMath.SwapValue(InnerPs(i), InnerPs(i + 1))
                            ComponentMath.SwapValue(OuterPs(i), OuterPs(i + 1))

                            SaveCrossPSAndFid(Pout, SelectFids(i / 2))
                        Else
                            SaveOldLineInfo(i, Pout)
                            SaveCrossPSAndFid(Pout, SelectFids((i / 2)))
                        End If
                    Case 3
                        SaveOldLineInfo(i, Pout)
                        SaveCrossPSAndFid(Pout, SelectFids((i / 2)))

                    Case Else
                        ' The sign is toggled, so a second pass ending here for the same segment
                        ' would make the fid positive again.
                        SelectFids((i / 2)) = -SelectFids((i / 2))
                End Select
            End If

        Next

    End Sub

    ''' <summary>
    ''' Intersects the new line with each existing arc. For each crossing, IsNeedOldMediPsInArc
    ''' chooses between trimming the arc's end angle (1), trimming its start angle (2), splitting it
    ''' (3), or marking its fid negative.
    ''' </summary>
    Public Sub OldArcBreakByLine(ByVal CurWallPly As Integer)
        If (MidArcs Is Nothing) Then
            Return
        End If
        Dim i As Integer
        Dim nowps() As PointDouble = Nothing

        For i = 0 To MidArcs.Length - 1

            ComponentMath.GetArcLineIntersectPt(rPS(0), rPS(1), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, nowps)
            If (nowps Is Nothing) Then
                Continue For
            End If
            Dim j As Integer
            Dim coun As Integer
            Dim BreakStatus As Integer
            For j = 0 To nowps.Length - 1

                If (ComponentMath.IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), nowps(j))) Then
                    ' Half the arc's ply, rounded the same way as for segments.
                    coun = GetPlyByType(ArcSelectTypes(i)) / 2
                    BreakStatus = IsNeedOldMediPsInArc(i, nowps(j), coun, CurWallPly)
                    Select Case (BreakStatus)
                        Case 1
                            Dim k As Integer = 0
                            Dim nowps1() As PointDouble = New PointDouble(1) {}
                            ' GetArcTowPs gives the arc's two end points. Case 1 takes index 1,
                            ' the end whose angle it replaces below.
                            ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, nowps1)
                            Dim p As CadLib.PointDouble = nowps1(1)


                            If ComponentMath.IsSamePoint(p, nowps(j)) Then
                                k = 0
                            Else
                                Dim mn As Integer

                                ' Counts arcs in MidArcs with either end on p, arc i included,
                                ' stopping at 2; k = 2 means another arc shares p. nowps1 is
                                ' refilled for each arc scanned.
                                For mn = 0 To MidArcs.Length - 1
                                    ComponentMath.GetArcTowPs(MidArcs(mn).OriginPt, MidArcs(mn).Radius, MidArcs(mn).StartAngle, MidArcs(mn).EndAngle, nowps1)
                                    If ComponentMath.IsSamePoint(nowps1(0), p) Or ComponentMath.IsSamePoint(nowps1(1), p) Then
                                        k += 1
                                        If k = 2 Then
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If

                            ' Unshared end: the closing line at p is removed and the arc is
                            ' shortened by setting EndAngle to the direction from the centre to
                            ' the crossing. StartAngle keeps its value.
                            If k < 2 Then

                                DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), p)

                                MidArcs(i).StartAngle = MidArcs(i).StartAngle
                                MidArcs(i).EndAngle = ComponentMath.GetLineAngle(nowps(j), MidArcs(i).OriginPt)
                                SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))
                            Else
                                SaveOldArcInfo(i, nowps(j))
                                SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))
                            End If
                        Case 2
                            Dim k As Integer = 0
                            Dim nowps1() As PointDouble = New PointDouble(1) {}

                            ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, nowps1)
                            ' Case 2 works on index 0, the end whose StartAngle is replaced below.
                            Dim p As CadLib.PointDouble = nowps1(0)


                            If ComponentMath.IsSamePoint(p, nowps(j)) Then
                                k = 0
                            Else


                                Dim mn As Integer

                                For mn = 0 To MidArcs.Length - 1
                                    ComponentMath.GetArcTowPs(MidArcs(mn).OriginPt, MidArcs(mn).Radius, MidArcs(mn).StartAngle, MidArcs(mn).EndAngle, nowps1)
                                    If ComponentMath.IsSamePoint(nowps1(0), p) Or ComponentMath.IsSamePoint(nowps1(1), p) Then
                                        k += 1
                                        If k = 2 Then
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If

                            ' Unshared start: the closing line at p is removed and StartAngle
                            ' moves to the crossing's direction from the centre, while EndAngle
                            ' keeps its value.
                            If k < 2 Then
                                DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), p)

                                MidArcs(i).StartAngle = ComponentMath.GetLineAngle(nowps(j), MidArcs(i).OriginPt)
                                MidArcs(i).EndAngle = MidArcs(i).EndAngle
                                SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))

                            Else
                                SaveOldArcInfo(i, nowps(j))
                                SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))
                            End If
                        Case 3
                            SaveOldArcInfo(i, nowps(j))
                            SaveCrossPSAndFid(nowps(j), ArcSelectFids(i))

                        Case Else
                            ' Unlike the line pass, -Math.Abs forces the fid negative, so repeated
                            ' passes keep it negative.
                            ArcSelectFids(i) = -Math.Abs(ArcSelectFids(i))
                    End Select


                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Cuts the new arc rArcs at the points in CrossPS and creates each kept piece with
    ''' CalNewArcInfo, at CurPly and the class's type. The first or last piece is left out when the
    ''' arc's outer point lies inside an object met at the neighbouring crossing.
    ''' </summary>
    Public Sub NewArcBreak(ByVal CurPly As Integer)
        If (Not CrossPS Is Nothing AndAlso CrossPS.Count > 0) Then
            Dim newps() As CadLib.PointDouble = Nothing
            ' CrossPS is copied into an array for ComminuteNewArc. The code below uses newps(0)
            ' and its last entry as the outer points, and newps(1) and newps(newps.Length - 2) as
            ' the first and last crossings.
            Dim ps() As CadLib.PointDouble = New CadLib.PointDouble(CrossPS.Count - 1) {}
            Dim p As CadLib.PointDouble

            Dim k As Integer
            For k = 0 To CrossPS.Count - 1
                ps(k) = CrossPS(k)
            Next

            ComminuteNewArc(ps, newps)

            ' FidIsNeedBreak controls the first piece (newps(0) to newps(1)) and PointIsNeedBreak
            ' the last one. With two or fewer points both stay true, and the pieces are created as
            ' they are.
            Dim FidIsNeedBreak As Boolean = True
            Dim PointIsNeedBreak As Boolean = True

            If (newps.Length > 2) Then
                Dim IsFidPointDiv As Integer
                Dim PointDivIndex As Integer
                ' A crossing's slot in CrossPS is also its slot in CrossFid. If either end
                ' crossing is not found, the method returns without creating any arc.
                IsFidPointDiv = CrossPS.IndexOf(newps(1))
                PointDivIndex = CrossPS.IndexOf(newps(newps.Length - 2))
                If (IsFidPointDiv = -1 Or PointDivIndex = -1) Then
                    Return
                End If
                Dim mn As Integer
                Dim pg As CadLib.GraphicsBlock
                ' CrossFid(index) is walked from 1 to Count. Each fid is read back through
                ' CadObj.GetObjValue with fno, and a fid that gives Nothing is skipped.
                For mn = 1 To CrossFid(IsFidPointDiv).Count
                    pg = CadObj.GetObjValue(fno, CrossFid(IsFidPointDiv)(mn))
                    If (pg Is Nothing) Then
                        Continue For

                    End If
                    Dim dig1 As Integer
                    ' Half the object's ply, rounded on assignment, is the band half-width for the
                    ' tests below.
                    dig1 = GetPlybyfid(fno, CrossFid(IsFidPointDiv)(mn)) / 2
                    If (TypeOf pg Is PolyLineBlock) Then
                        Dim pblk As New PolyLineBlock
                        If (CadObj.GetObjValue(pblk, fno, CrossFid(IsFidPointDiv)(mn))) Then
                            Dim pInter() As PointDouble = New PointDouble(1) {}
                            Dim pOuter() As PointDouble = New PointDouble(1) {}
                            GetIntOutLine(pInter, pOuter, pblk.ps(0), pblk.ps(1), dig1)

                            ' For a line object the band is the rectangle between its inner and
                            ' outer offset edges; the new arc's start inside it drops the first
                            ' piece.
                            If (ComponentMath.IsVisibeInRect(pInter(0), pInter(1), pOuter(0), pOuter(1), newps(0))) Then
                                FidIsNeedBreak = False
                                Exit For
                            End If
                        End If
                    Else
                        Dim ablk As New ArcBlock
                        If (CadObj.GetObjValue(ablk, fno, CrossFid(IsFidPointDiv)(mn))) Then

                            ' For an arc object the centre is the middle of its bounding rectangle
                            ' and the radius half its X extent, e.g. X 0..200 and Y 50..250 give
                            ' centre (100,150) and radius 100. The angles passed are 360 minus
                            ' EndAng and 360 minus StartAng, so 30 and 90 become 270 and 330.
                            p.X = ((CType(ablk, CadLib.GraphicsBlock).DblMbr.XMax + CType(ablk, CadLib.GraphicsBlock).DblMbr.XMin) / 2.0)
                            p.Y = ((CType(ablk, CadLib.GraphicsBlock).DblMbr.YMax + CType(ablk, CadLib.GraphicsBlock).DblMbr.YMin) / 2.0)
                            Dim radius As Double = (CType(ablk, CadLib.GraphicsBlock).DblMbr.XMax - CType(ablk, CadLib.GraphicsBlock).DblMbr.XMin) / 2.0
                            If ComponentMath.IsVisibeInArc(p, radius, 360 - ablk.EndAng, 360 - ablk.StartAng, dig1, newps(0)) Then
                                FidIsNeedBreak = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                Dim g As CadLib.GraphicsBlock
                ' Same test for the last piece: objects recorded at the last interior crossing are
                ' checked against the arc's final point.
                For mn = 1 To CrossFid(PointDivIndex).Count
                    g = CadObj.GetObjValue(fno, CrossFid(PointDivIndex)(mn))
                    If (g Is Nothing) Then
                        Continue For

                    End If
                    Dim dig1 As Integer
                    dig1 = GetPlybyfid(fno, CrossFid(PointDivIndex)(mn)) / 2
                    If (TypeOf g Is PolyLineBlock) Then
                        Dim pblk As New PolyLineBlock
                        If (CadObj.GetObjValue(pblk, fno, CrossFid(PointDivIndex)(mn))) Then
                            Dim pInter() As PointDouble = New PointDouble(1) {}
                            Dim pOuter() As PointDouble = New PointDouble(1) {}
                            GetIntOutLine(pInter, pOuter, pblk.ps(0), pblk.ps(1), dig1)

                            If (ComponentMath.IsVisibeInRect(pInter(0), pInter(1), pOuter(0), pOuter(1), newps(newps.Length - 1))) Then
                                PointIsNeedBreak = False
                                Exit For
                            End If
                        End If
                    Else
                        Dim ablk As New ArcBlock
                        If (CadObj.GetObjValue(ablk, fno, CrossFid(PointDivIndex)(mn))) Then

                            p.X = ((CType(ablk, CadLib.GraphicsBlock).DblMbr.XMax + CType(ablk, CadLib.GraphicsBlock).DblMbr.XMin) / 2.0)
                            p.Y = ((CType(ablk, CadLib.GraphicsBlock).DblMbr.YMax + CType(ablk, CadLib.GraphicsBlock).DblMbr.YMin) / 2.0)
                            Dim radius As Double = (CType(ablk, CadLib.GraphicsBlock).DblMbr.XMax - CType(ablk, CadLib.GraphicsBlock).DblMbr.XMin) / 2.0
                            If ComponentMath.IsVisibeInArc(p, radius, 360 - ablk.EndAng, 360 - ablk.StartAng, dig1, newps(newps.Length - 1)) Then
                                PointIsNeedBreak = False
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            Dim n1 As Double = 0
            Dim n2 As Double = 0

            ' No end is inside an object, so every piece is created. Piece k runs from the angle
            ' of newps(k) to the angle of newps(k + 1), both seen from the arc's centre.
            If (PointIsNeedBreak AndAlso FidIsNeedBreak) Then

                For k = 0 To newps.Length - 2

                    n1 = ComponentMath.GetLineAngle(newps(k), rArcs.OriginPt)
                    n2 = ComponentMath.GetLineAngle(newps(k + 1), rArcs.OriginPt)

                    ' Keeps n2 above n1 so that a piece crossing 0 degrees is not reversed; n1 =
                    ' 350 and n2 = 10 become 350 to 370, a 20 degree piece.
                    If n2 < n1 Then
                        n2 = n2 + 360
                    End If
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, n1, n2, CurPly, type)
                Next

            ElseIf (FidIsNeedBreak) Then

                ' Only the last piece is dropped, so the loop stops one short; four points give
                ' pieces 0 and 1 but not 2.
                For k = 0 To newps.Length - 3
                    n1 = ComponentMath.GetLineAngle(newps(k), rArcs.OriginPt)
                    n2 = ComponentMath.GetLineAngle(newps(k + 1), rArcs.OriginPt)

                    If n2 < n1 Then
                        n2 = n2 + 360
                    End If
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, n1, n2, CurPly, type)
                Next

            ElseIf (PointIsNeedBreak) Then

                ' Only the first piece is dropped, so the loop starts at 1.
                For k = 1 To newps.Length - 2

                    n1 = ComponentMath.GetLineAngle(newps(k), rArcs.OriginPt)
                    n2 = ComponentMath.GetLineAngle(newps(k + 1), rArcs.OriginPt)

                    If n2 < n1 Then
                        n2 = n2 + 360
                    End If
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, n1, n2, CurPly, type)
                Next
            Else

                ' Both end pieces are dropped; with three points those are the only two pieces, so
                ' nothing is created.
                If (newps.Length = 3) Then
                    Return
                End If

                ' Only the middle pieces remain; five points give pieces 1 and 2.
                For k = 1 To newps.Length - 3
                    n1 = ComponentMath.GetLineAngle(newps(k), rArcs.OriginPt)
                    n2 = ComponentMath.GetLineAngle(newps(k + 1), rArcs.OriginPt)

                    If n2 < n1 Then
                        n2 = n2 + 360
                    End If
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, n1, n2, CurPly, type)
                Next
            End If
        Else
            ' No crossings: the new arc is created with its own start and end angles.
            CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, CurPly, type)
        End If
    End Sub

    ''' <summary>
    ''' Cuts the new line rPS at the points in CrossPS and creates each piece of at least 0.05
    ''' length with CalNewLineInfo at CurPly.
    ''' </summary>
    Public Sub NewLineBreak(ByVal CurPly As Integer)

        If (Not CrossPS Is Nothing AndAlso CrossPS.Count > 0) Then
            ' ps collects the cut points: the line's start first, then each crossing that is not
            ' on either end, with the end appended after the loop.
            Dim ps() As CadLib.PointDouble = New CadLib.PointDouble(0) {}
            ps(0) = rPS(0)
            Dim k As Integer


            For k = 0 To CrossPS.Count - 1
                ' A crossing on an end replaces that end so the pieces meet it exactly. ps(0) is
                ' refreshed because it held the earlier start, and a crossing on the end is not
                ' appended because rPS(1) is added after the loop.
                If ComponentMath.IsSamePoint(CrossPS(k), rPS(0)) Then
                    rPS(0) = CrossPS(k)
                    ps(0) = rPS(0)

                ElseIf ComponentMath.IsSamePoint(CrossPS(k), rPS(1)) Then
                    rPS(1) = CrossPS(k)

                Else
                    ' ReDim Preserve with the current Length as the upper bound grows ps by one
                    ' slot and keeps its contents.
                    ReDim Preserve ps(ps.Length)
                    ps(ps.Length - 1) = CrossPS(k)
                End If
            Next
            ReDim Preserve ps(ps.Length)
            ps(ps.Length - 1) = rPS(1)

            ' When the endpoints' X values differ by under 0.05, the points go to MinPointToY, and
            ' otherwise to MinPointToX. The pairing below takes ps in the order these routines
            ' leave it.
            If (Math.Abs(rPS(0).X - rPS(1).X) < 0.05) Then
                ComponentMath.MinPointToY(ps)
            Else
                ComponentMath.MinPointToX(ps)
            End If

            ' rPS is rebuilt as consecutive pairs, so n points give n - 1 pieces in 2(n - 1)
            ' slots. For example, the start, two crossings and the end (n = 4) give six entries:
            ' (p0,p1), (p1,p2), (p2,p3).
            ReDim rPS((ps.Length - 1) * 2 - 1)
            For k = 0 To ps.Length - 2
                rPS(k * 2) = ps(k)
                rPS(k * 2 + 1) = ps(k + 1)
            Next


        End If


        ' Also reached when there were no crossings; rPS then still holds the single original
        ' line.
        If (rPS Is Nothing) Then
            Return


        End If
        Dim i As Integer
        For i = 0 To rPS.Length - 1 Step 2

            ' A piece shorter than 0.05, such as one between two nearly identical cut points, is
            ' not created.
            If (ComponentMath.CalcDistance(rPS(i), rPS(i + 1)) < 0.05) Then
                Continue For
            End If

            CalNewLineInfo(rPS(i), rPS(i + 1), CurPly)
        Next


    End Sub


End Class
