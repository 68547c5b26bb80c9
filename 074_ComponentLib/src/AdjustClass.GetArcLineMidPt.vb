' Trims arcs and picks crossing points where one piece of a path meets the inner and outer
' boundaries of its neighbours. It only reads the shared IntArcs, OutArcs, InnerPs, OuterPs and
' MediPs collections and never writes them. Arc boundaries are looked up by index in IntArcs and
' OutArcs. Straight boundaries are stored as point pairs, so index k uses entries k*2 and k*2+1 of
' InnerPs, OuterPs and MediPs. The two Sub routines move one end angle of an arc passed ByRef onto
' a chosen crossing, while the two functions return the crossing nearest an outside point. Callers
' must pass indices that are valid in every collection read.
Imports CadLib
Imports Func.ComponentMath
Partial Public Class AdjustClass
    Inherits BaseComponet
     
#Region "变量定义"
#End Region

#Region "调整函数"
#Region "获取中心点"
    ''' <summary>
    ''' Finds where arc crosses the inner and outer arcs of k1 and of k2, then moves the arc end at
    ''' cpt onto the crossing that GetTowLinesAngle ranks lowest against the arc's other end. Only
    ''' one of StartAngle and EndAngle changes per call, and arc is the only output.
    ''' </summary>
    Private Sub GetArcArcArcMidPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal cpt As PointDouble, ByRef arc As ArcShape)
        Dim ipt0, ipt1, ipt2, ipt3 As PointDouble
        Dim optm0, optm1 As PointDouble
        Dim ps2() As PointDouble = Nothing
        ipt0 = New PointDouble : ipt1 = New PointDouble : ipt2 = New PointDouble
        ipt3 = New PointDouble : optm0 = New PointDouble
        optm1 = New PointDouble

        ' All four crossings are computed from the arc as passed in, before either end angle
        ' changes. cpt is handed to GetArcArcIntersectPt with each pair of circles.
        ipt0 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.IntArcs(k1).OriginPt, Me.IntArcs(k1).Radius, Me.IntArcs(k1).StartAngle, _
                                    Me.IntArcs(k1).EndAngle, cpt)
        ipt1 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.OutArcs(k1).OriginPt, Me.OutArcs(k1).Radius, Me.OutArcs(k1).StartAngle, _
                                       Me.OutArcs(k1).EndAngle, cpt)
        ipt2 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.IntArcs(k2).OriginPt, Me.IntArcs(k2).Radius, Me.IntArcs(k2).StartAngle, _
                                       Me.IntArcs(k2).EndAngle, cpt)
        ipt3 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.OutArcs(k2).OriginPt, Me.OutArcs(k2).Radius, Me.OutArcs(k2).StartAngle, _
                                       Me.OutArcs(k2).EndAngle, cpt)


        ' ps2 starts as Nothing, so indexing ps2(0) and ps2(1) below relies on GetArcTowPs filling
        ' both end points of the untrimmed arc.
        GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, ps2)
        ' Only ps2(0) is tested against cpt. On a match StartAngle is rewritten; in every other
        ' case, including when neither end matches cpt, the Else branch rewrites EndAngle.
        If IsSamePoint(ps2(0), cpt) = True Then
            ' optm0 is the end away from cpt, and each crossing is measured against it. The nested
            ' tests pick the crossing with the smallest measure of the four: first the lower of
            ' each pair (ipt0/ipt1, ipt2/ipt3), then the lower of those two winners. Because every
            ' test is strict, a tie is resolved toward the later point, so equal values for ipt0
            ' and ipt1 take the ipt1 branch.
            optm0 = ps2(1)
            'ipt0,ipt1在ipt2,ipt3左  ;  ipt0,ipt2在ipt1,ipt3左 ; ipt0,ipt3在ipt1,ipt2左 
            If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt1, optm0, arc.OriginPt) Then
                If GetTowLinesAngle(ipt2, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                    If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt2, optm0, arc.OriginPt) Then
                        ' A StartAngle above 360 marks an arc stored past one turn, and the new
                        ' angle is lifted by 360 only when leaving it raw would put it more than
                        ' 360 below EndAngle. Example: StartAngle 370, EndAngle 400 and a crossing
                        ' at 20 give 400-20=380, which is over 360, so StartAngle becomes 380. A
                        ' crossing at 50 gives 350 and stays 50.
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt0, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                            End If
                        Else
                            ' When StartAngle is 360 or less, the raw angle from GetLineAngle is
                            ' used without checking it against EndAngle.
                            arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If

                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt2, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    ' Example: measures of 10, 30, 20 and 5 for ipt0 to ipt3 keep ipt0 over ipt1
                    ' and then ipt3 over ipt2. The test 10 < 5 then fails, so ipt3 sets the start.
                    If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt0, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt3, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If

            Else
                ' Reached when ipt0's measure is not below ipt1's, so ipt1 stands for the k1 pair
                ' in this half.
                If GetTowLinesAngle(ipt2, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                    If GetTowLinesAngle(ipt1, optm0, arc.OriginPt) < GetTowLinesAngle(ipt2, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - GetLineAngle(ipt1, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt2, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If GetTowLinesAngle(ipt1, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt1, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt3, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If
            End If
        Else                                    '  同理
            ' Mirrors the branch above for the other end. optm1 is ps2(0), the end that did not
            ' match cpt, and the chosen crossing becomes EndAngle. GetTowLinesAngle receives optm1
            ' first and the crossing second, the reverse of the order used with optm0.
            optm1 = ps2(0)
            If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt1, arc.OriginPt) Then
                If GetTowLinesAngle(optm1, ipt2, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                    If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt2, arc.OriginPt) Then
                        ' For an EndAngle past 360, the new end is kept above StartAngle by adding
                        ' 360 whenever the raw angle is not greater than it. Example: StartAngle
                        ' 350, EndAngle 380 and a crossing at 10 give 10+360=370. A crossing at
                        ' 355 stays 355.
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt0, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            End If
                        Else
                            ' At or below 360 the raw angle is taken even if it comes out below
                            ' StartAngle.
                            arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If

                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    ' Reached when ipt3's measure is not above ipt2's, so the final choice here is
                    ' between ipt0 and ipt3.
                    If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt0, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt3, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If

            Else
                ' Reached when ipt1's measure is not above ipt0's, so ipt1 represents the k1 pair.
                ' The same smallest-of-four rule then applies against ipt2 or ipt3.
                If GetTowLinesAngle(optm1, ipt2, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                    If GetTowLinesAngle(optm1, ipt1, arc.OriginPt) < GetTowLinesAngle(optm1, ipt2, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt1, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If


                    End If
                Else
                    If GetTowLinesAngle(optm1, ipt1, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt1, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt3, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the point nearest outpt among the places where the line through outpt and cpt meets
    ''' the inner and outer arcs of k1 and the inner and outer edges of k2. Distances are all
    ''' measured from outpt.
    ''' </summary>
    Private Function GetArcLineLineMidPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal outpt As PointDouble, ByVal cpt As PointDouble) As PointDouble
        Dim ipt0, ipt1, ipt2, ipt3 As PointDouble
        Dim imd, omd As Double
        ' The Double.MaxValue start is overwritten by the first candidate's distance. ps3's new
        ' point is likewise replaced by ipt0, so the result is always one of the four crossings.
        Dim ndis As Double = Double.MaxValue
        Dim ps3 As New PointDouble

        ' Both arc crossings are always candidates, whatever GetArcLineIntersectPt returns for
        ' them.
        ipt0 = GetArcLineIntersectPt(outpt, cpt, Me.IntArcs(k1).OriginPt, Me.IntArcs(k1).Radius, Me.IntArcs(k1).StartAngle, Me.IntArcs(k1).EndAngle)
        ipt1 = GetArcLineIntersectPt(outpt, cpt, Me.OutArcs(k1).OriginPt, Me.OutArcs(k1).Radius, Me.OutArcs(k1).StartAngle, Me.OutArcs(k1).EndAngle)
        ' Edge k2 is the point pair at k2*2 and k2*2+1; for example, k2 = 3 reads InnerPs(6) and
        ' InnerPs(7).
        ipt2 = GetTowLineIntersecPt(outpt, cpt, Me.InnerPs(k2 * 2), Me.InnerPs(k2 * 2 + 1))
        ipt3 = GetTowLineIntersecPt(outpt, cpt, Me.OuterPs(k2 * 2), Me.OuterPs(k2 * 2 + 1))

        imd = CalcDistance(outpt, ipt0)
        ndis = imd
        ps3 = ipt0

        omd = CalcDistance(outpt, ipt1)
        ' The strict greater-than keeps the earlier candidate on equal distance. So ipt0 wins a
        ' tie with ipt1, and the arc crossings win ties with the edge crossings.
        If ndis > omd Then
            ndis = omd
            ps3 = ipt1
        End If

        ' An edge crossing counts only when IsBreakLine accepts it against that edge's two end
        ' points; otherwise it is skipped without affecting ndis.
        If IsBreakLine(Me.InnerPs(k2 * 2), Me.InnerPs(k2 * 2 + 1), ipt2) Then
            Dim imd1 As Double = CalcDistance(outpt, ipt2)
            If ndis > imd1 Then
                ndis = imd1
                ps3 = ipt2
            End If
        End If
        If IsBreakLine(Me.OuterPs(k2 * 2), Me.OuterPs(k2 * 2 + 1), ipt3) Then
            Dim omd1 As Double = CalcDistance(outpt, ipt3)
            If ndis > omd1 Then
                ndis = omd1
                ps3 = ipt3
            End If
        End If
        ' Example: distances 5, 8 and 3 for ipt0 to ipt2, with ipt3 rejected by IsBreakLine,
        ' return ipt2.
        Return ps3

    End Function
    ''' <summary>
    ''' Trims arc's cpt end in the same way as GetArcArcArcMidPt. The difference is that k2
    ''' contributes straight inner and outer edges instead of arcs, so only ipt2 and ipt3 are found
    ''' differently.
    ''' </summary>
    Private Sub GetArcLineArcMidPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal cpt As PointDouble, ByRef arc As ArcShape)
        Dim ipt0, ipt1, ipt2, ipt3 As PointDouble
        Dim optm0, optm1 As PointDouble
        Dim ps2() As PointDouble = Nothing
        ipt0 = New PointDouble : ipt1 = New PointDouble : ipt2 = New PointDouble
        ipt3 = New PointDouble : optm0 = New PointDouble
        optm1 = New PointDouble

        ipt0 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.IntArcs(k1).OriginPt, Me.IntArcs(k1).Radius, Me.IntArcs(k1).StartAngle, _
                                    Me.IntArcs(k1).EndAngle, cpt)
        ipt1 = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.OutArcs(k1).OriginPt, Me.OutArcs(k1).Radius, Me.OutArcs(k1).StartAngle, _
                                       Me.OutArcs(k1).EndAngle, cpt)
        ' The edge crossings pass MediPs(k2*2) and MediPs(k2*2+1) as extra arguments to
        ' GetArcLineIntersectPt. cpt is not passed for these two; only the arc-to-arc crossings
        ' receive it.
        ipt2 = GetArcLineIntersectPt(Me.InnerPs(k2 * 2), Me.InnerPs(k2 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.MediPs(k2 * 2), Me.MediPs(k2 * 2 + 1))
        ipt3 = GetArcLineIntersectPt(Me.OuterPs(k2 * 2), Me.OuterPs(k2 * 2 + 1), arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, Me.MediPs(k2 * 2), Me.MediPs(k2 * 2 + 1))


        ' The end points are read before any angle is rewritten, so both the cpt test and the
        ' reference end come from the untrimmed arc.
        GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, ps2)
        ' A match of ps2(0) with cpt moves the start of the arc to the chosen crossing; any other
        ' case moves the end. The smallest-measure choice and its tie rule follow
        ' GetArcArcArcMidPt exactly.
        If IsSamePoint(ps2(0), cpt) = True Then
            optm0 = ps2(1)
            'ipt0,ipt1在ipt2,ipt3左  ;  ipt0,ipt2在ipt1,ipt3左 ; ipt0,ipt3在ipt1,ipt2左 
            If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt1, optm0, arc.OriginPt) Then
                If GetTowLinesAngle(ipt2, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                    If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt2, optm0, arc.OriginPt) Then
                        ' Wrap rule for the start. Example: StartAngle 400, EndAngle 450 and a
                        ' crossing at 30 give 450-30=420, over 360, so StartAngle becomes 390.
                        ' With StartAngle at or below 360, the raw angle is used.
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt0, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If

                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt2, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    ' Here ipt0 beat ipt1 and ipt3 beat ipt2, so the lower of ipt0 and ipt3 sets
                    ' the start. On a tie ipt3 is chosen.
                    If GetTowLinesAngle(ipt0, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt0, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt3, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If

            Else
                ' Reached when ipt0's measure is not below ipt1's, so ipt1 stands for the k1 pair
                ' from here on.
                If GetTowLinesAngle(ipt2, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                    If GetTowLinesAngle(ipt1, optm0, arc.OriginPt) < GetTowLinesAngle(ipt2, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - GetLineAngle(ipt1, arc.OriginPt) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt2, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If GetTowLinesAngle(ipt1, optm0, arc.OriginPt) < GetTowLinesAngle(ipt3, optm0, arc.OriginPt) Then
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt1, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.StartAngle > 360 Then
                            If arc.EndAngle - (GetLineAngle(ipt3, arc.OriginPt)) > 360 Then
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If
            End If
        Else                                    '  同理
            ' optm1 is ps2(0), the end that is not cpt in this branch, and the chosen crossing
            ' replaces EndAngle. The measures are taken with optm1 as the first argument to
            ' GetTowLinesAngle.
            optm1 = ps2(0)
            If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt1, arc.OriginPt) Then
                If GetTowLinesAngle(optm1, ipt2, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                    If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt2, arc.OriginPt) Then
                        ' Example: StartAngle 300, EndAngle 390 and a crossing at 20 give EndAngle
                        ' 380, because 20 is not above 300. A crossing at 320 stays 320.
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt0, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If

                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If GetTowLinesAngle(optm1, ipt0, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt0, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt0, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt3, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If

            Else
                ' Here ipt1 represents the k1 pair. Of ipt1 and the lower of ipt2 and ipt3, the
                ' one with the smaller measure sets EndAngle.
                If GetTowLinesAngle(optm1, ipt2, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                    If GetTowLinesAngle(optm1, ipt1, arc.OriginPt) < GetTowLinesAngle(optm1, ipt2, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt1, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt2, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt2, arc.OriginPt)
                        End If


                    End If
                Else
                    If GetTowLinesAngle(optm1, ipt1, arc.OriginPt) < GetTowLinesAngle(optm1, ipt3, arc.OriginPt) Then
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt1, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt1, arc.OriginPt)
                        End If
                    Else
                        If arc.EndAngle > 360 Then
                            If GetLineAngle(ipt3, arc.OriginPt) > arc.StartAngle Then
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(ipt3, arc.OriginPt)
                        End If
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs the same nearest-crossing search as GetArcLineLineMidPt with the roles swapped: k1
    ''' supplies the straight inner and outer edges and k2 supplies the arcs. The line runs through
    ''' OutPt and cpt, and the distances are measured from OutPt.
    ''' </summary>
    Private Function GetLineArcLineMidPt(ByVal k1 As Integer, ByVal k2 As Integer, ByVal OutPt As PointDouble, ByVal cpt As PointDouble) As PointDouble
        Dim ipt0, ipt1, ipt2, ipt3 As PointDouble
        Dim imd As Double
        Dim omd As Double
        Dim ndis As Double = Double.MaxValue
        Dim ps3 As New PointDouble

        ' Edge k1 is the point pair at k1*2 and k1*2+1. These crossings are computed first but
        ' only weighed after the arc crossings, which sets the tie order.
        ipt2 = GetTowLineIntersecPt(OutPt, cpt, Me.InnerPs(k1 * 2), Me.InnerPs(k1 * 2 + 1))
        ipt3 = GetTowLineIntersecPt(OutPt, cpt, Me.OuterPs(k1 * 2), Me.OuterPs(k1 * 2 + 1))

        ' Both arc crossings use GetArcLineIntersectPt with k2's own start and end angles, the
        ' same form used for k1's arcs in GetArcLineLineMidPt.
        ipt0 = GetArcLineIntersectPt(OutPt, cpt, Me.IntArcs(k2).OriginPt, Me.IntArcs(k2).Radius, Me.IntArcs(k2).StartAngle, Me.IntArcs(k2).EndAngle)
        ipt1 = GetArcLineIntersectPt(OutPt, cpt, Me.OutArcs(k2).OriginPt, Me.OutArcs(k2).Radius, Me.OutArcs(k2).StartAngle, Me.OutArcs(k2).EndAngle)

       
        ' The two crossings with k2's arcs are always candidates, and ipt0 seeds the search. ipt2
        ' and ipt3 join only when IsBreakLine accepts them for k1's edges. On equal distance the
        ' earlier candidate wins.
        imd = CalcDistance(OutPt, ipt0)
        ndis = imd
        ps3 = ipt0
        omd = CalcDistance(OutPt, ipt1)
        If ndis > omd Then
            ndis = omd
            ps3 = ipt1
        End If

        ' If both edge crossings are rejected, the result is simply the nearer of ipt0 and ipt1.
        If IsBreakLine(Me.InnerPs(k1 * 2), Me.InnerPs(k1 * 2 + 1), ipt2) Then
            Dim imd1 As Double = CalcDistance(OutPt, ipt2)
            If ndis > imd1 Then
                ndis = imd1
                ps3 = ipt2
            End If
        End If
        If IsBreakLine(Me.OuterPs(k1 * 2), Me.OuterPs(k1 * 2 + 1), ipt3) Then
            Dim omd1 As Double = CalcDistance(OutPt, ipt3)
            If ndis > omd1 Then
                ndis = omd1
                ps3 = ipt3
            End If
        End If
        ' Example: distances 6 and 4 for ipt0 and ipt1, plus an accepted ipt2 also at 4, return
        ' ipt1. The equal distance for ipt2 does not replace it.
        Return ps3
    End Function
#End Region
#End Region

End Class
