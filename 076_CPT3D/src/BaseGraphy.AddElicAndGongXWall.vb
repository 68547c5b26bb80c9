' Builds 3D wall geometry around a rounded opening in a wall segment, adding it face by face
' through PubModule.Cad3D. ADDElicWall models a full circular hole whose diameter is the first
' MapInfo value. AddGongXWall models an opening topped by a half-circle arch of span MapInfo(0),
' with the arch base raised MapInfo(1) above Dheigth and a solid block below Dheigth. Both methods
' look up the graphic and its MapInfo sizes, then shift the first polyline segment by half the
' wall thickness to get the two wall faces. They sample the opening outline on each face into flat
' (X, height, Y) arrays and emit quads: a 10-unit-thick band along the outline, wall fill between
' the outline and floorHeight or wHeight1, and end caps, with heights under floorHeight clamped to
' it. For a non-polyline graphic ADDElicWall draws a single arc solid, while AddGongXWall draws
' nothing.
Imports CadLib
Imports Func

Partial Public Class BaseGraphy


    ''' <summary>
    ''' 电梯井道
    ''' </summary>
    ''' <param name="fno">楼板面</param>
    ''' <param name="fid">楼板id</param>
    ''' <param name="Dheigth">开洞高度</param>
    ''' <param name="wply">墙的厚度</param>
    ''' <param name="wHeight1">楼层高度</param>
    ''' <param name="wfno">墙体面</param>
    ''' <param name="wfid">墙体id</param>
    Private Sub ADDElicWall(ByVal fno As Integer, ByVal fid As Integer, ByVal Dheigth As Integer, ByVal wply As Integer, ByVal wHeight1 As Double, ByVal wfno As Integer, ByVal wfid As Integer, ByVal floorHeight As Integer)
        Dim dfvalue As New GraphyRec '定义变量
        Dim graph As GraphicsBlock
        ' GetObjValue fills dfvalue with the graphic's record and returns its geometry;
        ' dfvalue.type is what selects the MapInfo sizes read next.
        graph = PubModule.CadObj.GetObjValue(fno, fid, dfvalue)
        Dim MapInfo() As Integer = Nothing
        '获取拉伸高度
        Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(dfvalue.type), MapInfo)
        ' Both checks come before any use, so a missing size table or a missing graphic returns
        ' without drawing anything.
        If MapInfo Is Nothing Then Exit Sub
        If graph Is Nothing Then Exit Sub
        ' ahei here and wid below both read MapInfo(0), so the circle's diameter equals this
        ' height: with its centre at Dheigth + ahei/2, the hole spans from Dheigth up to Dheigth +
        ' wid.
        Dim ahei As Double = MapInfo(0)
        If TypeOf graph Is PolyLineBlock Then
            ' Only the first segment, ps(0) to ps(1), is used; any further vertices of the
            ' polyline play no part.
            Dim poly As PolyLineBlock = graph
            '先把折线墙中的线段拉开一个墙厚的距离
            Dim lpart(1) As PointDouble
            lpart(0) = poly.ps(0)
            lpart(1) = poly.ps(1)
            ' MoveByCross shifts both end points sideways by half the wall thickness; the opposite
            ' sign below gives the other face, so lpart1 and lpart2 lie wply apart.
            Func.ComponentMath.MoveByCross(lpart(0), lpart(1), wply / 2)
            Dim lpart1(1) As PointDouble '把线段左向平移后的线段
            lpart1(0) = lpart(0)
            lpart1(1) = lpart(1)
            '线段右向平移一个墙的厚度
            lpart(0) = poly.ps(0)
            lpart(1) = poly.ps(1)
            Func.ComponentMath.MoveByCross(lpart(0), lpart(1), -wply / 2)
            Dim lpart2(1) As PointDouble '把线段右向平移后的线段
            lpart2(0) = lpart(0)
            lpart2(1) = lpart(1)
            '分成20段,每段长wid/10
            Dim wid As Integer = MapInfo(0)
            '第一点坐标，顺向
            Dim pnt1(62) As Double
            ' pnt1 holds 21 points as (X, height, Y) triples, the layout every pnts array below
            ' also uses. Points 0 to 10 run along the upper half of the circle and points 11 to 20
            ' come back along the lower half, so (jj + 1) Mod 21 later closes the ring from point
            ' 20 to point 0.
            pnt1(0) = lpart1(0).X
            ' Point 0 sits at the start of the face at the circle's centre height, where the upper
            ' and lower halves meet.
            pnt1(1) = Dheigth + ahei / 2
            pnt1(2) = lpart1(0).Y
            Dim angle, lhei As Double
            Dim lp1 As PointDouble
            For jj As Integer = 1 To 10
                angle = Func.ComponentMath.GetLineAngle(lpart1(1), lpart1(0))
                ' Each sample lies jj/10 of wid along the face line from its start, so point 10 is
                ' wid away; this is the segment end only when the segment is wid long.
                lp1 = Func.ComponentMath.GetExtendPt(lpart1(0), angle, jj / 10 * wid)
                ' lhei is the half-chord of a circle of diameter wid centred wid/2 along the line:
                ' for wid = 1000, jj = 1 gives sqrt(500² - 400²) = 300, jj = 5 gives 500 and jj =
                ' 10 gives 0.
                lhei = System.Math.Sqrt(wid / 2 * wid / 2 - System.Math.Abs((jj / 10 - 1 / 2) * wid) * System.Math.Abs((jj / 10 - 1 / 2) * wid))
                pnt1(jj * 3) = lp1.X
                pnt1(jj * 3 + 1) = lhei + Dheigth + ahei / 2
                pnt1(jj * 3 + 2) = lp1.Y
                '第二点坐标，逆向
                pnt1(pnt1.Length - 1 - (jj - 1) * 3) = lp1.Y
                ' The lower half is written from the array's end backwards: jj = 1 fills indices
                ' 60 to 62 (point 20) and jj = 10 fills 33 to 35 (point 11), so the ring keeps one
                ' direction; point 11 repeats point 10's location because lhei is 0 there.
                pnt1(pnt1.Length - 1 - (jj - 1) * 3 - 1) = Dheigth + ahei / 2 - lhei
                pnt1(pnt1.Length - 1 - (jj - 1) * 3 - 2) = lp1.X
            Next
            '第一点坐标
            Dim pnt2(62) As Double
            ' pnt2 is built the same way on the other face, so equal indices in pnt1 and pnt2 are
            ' matching points across the wall thickness.
            pnt2(0) = lpart2(0).X
            pnt2(1) = Dheigth + ahei / 2
            pnt2(2) = lpart2(0).Y
            Dim angle1 As Double
            Dim lp2 As PointDouble
            For jj As Integer = 1 To 10
                angle1 = Func.ComponentMath.GetLineAngle(lpart2(1), lpart2(0))
                lp2 = Func.ComponentMath.GetExtendPt(lpart2(0), angle1, jj / 10 * wid)
                lhei = System.Math.Sqrt(wid / 2 * wid / 2 - System.Math.Abs((jj / 10 - 1 / 2) * wid) * System.Math.Abs((jj / 10 - 1 / 2) * wid))
                pnt2(jj * 3) = lp2.X

                pnt2(jj * 3 + 1) = lhei + Dheigth + ahei / 2
                pnt2(jj * 3 + 2) = lp2.Y
                '第二点坐标，逆向
                pnt2(pnt1.Length - 1 - (jj - 1) * 3) = lp2.Y
                pnt2(pnt1.Length - 1 - (jj - 1) * 3 - 1) = Dheigth + ahei / 2 - lhei
                pnt2(pnt1.Length - 1 - (jj - 1) * 3 - 2) = lp2.X
            Next
            Dim topz1, topz2 As Double
            '内面
            Dim pnts(11) As Double
            ' topz1 and topz2 hold the heights of the two ends of the current outline step and are
            ' reused by every loop below.
            topz1 = 0 : topz2 = 0
            For jj As Integer = 0 To 10
                ' Outline heights under floorHeight are raised to it, so this band never goes
                ' below the floor.
                If pnt1(jj * 3 + 1) - floorHeight > 0 Then
                    topz1 = pnt1(jj * 3 + 1)
                Else
                    topz1 = floorHeight
                End If
                If pnt1((jj + 1) * 3 + 1) - floorHeight > 0 Then
                    topz2 = pnt1((jj + 1) * 3 + 1)
                Else
                    topz2 = floorHeight
                End If
                ' A step with either end above wHeight1 is skipped entirely, leaving no band where
                ' the circle passes the top of the storey.
                If topz1 > wHeight1 Or topz2 > wHeight1 Then Continue For


                '内面
                ReDim pnts(11)
                ' Each step yields a closed band 10 units thick over the upper arc: this quad
                ' spans from face 1 to face 2 at the raised height, the next one at the outline
                ' itself, and the two after close the sides on each face.
                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt1(jj * 3 + 2)

                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt1((jj + 1) * 3 + 2)

                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2 + 10
                pnts(8) = pnt2((jj + 1) * 3 + 2)

                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1 + 10
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                ' Same corners at the outline height, listed starting from face 2.
                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                '上面
                pnts(0) = pnt1(jj * 3)
                ' Side of the band on face 1, from the outline up 10 units; the next polygon does
                ' the same on face 2.
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = topz2 + 10
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1 + 10
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
            Next
            Dim lp, lp3 As PointDouble
            ' 20 / 2 evaluates to 10, so this covers the lower half from point 10 to point 20 and
            ' then wraps to point 0 through Mod 21; heights here are not clamped to floorHeight.
            For jj As Integer = 20 / 2 To 20
                ReDim pnts(11)
                topz1 = pnt1(jj * 3 + 1) : topz2 = pnt1(((jj + 1) Mod 21) * 3 + 1)


                lpart(0) = poly.ps(0)
                lpart(1) = poly.ps(1)
                Func.ComponentMath.MoveByCross(lpart(0), lpart(1), wply / 2)
                lp.X = pnt1(jj * 3) : lp.Y = pnt1(jj * 3 + 2)
                lp3.X = pnt1(((jj + 1) Mod 21) * 3) : lp3.Y = pnt1(((jj + 1) Mod 21) * 3 + 2)
                ' A step is skipped only when both ends lie under the floor; a step crossing the
                ' floor keeps its raw heights.
                If topz1 < floorHeight And topz2 < floorHeight Then Continue For


                ' Same four faces as the upper band: the quad at +10 across the wall, the quad at
                ' the outline, then the two side strips.
                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(7) = topz2 + 10
                pnts(8) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1 + 10
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                '上面
                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(7) = topz2
                pnts(8) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(4) = topz2
                pnts(5) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
            Next


            '顶部
            For jj As Integer = 0 To 10
                ReDim pnts(11)
                ' Same clamping and skip rule as the band loop, so the fill above the upper arc
                ' covers exactly the steps that received a band.
                If pnt1(jj * 3 + 1) - floorHeight > 0 Then
                    topz1 = pnt1(jj * 3 + 1)
                Else
                    topz1 = floorHeight
                End If
                If pnt1((jj + 1) * 3 + 1) - floorHeight > 0 Then
                    topz2 = pnt1((jj + 1) * 3 + 1)
                Else
                    topz2 = floorHeight
                End If
                If topz1 > wHeight1 Or topz2 > wHeight1 Then Continue For


                ' Ceiling cap of the step across the wall at wHeight1; the two polygons after it
                ' close face 1 and face 2 from the outline up to wHeight1.
                pnts(0) = pnt1(jj * 3)
                pnts(1) = wHeight1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = wHeight1
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = wHeight1
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = wHeight1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = wHeight1
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = wHeight1
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
                pnts(0) = pnt2(jj * 3)
                pnts(1) = wHeight1
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = wHeight1
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
            Next


            '起点处面
            If pnt1(1) - floorHeight > 0 Then
                topz1 = pnt1(1)
            Else
                topz1 = floorHeight
            End If
            If pnt2(1) - floorHeight > 0 Then
                topz2 = pnt2(1)
            Else
                topz2 = floorHeight
            End If
            ' End cap at point 0, closing the wall between the two faces from the clamped centre
            ' height up to wHeight1.
            pnts(0) = pnt1(0)
            pnts(1) = topz1
            pnts(2) = pnt1(2)

            pnts(3) = pnt1(0)
            pnts(4) = wHeight1
            pnts(5) = pnt1(2)

            pnts(6) = pnt2(0)
            pnts(7) = wHeight1
            pnts(8) = pnt2(2)

            pnts(9) = pnt2(0)
            pnts(10) = topz2
            pnts(11) = pnt2(2)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)
            ' Indices 30 to 32 are point 10, the far end of the upper arc, which gets the matching
            ' cap.
            If pnt1(31) - floorHeight > 0 Then
                topz1 = pnt1(31)
            Else
                topz1 = floorHeight
            End If
            If pnt2(31) - floorHeight > 0 Then
                topz2 = pnt2(31)
            Else
                topz2 = floorHeight
            End If
            pnts(0) = pnt2(30)
            pnts(1) = topz2
            pnts(2) = pnt2(32)

            pnts(3) = pnt2(30)
            pnts(4) = wHeight1
            pnts(5) = pnt2(32)

            pnts(6) = pnt1(30)
            pnts(7) = wHeight1
            pnts(8) = pnt1(32)

            pnts(9) = pnt1(30)
            pnts(10) = topz1
            pnts(11) = pnt1(32)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)


            '到顶部
            For jj As Integer = 10 To 20
                ReDim pnts(11)
                ' Fill under the lower arc: for each step reaching above the floor, a floor-level
                ' quad spans the wall and two side polygons rise from floorHeight to the outline;
                ' jj = 20 wraps to point 0.
                topz1 = pnt1(jj * 3 + 1) : topz2 = pnt1(((jj + 1) Mod 21) * 3 + 1)

                If topz1 < floorHeight And topz2 < floorHeight Then Continue For

                '上面
                pnts(0) = pnt1(jj * 3)
                pnts(1) = floorHeight
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(4) = floorHeight
                pnts(5) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(7) = floorHeight
                pnts(8) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = floorHeight
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt1(((jj + 1) Mod 21) * 3)
                pnts(7) = floorHeight
                pnts(8) = pnt1(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = floorHeight
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                '下面
                pnts(0) = pnt2(jj * 3)
                pnts(1) = floorHeight
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(4) = floorHeight
                pnts(5) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(6) = pnt2(((jj + 1) Mod 21) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2(((jj + 1) Mod 21) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

            Next



            '底部
            If pnt1(1) > floorHeight Then
                topz1 = pnt1(1)
            Else
                topz1 = floorHeight
            End If
            If pnt2(1) > floorHeight Then
                topz2 = pnt2(1)
            Else
                topz2 = floorHeight
            End If

            ' End cap at point 0 below the hole, from floorHeight up to the clamped centre height.
            pnts(0) = pnt2(0)
            pnts(1) = topz2
            pnts(2) = pnt2(2)

            pnts(3) = pnt2(0)
            pnts(4) = floorHeight
            pnts(5) = pnt2(2)

            pnts(6) = pnt1(0)
            pnts(7) = floorHeight
            pnts(8) = pnt1(2)

            pnts(9) = pnt1(0)
            pnts(10) = topz1
            pnts(11) = pnt1(2)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)

            ' The matching lower cap at point 10, the far end of the circle.
            If pnt1(31) > floorHeight Then
                topz1 = pnt1(31)
            Else
                topz1 = floorHeight
            End If
            If pnt2(31) > floorHeight Then
                topz2 = pnt2(31)
            Else
                topz2 = floorHeight
            End If
            pnts(0) = pnt1(30)
            pnts(1) = topz1
            pnts(2) = pnt1(32)

            pnts(3) = pnt1(30)
            pnts(4) = floorHeight
            pnts(5) = pnt1(32)

            pnts(6) = pnt2(30)
            pnts(7) = floorHeight
            pnts(8) = pnt2(32)

            pnts(9) = pnt2(30)
            pnts(10) = topz2
            pnts(11) = pnt2(32)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)

        Else


            ' Any graphic that is not a polyline is taken as an arc and drawn by one
            ' AddArcSolidOnY call, with no sampled outline or cut opening as in the polyline case.
            Dim arc As ArcBlock = graph
            Dim vbPoint1 As PointDouble
            ' Centre and radius both come from the arc's bounding rectangle DblMbr.
            vbPoint1 = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim vbRadius1 As Double
            vbRadius1 = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' Each angle is passed as 360 minus its value, with start and end swapped, which
            ' reverses the sense in which the sweep is measured.
            PubModule.Cad3D.AddArcSolidOnY(vbPoint1.X, vbPoint1.Y, vbRadius1, wply, ahei, 360 - arc.EndAng, 360 - arc.StartAng, Dheigth)

        End If
    End Sub
    ''' <summary>
    ''' 挂橱井道
    ''' </summary>
    ''' <param name="fno">楼板面</param>
    ''' <param name="fid">楼板id</param>
    ''' <param name="Dheigth">开洞高度</param>
    ''' <param name="wply">墙的厚度</param>
    ''' <param name="wHeight1">楼层高度</param>
    ''' <param name="wfno">墙体面</param>
    ''' <param name="wfid">墙体id</param>
    Private Sub AddGongXWall(ByVal fno As Integer, ByVal fid As Integer, ByVal Dheigth As Integer, ByVal wply As Integer, ByVal wHeight1 As Double, ByVal wfno As Integer, ByVal wfid As Integer, ByVal floorHeight As Integer)
        Dim dfvalue As New GraphyRec '定义变量
        Dim graph As GraphicsBlock
        graph = PubModule.CadObj.GetObjValue(fno, fid, dfvalue)
        Dim MapInfo() As Integer = Nothing
        '获取拉伸高度
        Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(dfvalue.type), MapInfo)
        If MapInfo Is Nothing Then Exit Sub
        If graph Is Nothing Then Exit Sub
        ' Here the two sizes differ: ahei = MapInfo(1) raises the arch base to Dheigth + ahei,
        ' while wid = MapInfo(0) is the arch span.
        Dim ahei As Double = MapInfo(1)
        ' Only a polyline graphic is drawn; any other graphic leaves the method with no output.
        If TypeOf graph Is PolyLineBlock Then
            Dim poly As PolyLineBlock = graph
            '先把折线墙中的线段拉开一个墙厚的距离
            Dim lpart(1) As PointDouble
            lpart(0) = poly.ps(0)
            lpart(1) = poly.ps(1)
            ' Half the wall thickness to each side gives the two faces, wply apart, exactly as in
            ' ADDElicWall.
            Func.ComponentMath.MoveByCross(lpart(0), lpart(1), wply / 2)
            Dim lpart1(1) As PointDouble '把线段左向平移后的线段
            lpart1(0) = lpart(0)
            lpart1(1) = lpart(1)
            '线段右向平移一个墙的厚度
            lpart(0) = poly.ps(0)
            lpart(1) = poly.ps(1)
            Func.ComponentMath.MoveByCross(lpart(0), lpart(1), -wply / 2)
            Dim lpart2(1) As PointDouble '把线段右向平移后的线段
            lpart2(0) = lpart(0)
            lpart2(1) = lpart(1)
            '分成20段,每段长wid/20
            Dim wid As Integer = MapInfo(0)
            '第一点坐标，顺向
            Dim pnt1(62) As Double
            pnt1(0) = lpart1(0).X
            ' Point 0 is the arch base at the start of face 1; only the upper half-circle is
            ' sampled, so pnt1 holds 21 points over 20 steps and no lower half.
            pnt1(1) = Dheigth + ahei
            pnt1(2) = lpart1(0).Y
            Dim angle, lhei As Double
            Dim lp1 As PointDouble
            For jj As Integer = 1 To 19
                angle = Func.ComponentMath.GetLineAngle(lpart1(1), lpart1(0))
                lp1 = Func.ComponentMath.GetExtendPt(lpart1(0), angle, jj / 20 * wid)
                ' Half-chord of a circle of diameter wid centred wid/2 along the line: for wid =
                ' 1000, jj = 4 gives sqrt(500² - 300²) = 400 and jj = 10 gives 500.
                lhei = System.Math.Sqrt(wid / 2 * wid / 2 - System.Math.Abs((jj / 20 - 1 / 2) * wid) * System.Math.Abs((jj / 20 - 1 / 2) * wid))
                pnt1(jj * 3) = lp1.X
                pnt1(jj * 3 + 1) = lhei + Dheigth + ahei

                pnt1(jj * 3 + 2) = lp1.Y


            Next
            ' The last point is the segment's true end at base height, while points 1 to 19 sit at
            ' fractions of wid, so they line up with it only when the segment is wid long.
            pnt1(60) = lpart1(1).X
            pnt1(61) = Dheigth + ahei
            pnt1(62) = lpart1(1).Y


            '第一点坐标
            Dim pnt2(62) As Double
            ' Face 2 is sampled the same way, so equal indices in pnt1 and pnt2 face each other
            ' across the wall.
            pnt2(0) = lpart2(0).X
            pnt2(1) = Dheigth + ahei
            pnt2(2) = lpart2(0).Y
            Dim angle1 As Double
            Dim lp2 As PointDouble
            For jj As Integer = 1 To 19
                angle1 = Func.ComponentMath.GetLineAngle(lpart2(1), lpart2(0))
                lp2 = Func.ComponentMath.GetExtendPt(lpart2(0), angle1, jj / 20 * wid)
                lhei = System.Math.Sqrt(wid / 2 * wid / 2 - System.Math.Abs((jj / 20 - 1 / 2) * wid) * System.Math.Abs((jj / 20 - 1 / 2) * wid))
                pnt2(jj * 3) = lp2.X

                pnt2(jj * 3 + 1) = lhei + Dheigth + ahei

                pnt2(jj * 3 + 2) = lp2.Y
            Next
            pnt2(60) = lpart2(1).X
            pnt2(61) = Dheigth + ahei
            pnt2(62) = lpart2(1).Y
            Dim topz1, topz2 As Double
            '内面
            Dim pnts(11) As Double
            topz1 = 0 : topz2 = 0
            ' Band loop as in ADDElicWall but over the 20 arch steps, with the same floor clamp
            ' and the same skip when either end passes wHeight1.
            For jj As Integer = 0 To 19
                If pnt1(jj * 3 + 1) - floorHeight > 0 Then
                    topz1 = pnt1(jj * 3 + 1)
                Else
                    topz1 = floorHeight
                End If
                If pnt1((jj + 1) * 3 + 1) - floorHeight > 0 Then
                    topz2 = pnt1((jj + 1) * 3 + 1)
                Else
                    topz2 = floorHeight
                End If
                If topz1 > wHeight1 Or topz2 > wHeight1 Then Continue For
                '内面
                ReDim pnts(11)
                ' Four polygons per step: across the wall at +10, across at the outline, then face
                ' 1 and face 2 sides 10 units tall.
                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt1(jj * 3 + 2)

                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt1((jj + 1) * 3 + 2)

                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2 + 10
                pnts(8) = pnt2((jj + 1) * 3 + 2)

                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1 + 10
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                '上面
                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = topz2 + 10
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = topz1 + 10
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt2(jj * 3)
                pnts(1) = topz1 + 10
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = topz2 + 10
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
            Next

            '顶部
            If Dheigth - floorHeight > 0 Then
                ' Below the opening the wall is one solid block along the whole segment, of
                ' thickness wply, from floorHeight up to Dheigth; it is omitted when Dheigth is
                ' not above floorHeight.
                PubModule.Cad3D.AddCube(poly.ps(0).X, poly.ps(0).Y, poly.ps(1).X, poly.ps(1).Y, wply, Dheigth - floorHeight, floorHeight)
            End If
            ' When the arch base is above the storey height, nothing over the opening is drawn and
            ' the method returns here, which also skips both end caps below.
            If (Dheigth + MapInfo(1)) > wHeight1 Then Exit Sub
            For jj As Integer = 0 To 19
                '内面
                ReDim pnts(11)
                ' Unlike the band loop, a step is skipped only when both ends exceed wHeight1; a
                ' step with just one end above still gets its ceiling cap and fills.
                If pnt1(jj * 3 + 1) > wHeight1 And pnt1((jj + 1) * 3 + 1) > wHeight1 Then Continue For
                pnts(0) = pnt1(jj * 3)
                pnts(1) = wHeight1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = wHeight1
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = wHeight1
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = wHeight1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)


                ' Fill heights are clamped to floorHeight before the side polygons rise from them
                ' to wHeight1.
                If pnt1(jj * 3 + 1) - floorHeight > 0 Then
                    topz1 = pnt1(jj * 3 + 1)
                Else
                    topz1 = floorHeight
                End If
                If pnt1((jj + 1) * 3 + 1) - floorHeight > 0 Then
                    topz2 = pnt1((jj + 1) * 3 + 1)
                Else
                    topz2 = floorHeight
                End If
                pnts(0) = pnt1(jj * 3)
                pnts(1) = topz1
                pnts(2) = pnt1(jj * 3 + 2)
                pnts(3) = pnt1((jj + 1) * 3)
                pnts(4) = topz2
                pnts(5) = pnt1((jj + 1) * 3 + 2)
                pnts(6) = pnt1((jj + 1) * 3)
                pnts(7) = wHeight1
                pnts(8) = pnt1((jj + 1) * 3 + 2)
                pnts(9) = pnt1(jj * 3)
                pnts(10) = wHeight1
                pnts(11) = pnt1(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)

                pnts(0) = pnt2(jj * 3)
                pnts(1) = wHeight1
                pnts(2) = pnt2(jj * 3 + 2)
                pnts(3) = pnt2((jj + 1) * 3)
                pnts(4) = wHeight1
                pnts(5) = pnt2((jj + 1) * 3 + 2)
                pnts(6) = pnt2((jj + 1) * 3)
                pnts(7) = topz2
                pnts(8) = pnt2((jj + 1) * 3 + 2)
                pnts(9) = pnt2(jj * 3)
                pnts(10) = topz1
                pnts(11) = pnt2(jj * 3 + 2)
                PubModule.Cad3D.AddPolygon(pnts, -1, False)
            Next


            '起点处面
            If pnt1(1) - floorHeight > 0 Then
                topz1 = pnt1(1)
            Else
                topz1 = floorHeight
            End If
            If pnt2(1) - floorHeight > 0 Then
                topz2 = pnt2(1)
            Else
                topz2 = floorHeight
            End If
            ' End cap at point 0 across the wall, from the clamped base height up to wHeight1.
            pnts(0) = pnt1(0)
            pnts(1) = topz1
            pnts(2) = pnt1(2)

            pnts(3) = pnt1(0)
            pnts(4) = wHeight1
            pnts(5) = pnt1(2)

            pnts(6) = pnt2(0)
            pnts(7) = wHeight1
            pnts(8) = pnt2(2)

            pnts(9) = pnt2(0)
            pnts(10) = topz2
            pnts(11) = pnt2(2)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)

            ' Length - 3 to Length - 1 are indices 60 to 62, point 20 at the segment end; topz1
            ' comes from face 2 and topz2 from face 1 to match this cap's corner order.
            If pnt2(pnt2.Length - 2) - floorHeight > 0 Then
                topz1 = pnt2(pnt2.Length - 2)
            Else
                topz1 = floorHeight
            End If
            If pnt1(pnt1.Length - 2) - floorHeight > 0 Then
                topz2 = pnt1(pnt1.Length - 2)
            Else
                topz2 = floorHeight
            End If
            pnts(0) = pnt2(pnt2.Length - 3)
            pnts(1) = topz1
            pnts(2) = pnt2(pnt2.Length - 1)

            pnts(3) = pnt2(pnt2.Length - 3)
            pnts(4) = wHeight1
            pnts(5) = pnt2(pnt2.Length - 1)

            pnts(6) = pnt1(pnt1.Length - 3)
            pnts(7) = wHeight1
            pnts(8) = pnt1(pnt1.Length - 1)

            pnts(9) = pnt1(pnt1.Length - 3)
            pnts(10) = topz2
            pnts(11) = pnt1(pnt1.Length - 1)
            PubModule.Cad3D.AddPolygon(pnts, -1, False)

        End If
    End Sub


End Class
