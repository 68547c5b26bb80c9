' Builds 3D geometry for sloped girders and walls, and computes heights along lines, arcs and
' inclined planes for them. WallAngleLine and GirderAngleLine draw a closed box as six four-corner
' faces through Cad3D.AddPolygon. GirderAngle and GirderAngleArc send a semicolon-separated
' "key=value" beam description to Cad3D.AddBuildingElement instead. OnGirderAngleLine and
' OnGirderAngleArc fit the end heights to the stored block first, then call GirderAngle, which
' reads the same block again from CadObj. The code relies on the shared class members floorHeight,
' div, floorNum, CadObj and Cad3D.
Imports CadLib
Imports Func
Partial Public Class BaseGraphy

    ''' <summary>
    ''' Draws a solid of width wply centred on the segment. Its top slopes from Whight1 at points1
    ''' to Whight2 at points2, and its bottom is flat at Dhight. Heights are used as given, without
    ''' adding floorHeight, unlike GirderAngleLine.
    ''' </summary>
    Protected Sub WallAngleLine(ByVal points1 As PointDouble, ByVal Whight1 As Double, _
                                  ByVal points2 As PointDouble, ByVal Whight2 As Double, _
                                  ByVal Dhight As Double, ByVal wply As Double)
        Dim facade2DPts(3) As PointDouble
        Dim pt(1) As PointDouble
        pt(0) = points1 : pt(1) = points2
        ' The two MoveByCross calls use opposite signs, so they give the two long edges of the
        ' band. Corners 0 and 1 sit on one edge and 2 and 3 on the other, ordered so that 0-1-2-3
        ' runs round the outline.
        MoveByCross(pt(0), pt(1), -wply / 2)

        facade2DPts(0) = pt(0)
        facade2DPts(1) = pt(1)

        pt(0) = points1 : pt(1) = points2
        MoveByCross(pt(0), pt(1), wply / 2)

        facade2DPts(2) = pt(1)
        facade2DPts(3) = pt(0)

        ' Swapping 0 with 3 and 1 with 2 reverses the loop's winding. Corners 0 and 3 still stay
        ' at the points1 end, so the end heights below keep matching.
        If MathClass.GetPtsDirect(facade2DPts) = False Then
            Dim swapPt As PointDouble = facade2DPts(0)
            facade2DPts(0) = facade2DPts(3)
            facade2DPts(3) = swapPt
            swapPt = facade2DPts(1)
            facade2DPts(1) = facade2DPts(2)
            facade2DPts(2) = swapPt
        End If


        ' Each face is four vertices of three doubles in the order X, height, plan Y. The height
        ' goes in the middle slot, and the plan Y goes last. The same buffer is refilled for every
        ' face.
        Dim tmp(11) As Double
        tmp(0) = facade2DPts(0).X
        tmp(1) = Whight1
        tmp(2) = facade2DPts(0).Y
        tmp(3) = facade2DPts(1).X
        tmp(4) = Whight2
        tmp(5) = facade2DPts(1).Y
        tmp(6) = facade2DPts(2).X
        tmp(7) = Whight2
        tmp(8) = facade2DPts(2).Y
        tmp(9) = facade2DPts(3).X
        tmp(10) = Whight1
        tmp(11) = facade2DPts(3).Y
        Cad3D.AddPolygon(tmp, 2, False)

        ' The bottom face lists the corners in the reverse order of the top face, which gives it
        ' the opposite winding.
        tmp(0) = facade2DPts(3).X
        tmp(1) = Dhight
        tmp(2) = facade2DPts(3).Y
        tmp(3) = facade2DPts(2).X
        tmp(4) = Dhight
        tmp(5) = facade2DPts(2).Y
        tmp(6) = facade2DPts(1).X
        tmp(7) = Dhight
        tmp(8) = facade2DPts(1).Y
        tmp(9) = facade2DPts(0).X
        tmp(10) = Dhight
        tmp(11) = facade2DPts(0).Y
        Cad3D.AddPolygon(tmp, 2, False)


        ' The end face at points1, spanning corners 0 and 3 from Whight1 down to Dhight.
        tmp(0) = facade2DPts(0).X
        tmp(1) = Whight1
        tmp(2) = facade2DPts(0).Y
        tmp(3) = facade2DPts(3).X
        tmp(4) = Whight1
        tmp(5) = facade2DPts(3).Y
        tmp(6) = facade2DPts(3).X
        tmp(7) = Dhight
        tmp(8) = facade2DPts(3).Y
        tmp(9) = facade2DPts(0).X
        tmp(10) = Dhight
        tmp(11) = facade2DPts(0).Y
        Cad3D.AddPolygon(tmp, 2, False)

        ' The side face on corners 1 and 0. Its top edge slopes between the two end heights.
        tmp(0) = facade2DPts(1).X
        tmp(1) = Whight2
        tmp(2) = facade2DPts(1).Y
        tmp(3) = facade2DPts(0).X
        tmp(4) = Whight1
        tmp(5) = facade2DPts(0).Y
        tmp(6) = facade2DPts(0).X
        tmp(7) = Dhight
        tmp(8) = facade2DPts(0).Y
        tmp(9) = facade2DPts(1).X
        tmp(10) = Dhight
        tmp(11) = facade2DPts(1).Y
        Cad3D.AddPolygon(tmp, 2, False)

        ' The end face at points2, spanning corners 1 and 2 from Whight2 down to Dhight.
        tmp(0) = facade2DPts(2).X
        tmp(1) = Whight2
        tmp(2) = facade2DPts(2).Y
        tmp(3) = facade2DPts(1).X
        tmp(4) = Whight2
        tmp(5) = facade2DPts(1).Y
        tmp(6) = facade2DPts(1).X
        tmp(7) = Dhight
        tmp(8) = facade2DPts(1).Y
        tmp(9) = facade2DPts(2).X
        tmp(10) = Dhight
        tmp(11) = facade2DPts(2).Y
        Cad3D.AddPolygon(tmp, 2, False)


        ' The other side face, on corners 3 and 2, which closes the solid.
        tmp(0) = facade2DPts(3).X
        tmp(1) = Whight1
        tmp(2) = facade2DPts(3).Y
        tmp(3) = facade2DPts(2).X
        tmp(4) = Whight2
        tmp(5) = facade2DPts(2).Y
        tmp(6) = facade2DPts(2).X
        tmp(7) = Dhight
        tmp(8) = facade2DPts(2).Y
        tmp(9) = facade2DPts(3).X
        tmp(10) = Dhight
        tmp(11) = facade2DPts(3).Y
        Cad3D.AddPolygon(tmp, 2, False)
    End Sub

    ''' <summary>
    ''' Gives the height at ps by linear interpolation between Whight1 at lineps1 and Whight2 at
    ''' lineps2. It uses how far ps's foot on the line lies from lineps1. Example: the line runs
    ''' from (0,0) at height 100 to (1000,0) at height 300, and ps is (500,50). Then the foot is at
    ''' 500, dis1=500, dis=1000 and bg=200.
    ''' </summary>
    Protected Sub GetPsBgByline(ByVal ps As PointDouble, _
                                  ByVal lineps1 As PointDouble, ByVal Whight1 As Double, _
                                  ByVal lineps2 As PointDouble, ByVal Whight2 As Double, _
                                  ByRef bg As Double)

        bg = 0
        Dim newps As PointDouble
        Dim dis1, dis As Double

        newps = NormalLineInterSect(ps, lineps1, lineps2)
        dis1 = CalcDistance(lineps1, newps)
        dis = CalcDistance(lineps1, lineps2)


        ' A zero-length line leaves bg at 0.
        If dis = 0 Then Exit Sub
        ' dgao and bigao are Integer, so the height step is rounded to a whole number. For
        ' example, 200 × 0.3333 = 66.67 becomes 67.
        Dim dgao As Integer = Whight2 - Whight1
        Dim bigao As Integer = dis1 / dis * (dgao)
        If IsOnSect(newps, lineps1, lineps2) Then
            bg = Whight1 + bigao
        Else

            ' Off the segment, the foot lies before lineps1 or beyond lineps2. If the direction
            ' from the foot to lineps1 matches the line's direction, the foot is behind lineps1,
            ' so the step is subtracted to extrapolate backwards.
            If Math.Abs(GetLineAngle(newps, lineps1) - GetLineAngle(lineps1, lineps2)) < 0.5 Then

                bg = Whight1 - bigao
            Else
                bg = Whight1 + bigao
            End If
        End If

    End Sub

    ''' <summary>
    ''' Interpolates a height by angle around orig, from height1 at bpt to height2 at ept. Example:
    ''' the angles are 0, 90 and 45 for bpt, ept and pt, and the heights are 100 and 300. Then zg =
    ''' 0.5 × 200 = 100, and bg = 200.
    ''' </summary>
    Public Sub GetPsBgByarc(ByVal pt As PointDouble, _
                                  ByVal orig As PointDouble, ByVal bpt As PointDouble, ByVal height1 As Integer, _
                                  ByVal ept As PointDouble, ByVal height2 As Integer, ByRef bg As Double)
        Dim ang1, ang2, ang3, dang As Double

        Dim dg, zg As Integer

        ang1 = GetLineAngle(bpt, orig)
        ang2 = GetLineAngle(ept, orig)
        ang3 = GetLineAngle(pt, orig)
        dang = ang2 - ang1
        Dim ang1ang3 As Double = ang3 - ang1

        dg = height2 - height1
        ' The fraction leaves the 0–1 range when pt lies outside the angular span, which gives
        ' extrapolation. Assigning to Integer zg rounds the result.
        zg = ang1ang3 / dang * dg
        bg = zg + height1
    End Sub

    ''' <summary>
    ''' Gives the height at ps on a plane through pt0. The plane rises at angle degrees toward pt1,
    ''' with heigth at pt0, and floorheight is added on top. Example: at angle 45 and a distance of
    ''' 100 along the line, the rise is 100 × tan 45° = 100.
    ''' </summary>
    Protected Sub GetPsBg(ByVal ps As PointDouble, _
                                      ByVal pt0 As PointDouble, ByVal heigth As Integer, _
                                      ByVal pt1 As PointDouble, ByVal angle As Double, ByRef bg As Integer, ByVal floorheight As Double)
        bg = 0
        Dim newps As PointDouble
        newps = NormalLineInterSect(ps, pt0, pt1)

        ' A foot at pt0 has no run, so the result is just the base height.
        If IsSamePoint(pt0, newps) Then

            bg = heigth + floorheight
        Else

            ' If the foot lies on the pt1 side of pt0, the height rises; on the other side, it
            ' falls by the same slope.
            If Math.Abs(GetLineAngle(pt0, pt1) - GetLineAngle(pt0, newps)) < 0.5 Then
                ' CInt rounds the sloped height before floorheight is added. Storing the result in
                ' Integer bg rounds it again.
                bg = CInt(heigth + Math.Abs(CalcDistance(pt0, newps) * Math.Tan((angle / 180) * Math.PI))) + floorheight
            Else
                bg = CInt(heigth - Math.Abs(CalcDistance(pt0, newps) * Math.Tan((angle / 180) * Math.PI))) + floorheight
            End If
        End If
    End Sub


    ''' <summary>
    ''' Takes a polyline's first two vertices and finds the height at each on the reference line,
    ''' which runs from Whight1 at points1 to Whight2 at points2. It then sends those end heights to
    ''' GirderAngle.
    ''' </summary>
    Protected Sub OnGirderAngleLine(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal points1 As PointDouble, ByVal Whight1 As Double, _
                                      ByVal points2 As PointDouble, ByVal Whight2 As Double, ByVal hight As Double, ByVal wply As Double)
        Dim gblock As GraphicsBlock
        Dim rec As New GraphyRec
        gblock = CadObj.GetObjValue(fno, fid, rec)
        With CType(gblock, PolyLineBlock)

            Dim ps() As PointDouble
            ps = .ps
            Dim newps1, newps2 As PointDouble
            Dim dis, dis1 As Double

            ' Coincident reference points would make dis zero, so nothing is emitted.
            If IsSamePoint(points1, points2) Then
                Exit Sub
            End If

            newps1 = NormalLineInterSect(ps(0), points1, points2)
            newps2 = NormalLineInterSect(ps(0), points1, points2)
            dis = CalcDistance(points1, points2)
            dis1 = CalcDistance(newps1, points2)
            Dim whi As Double
            ' The height is measured from the points2 end. Example: points1 is (0,0) at 100,
            ' points2 is (1000,0) at 300, and the foot is at (200,0). Then dis1=800 and whi = 300
            ' + 0.8 × (−200) = 140. A foot beyond points2 takes the other branch and extrapolates.
            If IsSameAngle1(GetLineAngle(points1, points2), GetLineAngle(newps1, points2)) = True Then
                whi = Whight2 + dis1 / dis * (Whight1 - Whight2)
            Else
                whi = Whight2 - dis1 / dis * (Whight1 - Whight2)
            End If

            Dim whi2 As Double
            newps2 = NormalLineInterSect(ps(1), points1, points2)
            dis1 = CalcDistance(newps2, points2)
            If IsSameAngle1(GetLineAngle(points1, points2), GetLineAngle(newps2, points2)) = True Then
                whi2 = Whight2 + dis1 / dis * (Whight1 - Whight2)
            Else
                whi2 = Whight2 - dis1 / dis * (Whight1 - Whight2)
            End If

            ' The beam geometry comes from the block's own vertices, with only the heights taken
            ' from the reference line.
            GirderAngle(fno, fid, ps(0), whi, ps(1), whi2, hight, wply)
        End With

    End Sub

    ''' <summary>
    ''' Matches the given end points to the arc's stored begin and end points, then calls
    ''' GirderAngle with the heights in the arc's own order.
    ''' </summary>
    Protected Sub OnGirderAngleArc(ByVal fno As Integer, ByVal fid As Integer, _
                                                      ByVal pt1 As PointDouble, ByVal Whight1 As Double, _
                                                      ByVal pt2 As PointDouble, ByVal Whight2 As Double, ByVal height As Double, ByVal wply As Double)

        Dim arc As ArcBlock = CadObj.GetObjValue(fno, fid)
        Dim op As PointDouble
        With arc
            Dim npt1, npt2 As New PointDouble
            Dim nwh1, nwh2 As Double
            Dim oraid As Double
            op = GetOriginPtByMbr(.DblMbr)
            oraid = GetRadiusByMbr(.DblMbr)
            .GetBegEndPoint(npt1, npt2)

            ' Each given point is expected to lie half the width away from an arc end, within 3
            ' units. The first test checks the same order, and the second checks the reversed
            ' order, which swaps the heights.
            If Math.Abs(CalcDistance(pt1, npt1) - wply / 2) < 3 And Math.Abs(CalcDistance(pt2, npt2) - wply / 2) < 3 Then
                nwh1 = Whight1
                nwh2 = Whight2
            ElseIf Math.Abs(CalcDistance(npt2, pt1) - wply / 2) < 3 And Math.Abs(CalcDistance(npt1, pt2) - wply / 2) < 3 Then
                nwh1 = Whight2
                nwh2 = Whight1
            Else
                ' If neither order matches, no beam is emitted.
                Exit Sub
            End If

            GirderAngle(fno, fid, npt1, nwh1, npt2, nwh2, height, wply)
        End With
    End Sub

    Protected Sub GirderAngleLineNew3D(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal points1 As PointDouble, ByVal Whight1 As Double, _
                                      ByVal points2 As PointDouble, ByVal Whight2 As Double, ByVal hight As Double, ByVal wply As Double)


    End Sub


    ''' <summary>
    ''' Describes a beam as one string: identity and pen, T=IfcBeam, plan geometry, width XDim and
    ''' depth YDim. Z1 and Z2 are the end heights. Lengths are divided by div. Only PolyLineBlock
    ''' and ArcBlock produce output, and the geometry comes from the stored block, not from pt1 and
    ''' pt2.
    ''' </summary>
    Protected Sub GirderAngle(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal pt1 As PointDouble, ByVal Whight1 As Double, _
                                      ByVal pt2 As PointDouble, ByVal Whight2 As Double, ByVal height As Double, ByVal wply As Double)

        Dim distr As New GraphyRec
        Dim gblock As GraphicsBlock
        gblock = CadObj.GetObjValue(fno, fid, distr)
        Dim atr, ptx, pty, ptz1, ptz2 As String
        Dim ptxy As String
        Dim op As PointDouble
        Dim oraid As Double
        atr = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & gblock.PenCode & ";"
        ptx = "XDim=" & wply / div & ";"
        pty = "YDim=" & height / div & ";"
        ' Whight is the top of the beam, so subtracting half the depth gives the centre line.
        ' Example: floorHeight 3000, Whight1 3000, height 600 and div 1000 give Z1=5.7.
        ptz1 = "Z1=" & CStr((floorHeight + Whight1 - height / 2) / div) & ";"
        ptz2 = "Z2=" & CStr((floorHeight + Whight2 - height / 2) / div) & ";"
        If TypeOf gblock Is PolyLineBlock Then
            With CType(gblock, PolyLineBlock)
                ' Only the first two polyline vertices are written.
                ptxy = "PTS_L=" & .ps(0).X / div & "," & .ps(0).Y / div & "," & .ps(1).X / div & "," & .ps(1).Y / div & ";"
                Cad3D.AddBuildingElement(atr + "T=IfcBeam;" + ptxy + ptx + pty + ptz1 + ptz2)
            End With
        ElseIf TypeOf gblock Is ArcBlock Then
            With CType(gblock, ArcBlock)
                op = GetOriginPtByMbr(.DblMbr)
                oraid = GetRadiusByMbr(.DblMbr)
                ' The start and end angles are reflected (360 minus each) and swapped. This keeps
                ' a start-to-end sweep over the mirrored arc once the direction of measurement is
                ' reversed.
                ptxy = "ARC_L=" & op.X / div & "," & op.Y / div & "," & oraid / div & "," & 360 - .EndAng & "," & 360 - .StartAng & ";"
                Cad3D.AddBuildingElement(atr + "T=IfcBeam;" + ptxy + ptx + pty + ptz1 + ptz2)
            End With
        End If


    End Sub

    Protected Sub GirderAngleLine(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByVal points1 As PointDouble, ByVal Whight1 As Double, _
                                      ByVal points2 As PointDouble, ByVal Whight2 As Double, ByVal hight As Double, ByVal wply As Double)


        Dim facade2DPts(3) As PointDouble
        Dim pt(1) As PointDouble
        pt(0) = points1 : pt(1) = points2
        MoveByCross(pt(0), pt(1), -wply / 2)

        facade2DPts(0) = pt(0)
        facade2DPts(1) = pt(1)

        pt(0) = points1 : pt(1) = points2
        MoveByCross(pt(0), pt(1), wply / 2)

        facade2DPts(2) = pt(1)
        facade2DPts(3) = pt(0)

        If MathClass.GetPtsDirect(facade2DPts) = False Then
            Dim swapPt As PointDouble = facade2DPts(0)
            facade2DPts(0) = facade2DPts(3)
            facade2DPts(3) = swapPt
            swapPt = facade2DPts(1)
            facade2DPts(1) = facade2DPts(2)
            facade2DPts(2) = swapPt
        End If


        Dim tmp(11) As Double
        tmp(0) = facade2DPts(0).X
        tmp(1) = floorHeight + Whight1
        tmp(2) = facade2DPts(0).Y
        tmp(3) = facade2DPts(1).X
        tmp(4) = floorHeight + Whight2
        tmp(5) = facade2DPts(1).Y
        tmp(6) = facade2DPts(2).X
        tmp(7) = floorHeight + Whight2
        tmp(8) = facade2DPts(2).Y
        tmp(9) = facade2DPts(3).X
        tmp(10) = floorHeight + Whight1
        tmp(11) = facade2DPts(3).Y
        Cad3D.AddPolygon(tmp, 2, False)

        tmp(0) = facade2DPts(3).X
        tmp(1) = floorHeight + Whight1 - hight
        tmp(2) = facade2DPts(3).Y
        tmp(3) = facade2DPts(2).X
        tmp(4) = floorHeight + Whight2 - hight
        tmp(5) = facade2DPts(2).Y
        tmp(6) = facade2DPts(1).X
        tmp(7) = floorHeight + Whight2 - hight
        tmp(8) = facade2DPts(1).Y
        tmp(9) = facade2DPts(0).X
        tmp(10) = floorHeight + Whight1 - hight
        tmp(11) = facade2DPts(0).Y
        Cad3D.AddPolygon(tmp, 2, False)


        tmp(0) = facade2DPts(0).X
        tmp(1) = floorHeight + Whight1
        tmp(2) = facade2DPts(0).Y
        tmp(3) = facade2DPts(3).X
        tmp(4) = floorHeight + Whight1
        tmp(5) = facade2DPts(3).Y
        tmp(6) = facade2DPts(3).X
        tmp(7) = floorHeight + Whight1 - hight
        tmp(8) = facade2DPts(3).Y
        tmp(9) = facade2DPts(0).X
        tmp(10) = floorHeight + Whight1 - hight
        tmp(11) = facade2DPts(0).Y
        Cad3D.AddPolygon(tmp, 2, False)

        tmp(0) = facade2DPts(1).X
        tmp(1) = floorHeight + Whight2
        tmp(2) = facade2DPts(1).Y
        tmp(3) = facade2DPts(0).X
        tmp(4) = floorHeight + Whight1
        tmp(5) = facade2DPts(0).Y
        tmp(6) = facade2DPts(0).X
        tmp(7) = floorHeight + Whight1 - hight
        tmp(8) = facade2DPts(0).Y
        tmp(9) = facade2DPts(1).X
        tmp(10) = floorHeight + Whight2 - hight
        tmp(11) = facade2DPts(1).Y
        Cad3D.AddPolygon(tmp, 2, False)

        tmp(0) = facade2DPts(2).X
        tmp(1) = floorHeight + Whight2
        tmp(2) = facade2DPts(2).Y
        tmp(3) = facade2DPts(1).X
        tmp(4) = floorHeight + Whight2
        tmp(5) = facade2DPts(1).Y
        tmp(6) = facade2DPts(1).X
        tmp(7) = floorHeight + Whight2 - hight
        tmp(8) = facade2DPts(1).Y
        tmp(9) = facade2DPts(2).X
        tmp(10) = floorHeight + Whight2 - hight
        tmp(11) = facade2DPts(2).Y
        Cad3D.AddPolygon(tmp, 2, False)


        tmp(0) = facade2DPts(3).X
        tmp(1) = floorHeight + Whight1
        tmp(2) = facade2DPts(3).Y
        tmp(3) = facade2DPts(2).X
        tmp(4) = floorHeight + Whight2
        tmp(5) = facade2DPts(2).Y
        tmp(6) = facade2DPts(2).X
        tmp(7) = floorHeight + Whight2 - hight
        tmp(8) = facade2DPts(2).Y
        tmp(9) = facade2DPts(3).X
        tmp(10) = floorHeight + Whight1 - hight
        tmp(11) = facade2DPts(3).Y
        Cad3D.AddPolygon(tmp, 2, False)


    End Sub

    ''' <summary>
    ''' Builds the same beam string as GirderAngle. It handles both polyline and arc blocks and
    ''' likewise ignores pt1 and pt2.
    ''' </summary>
    Protected Sub GirderAngleArc(ByVal fno As Integer, ByVal fid As Integer, _
                                                        ByVal pt1 As PointDouble, ByVal Whight1 As Double, _
                                                        ByVal pt2 As PointDouble, ByVal Whight2 As Double, ByVal height As Double, ByVal wply As Double)
        Dim distr As New GraphyRec
        Dim gblock As GraphicsBlock
        gblock = CadObj.GetObjValue(fno, fid, distr)
        Dim atr, ptx, pty, ptz1, ptz2 As String
        Dim ptxy As String
        Dim op As PointDouble
        Dim oraid As Double
        atr = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & gblock.PenCode & ";"
        ptx = "XDim=" & wply / div & ";"
        pty = "YDim=" & height / div & ";"
        ptz1 = "Z1=" & CStr((floorHeight + Whight1 - height / 2) / div) & ";"
        ptz2 = "Z2=" & CStr((floorHeight + Whight2 - height / 2) / div) & ";"
        If TypeOf gblock Is PolyLineBlock Then
            With CType(gblock, PolyLineBlock)
                ptxy = "PTS_L=" & .ps(0).X / div & "," & .ps(0).Y / div & "," & .ps(1).X / div & "," & .ps(1).Y / div & ";"
                Cad3D.AddBuildingElement(atr + "T=IfcBeam;" + ptxy + ptx + pty + ptz1 + ptz2)
            End With
        ElseIf TypeOf gblock Is ArcBlock Then
            With CType(gblock, ArcBlock)
                op = GetOriginPtByMbr(.DblMbr)
                oraid = GetRadiusByMbr(.DblMbr)
                ptxy = "ARC_L=" & op.X / div & "," & op.Y / div & "," & oraid / div & "," & 360 - .EndAng & "," & 360 - .StartAng & ";"
                Cad3D.AddBuildingElement(atr + "T=IfcBeam;" + ptxy + ptx + pty + ptz1 + ptz2)

            End With
        End If


    End Sub

    ''' <summary>
    ''' Looks for a column object overlapping the bounding box of block fno/fid on the current
    ''' floor. It returns True with the column's layer in zfno and its id in zfid.
    ''' </summary>
    Protected Function GetDecoPole(ByVal fno As Integer, ByVal fid As Integer, _
                                      ByRef zfno As Integer, ByRef zfid As Integer) As Boolean

        GetDecoPole = False
        Dim gblock As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        ' A missing block returns False with zfno and zfid untouched.
        If gblock Is Nothing = True Then Exit Function
        Dim pzday As Integer
        Dim mbr As New MBRVar
        Dim lobjs() As Integer
        ' The sheet id comes from the paper type named by this literal and from floorNum. It is
        ' then mapped to the real layer number of PoleClass.MFno.
        pzday = Func.PaperClass.GetPaperId(Func.PaperClass.GetPaperType("框架柱"), floorNum)
        With CadObj
            zfno = .GetRealFno(pzday, PoleClass.MFno)
            lobjs = Nothing
            LayerObjectClass.GetMbrValue(gblock, mbr)
            ' Collects the objects on that layer that the block's bounding box selects.
            .GetLayerObj(zfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, lobjs, True)
        End With
        If lobjs Is Nothing = True Then Exit Function
        Dim i As Integer
        ' Only the first object found is returned. When none is found, the result is False,
        ' although zfno has already been set.
        For Each i In lobjs
            zfid = i
            GetDecoPole = True
            Exit Function
        Next


    End Function
End Class
