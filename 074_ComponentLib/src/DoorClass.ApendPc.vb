' Builds the drawing for one component placed on an existing wall element. It looks up the wall in
' CadObj, reads the component's graphic type and integer parameters through DBOperationClass, and
' turns the caller's point array ps into a list of line segments. The graphic type decides which
' extra segments join eleven base segments. For types 58, 59, 61 and 62, the flag argument
' together with the wall's direction decides which of two mirrored sides gets them. A single new
' GraphyRec is then passed in turn to AddLine, AddUnion and FontPC, so all three calls share the
' same fid, type and status, and every branch reads ps up to index 13, so callers must supply at
' least fourteen points.
Imports CADLib
Imports Func

Partial Public Class DoorClass
    Inherits BaseComponet

    ''' <summary>
    ''' Adds one component record of type tempType onto the wall identified by wFno and wFid. ps
    ''' holds the outline points computed by the caller, and flag only matters for graphic types 58,
    ''' 59, 61 and 62. Nothing is drawn if the wall lookup or the parameter lookup comes back
    ''' Nothing.
    ''' </summary>
    Public Sub ApendPc(ByVal tempType As Integer, ByVal wFno As Integer, ByVal wFid As Integer, _
                                ByVal flag As Integer, ByVal ps() As PointDouble)

        '得到原墙图元
        Dim g As GraphicsBlock
        ' pReal keeps the wall's begin and end points in their stored order, while pold is handed
        ' to ComponentMath.MinPointToX; comparing their first entries later is what picks a side
        ' in the one-sided branches.
        Dim pReal(1) As PointDouble
        Dim pold(1) As PointDouble
        Dim obj As GraphyRec

        ' The same CadObj is passed to AddUnion and FontPC at the end of the method.
        g = CadObj.GetObjValue(wFno, wFid)

        ' A missing wall ends the call before ProjFid.NextVal is reached, so no fid is consumed
        ' for it.
        If g Is Nothing Then Exit Sub

        ' GetBegEndPoint fills both slots, with pReal(0) as its first output and pReal(1) as its
        ' second.
        ReDim pReal(1)
        g.GetBegEndPoint(pReal(0), pReal(1))
        ReDim pold(1)
        ' pold is filled from pReal and only pold goes to MinPointToX, so the IsSamePoint tests
        ' compare the wall's stored begin point with whatever pold(0) holds after that call.
        pold(0) = pReal(0)
        pold(1) = pReal(1)
        ComponentMath.MinPointToX(pold)


        ' Both lookups go through the public id derived from tempType; graType selects the branch
        ' below and Paras supplies the integer sizes the branches read.
        Dim graType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(tempType))

        Dim Paras() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(tempType), Paras)
        ' Type 47 reads Paras(4) and Paras(5), and types 58 and 59 read Paras(1) and Paras(2), so
        ' the mapping for those types must hold at least six and three entries respectively.
        If Paras Is Nothing Then Exit Sub

        ' OffsetPts holds the extra construction points of the chosen branch and LinePts the
        ' segments for AddUnion; both start as Nothing, and ReDim Preserve on a Nothing array
        ' simply allocates it.
        Dim OffsetPts() As PointDouble = Nothing
        Dim LinePts() As PolyLineBlock = Nothing

        ' Every branch lays down the same eleven base segments, LinePts(0) to LinePts(10), and the
        ' cases differ only in what they add after index 10.
        Select Case graType
            ' Type 47 adds detail on both sides at once. It derives five points from ps(9), ps(11)
            ' and ps(7), and five more from ps(8), ps(10) and ps(6), giving 11 + 8 = 19 segments.
            Case 47
                ' The one Angle that GetLineAngle returns for ps(9) and ps(7) is passed to all ten
                ' GetExtendPt calls on both sides.
                Dim Angle As Double = ComponentMath.GetLineAngle(ps(9), ps(7))
                ReDim Preserve OffsetPts(9)
                OffsetPts(0) = ComponentMath.GetExtendPt(ps(9), Angle, Paras(4))
                ' VB's / is floating-point division, so with Paras(4) = 600 and Paras(5) = 300 the
                ' distances are 900 * 2 / 3 = 600 and 900 / 3 = 300 with no integer truncation,
                ' while OffsetPts(0) uses Paras(4) = 600 alone.
                OffsetPts(1) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(4) + Paras(5)) * 2 / 3)
                OffsetPts(2) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(4) + Paras(5)) * 2 / 3)
                OffsetPts(3) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(4) + Paras(5)) / 3)
                OffsetPts(4) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(4) + Paras(5)) / 3)

                OffsetPts(5) = ComponentMath.GetExtendPt(ps(8), Angle, Paras(4))
                OffsetPts(6) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(4) + Paras(5)) * 2 / 3)
                OffsetPts(7) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(4) + Paras(5)) * 2 / 3)
                OffsetPts(8) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(4) + Paras(5)) / 3)
                OffsetPts(9) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(4) + Paras(5)) / 3)


                ReDim Preserve LinePts(18)

                ' The base segments are ps(0)-ps(1), ps(2)-ps(3), the open path
                ' ps(6)-ps(8)-ps(9)-ps(7), the closed loop ps(10)-ps(12)-ps(13)-ps(11)-ps(10), and
                ' the links ps(1)-ps(5) and ps(0)-ps(4).
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                ' Four segments per side: ps(9) to OffsetPts(0), then OffsetPts(0) to the
                ' two-thirds point off ps(11), then the two-thirds point off ps(7) to the
                ' one-third point off ps(11), and finally the one-third point off ps(7) back to
                ' ps(11).
                LinePts(11) = LineObj(OffsetPts(0), ps(9))
                LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                LinePts(14) = LineObj(OffsetPts(4), ps(11))
                ' The same four-segment zigzag is mirrored on ps(8), ps(10) and ps(6) with Angle
                ' unchanged.
                LinePts(15) = LineObj(OffsetPts(5), ps(8))
                LinePts(16) = LineObj(OffsetPts(5), OffsetPts(6))
                LinePts(17) = LineObj(OffsetPts(7), OffsetPts(8))
                LinePts(18) = LineObj(OffsetPts(9), ps(10))

            ' Type 58 draws the four-segment zigzag on one side only, sized by Paras(2) and
            ' Paras(1) + Paras(2). LinePts is sized to 15 and OffsetPts to 5, and each of the four
            ' inner branches fills both.
            Case 58

                Dim Angle As Double = ComponentMath.GetLineAngle(ps(9), ps(7))
                ReDim Preserve OffsetPts(4)

                ReDim Preserve LinePts(14)
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                ' True when pold(0) still matches the wall's stored begin point after MinPointToX.
                ' Combined with flag, same-and-flag 1 and different-and-other both use the
                ' ps(9)/ps(11)/ps(7) side, and the other two combinations use ps(8)/ps(10)/ps(6).
                If ComponentMath.IsSamePoint(pReal(0), pold(0)) Then

                    ' Any flag other than 1, including 0 or a negative value, takes the Else side.
                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(9), Angle, Paras(2))
                        ' Example: Paras(1) = 200 and Paras(2) = 400 give an OffsetPts(0) distance
                        ' of 400, two-thirds points at 600 * 2 / 3 = 400, and one-third points at
                        ' 600 / 3 = 200.
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(11))
                    Else
                        ' This mirrors the flag = 1 case, using the same distances from ps(8),
                        ' ps(10) and ps(6) and ending on ps(8) and ps(10).
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(8), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(10))

                    End If

                Else
                    ' When the begin points differ, the flag meaning swaps, so flag = 1 now draws
                    ' on the ps(8) side.
                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(8), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(10))
                    Else
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(9), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(11))
                    End If
                End If


            ' Type 59 mirrors type 58: every combination of direction test and flag picks the
            ' opposite side, so same-and-flag 1 draws on ps(8)/ps(10)/ps(6).
            Case 59

                Dim Angle As Double = ComponentMath.GetLineAngle(ps(9), ps(7))
                ReDim Preserve OffsetPts(4)
                ReDim Preserve LinePts(14)
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                ' The direction test is the same as in type 58, but the two sides' assignments are
                ' exchanged.
                If ComponentMath.IsSamePoint(pReal(0), pold(0)) Then

                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(8), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(10))
                    Else
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(9), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(11))
                    End If

                Else
                    ' When the begin points differ, flag = 1 goes back to the ps(9) side, matching
                    ' type 58's same-point case.
                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(9), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(11), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(7), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(11))
                    Else
                        OffsetPts(0) = ComponentMath.GetExtendPt(ps(8), Angle, Paras(2))
                        OffsetPts(1) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(2) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) * 2 / 3)
                        OffsetPts(3) = ComponentMath.GetExtendPt(ps(10), Angle, (Paras(2) + Paras(1)) / 3)
                        OffsetPts(4) = ComponentMath.GetExtendPt(ps(6), Angle, (Paras(2) + Paras(1)) / 3)
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), OffsetPts(3))
                        LinePts(14) = LineObj(OffsetPts(4), ps(10))
                    End If
                End If


            ' Type 61 builds its points by construction instead of by distance, and reads neither
            ' Angle nor Paras. It takes the point GetTowLineIntersecPt returns for ps(7)-ps(9) or
            ' ps(6)-ps(8) against ps(12)-ps(13), plus two midpoints, giving 11 + 3 = 14 segments.
            Case 61


                ReDim Preserve OffsetPts(3)
                ReDim Preserve LinePts(13)
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                ' Side selection follows type 58: same-and-flag 1 or different-and-other picks the
                ' ps(7)/ps(9)/ps(11) side.
                If ComponentMath.IsSamePoint(pReal(0), pold(0)) Then

                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                        ' Midpoints are plain averages, so ps(11) = (100, 0) and ps(13) = (100,
                        ' 80) give OffsetPts(1) = (100, 40).
                        OffsetPts(1).X = (ps(11).X + ps(13).X) / 2
                        OffsetPts(1).Y = (ps(11).Y + ps(13).Y) / 2
                        ' OffsetPts(2) depends on OffsetPts(0), so the GetTowLineIntersecPt call
                        ' must come first; with ps(7) = (0, 0) and OffsetPts(0) = (60, 20) it is
                        ' (30, 10).
                        OffsetPts(2).X = (ps(7).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(7).Y + OffsetPts(0).Y) / 2

                        ' The three segments are ps(9) to OffsetPts(0), OffsetPts(0) to the
                        ' ps(11)-ps(13) midpoint, and the ps(7)-OffsetPts(0) midpoint to ps(11).
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(11))

                    Else
                        ' On the mirrored side, ps(6)-ps(8) meets the same ps(12)-ps(13) line, the
                        ' midpoint is taken on ps(10)-ps(12), and the segments end on ps(8) and
                        ' ps(10).
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                        OffsetPts(1).X = (ps(10).X + ps(12).X) / 2
                        OffsetPts(1).Y = (ps(10).Y + ps(12).Y) / 2

                        OffsetPts(2).X = (ps(6).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(6).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(10))

                    End If

                Else
                    ' When the begin points differ, flag = 1 takes the ps(6)/ps(8) side, as in
                    ' type 58.
                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                        OffsetPts(1).X = (ps(10).X + ps(12).X) / 2
                        OffsetPts(1).Y = (ps(10).Y + ps(12).Y) / 2

                        OffsetPts(2).X = (ps(6).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(6).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(10))
                    Else


                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                        OffsetPts(1).X = (ps(11).X + ps(13).X) / 2
                        OffsetPts(1).Y = (ps(11).Y + ps(13).Y) / 2
                        OffsetPts(2).X = (ps(7).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(7).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(11))

                    End If
                End If


            ' Type 62 uses the type 61 construction with type 59's side mapping, so same-and-flag
            ' 1 draws on the ps(6)/ps(8) side.
            Case 62


                ReDim Preserve OffsetPts(3)
                ReDim Preserve LinePts(13)
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                If ComponentMath.IsSamePoint(pReal(0), pold(0)) Then

                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                        OffsetPts(1).X = (ps(10).X + ps(12).X) / 2
                        OffsetPts(1).Y = (ps(10).Y + ps(12).Y) / 2

                        OffsetPts(2).X = (ps(6).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(6).Y + OffsetPts(0).Y) / 2

                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(10))

                    Else

                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                        OffsetPts(1).X = (ps(11).X + ps(13).X) / 2
                        OffsetPts(1).Y = (ps(11).Y + ps(13).Y) / 2
                        OffsetPts(2).X = (ps(7).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(7).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(11))

                    End If

                Else
                    ' When the begin points differ, flag = 1 returns to the ps(7)/ps(9) side.
                    If flag = 1 Then
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                        OffsetPts(1).X = (ps(11).X + ps(13).X) / 2
                        OffsetPts(1).Y = (ps(11).Y + ps(13).Y) / 2
                        OffsetPts(2).X = (ps(7).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(7).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(9))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(11))
                    Else
                        OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                        OffsetPts(1).X = (ps(10).X + ps(12).X) / 2
                        OffsetPts(1).Y = (ps(10).Y + ps(12).Y) / 2

                        OffsetPts(2).X = (ps(6).X + OffsetPts(0).X) / 2
                        OffsetPts(2).Y = (ps(6).Y + OffsetPts(0).Y) / 2
                        LinePts(11) = LineObj(OffsetPts(0), ps(8))
                        LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                        LinePts(13) = LineObj(OffsetPts(2), ps(10))

                    End If
                End If


            ' Type 63 draws the type 61 construction on both sides regardless of flag and wall
            ' direction. OffsetPts(0) to OffsetPts(2) serve the ps(6)/ps(8)/ps(10) side and
            ' OffsetPts(3) to OffsetPts(5) serve the ps(7)/ps(9)/ps(11) side, 17 segments in all.
            Case 63


                ReDim Preserve OffsetPts(5)
                ReDim Preserve LinePts(16)

                OffsetPts(0) = ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                OffsetPts(1).X = (ps(10).X + ps(12).X) / 2
                OffsetPts(1).Y = (ps(10).Y + ps(12).Y) / 2

                OffsetPts(2).X = (ps(6).X + OffsetPts(0).X) / 2
                OffsetPts(2).Y = (ps(6).Y + OffsetPts(0).Y) / 2


                OffsetPts(3) = ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                OffsetPts(4).X = (ps(11).X + ps(13).X) / 2
                OffsetPts(4).Y = (ps(11).Y + ps(13).Y) / 2
                ' OffsetPts(5) is built from OffsetPts(3), not OffsetPts(0), which keeps the two
                ' sides' construction points apart.
                OffsetPts(5).X = (ps(7).X + OffsetPts(3).X) / 2
                OffsetPts(5).Y = (ps(7).Y + OffsetPts(3).Y) / 2

                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))
                LinePts(11) = LineObj(OffsetPts(0), ps(8))
                LinePts(12) = LineObj(OffsetPts(0), OffsetPts(1))
                LinePts(13) = LineObj(OffsetPts(2), ps(10))
                LinePts(14) = LineObj(OffsetPts(3), ps(9))
                LinePts(15) = LineObj(OffsetPts(3), OffsetPts(4))
                LinePts(16) = LineObj(OffsetPts(5), ps(11))

            ' Any other graphic type, including 0, draws only the eleven base segments and leaves
            ' OffsetPts as Nothing.
            Case Else

                ReDim Preserve LinePts(10)
                LinePts(0) = LineObj(ps(0), ps(1))
                LinePts(1) = LineObj(ps(2), ps(3))
                LinePts(2) = LineObj(ps(6), ps(8))
                LinePts(3) = LineObj(ps(7), ps(9))
                LinePts(4) = LineObj(ps(8), ps(9))
                LinePts(5) = LineObj(ps(11), ps(13))
                LinePts(6) = LineObj(ps(12), ps(13))
                LinePts(7) = LineObj(ps(10), ps(12))
                LinePts(8) = LineObj(ps(1), ps(5))
                LinePts(9) = LineObj(ps(0), ps(4))
                LinePts(10) = LineObj(ps(10), ps(11))

        End Select


        ' Each call draws a new fid from ProjFid.NextVal and a status from
        ' LayParamClass.ApendLayParam, and the single obj carries both into all three drawing
        ' calls.
        Dim newFid As Integer = ProjFid.NextVal
        Dim newStatus As Integer = LayParamClass.ApendLayParam
        obj = New CADLib.GraphyRec
        obj.fid = newFid
        obj.type = tempType
        obj.caption = DBOperationClass.GetNameByType(tempType)
        obj.status = newStatus

        ' The pen code comes from obj.type, which is tempType, and the same value goes to AddLine,
        ' AddUnion and FontPC.
        Dim laynosurface As Integer = DBOperationClass.GetLayPenCode(obj.type)

        ' ps(2)-ps(3) is drawn here as its own line on RealMCNO, apart from its copy as LinePts(1)
        ' inside the union.
        Me.AddLine(Me.RealMCNO, obj, ps(2), ps(3), laynosurface)

        ' All assembled segments go in as one union on RealMCNO1; the array holds 11, 14, 15, 17
        ' or 19 entries depending only on graType.
        Me.AddUnion(Me.RealMCNO1, obj, Me.CadObj, LinePts, Nothing, laynosurface, 0)

        ' FontPC gets the midpoints of ps(6)-ps(8) and ps(7)-ps(9) as anchors. CInt rounds half to
        ' even, so a midpoint X of 100.5 becomes 100 and 101.5 becomes 102 before each PointDouble
        ' is built.
        Me.FontPC(Me.RealMFCNO, obj, CadObj, New PointDouble(CInt((ps(6).X + ps(8).X) / 2), CInt((ps(6).Y + ps(8).Y) / 2)), New PointDouble(CInt((ps(7).X + ps(9).X) / 2), CInt((ps(7).Y + ps(9).Y) / 2)), laynosurface)
    End Sub
End Class
