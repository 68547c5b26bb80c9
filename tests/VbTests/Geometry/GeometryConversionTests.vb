Imports CadLib
Imports CxGeometryLib
Imports CXSolidClass
Imports NUnit.Framework
Imports GeoLayer = GraphicsMathLib.LayerObjectClass

''' <summary>
''' The geometry the take-off and rebar jobs rest on: a face of a member, in 3D (003 CxGeometryLib) or as the host
''' gives it (059 RevitTranCxSolid), drawn flat in millimetres as one closed outline, and the closed areas that the
''' drawing's lines and arcs make (the in-memory search behind both, GraphicsMathLib.CloseClassNew).
''' </summary>
<TestFixture>
Public Class GeometryConversionTests

    Private Shared Function Xyz(x As Double, y As Double, z As Double) As CxXYZ
        Return New CxXYZ(x, y, z)
    End Function

    <Test>
    Public Sub AWallFaceInAVerticalPlaneIsDrawnFlatWithItsArea()
        ' a 3000 x 2000 face standing in the plane y = 500
        Dim pts = {Xyz(1000, 500, 0), Xyz(4000, 500, 0), Xyz(4000, 500, 2000), Xyz(1000, 500, 2000)}
        Dim curves As New List(Of CxCurve)
        For i As Integer = 0 To 3
            curves.Add(New CxLine(pts(i), pts((i + 1) Mod 4)))
        Next
        Dim frame As BaseTransform3DTo2D = BaseTransform3DTo2D.CreateTransform3D(curves)
        Dim graphy As GraphicsBlock = frame.Transform3DTo2DGraphy(curves)

        Assert.That(graphy, [Is].InstanceOf(Of UnionBlock)())
        ' (the frame's origin, the first corner, is drawn 0.01 off (0,0), which the drawing takes for no point)
        Assert.That(graphy.CalcArea(), [Is].EqualTo(3000.0 * 2000).Within(0.001).Percent)
        ' and back: the flat outline's corners are the face's corners
        Dim back As List(Of CxXYZ) = frame.Transform2DTo3DXyz(GraphyPoints(graphy))
        For Each p As CxXYZ In pts
            Assert.That(back.Any(Function(q) q.CalcDistance(p) < 0.5), [Is].True, "corner " & p.X & "," & p.Y & "," & p.Z)
        Next
    End Sub

    <Test>
    Public Sub AFaceWithAnArcEdgeKeepsTheArcsBulge()
        ' a half disc of radius 1000 in the plane z = 300: the chord along X, the arc bulging to +Y
        Dim chord As New CxLine(Xyz(-1000, 0, 300), Xyz(1000, 0, 300))
        Dim arc As New CxArc(Xyz(1000, 0, 300), Xyz(-1000, 0, 300), Xyz(0, 1000, 300))
        Dim curves As New List(Of CxCurve) From {chord, arc}
        Dim graphy As GraphicsBlock = BaseTransform3DTo2D.CreateTransform3D(curves).Transform3DTo2DGraphy(curves)

        Assert.That(graphy, [Is].Not.Null)
        Assert.That(graphy.CalcArea(), [Is].EqualTo(Math.PI * 1000 * 1000 / 2).Within(Math.PI * 1000 * 1000 / 2 * 0.001))
    End Sub

    <Test>
    Public Sub AFaceBoundedByOneCircleGivesNoFlatFrameAndNoError()
        ' a disc's only edge is closed: its ends give no axis, so there is no frame to draw it in
        Dim circle As New CxArc(1000, 0, 360, New CxPlane(Xyz(0, 0, 300), CxXYZ.BasisZ))
        Dim disc As CxPlanarFace = CxPlanarFace.Create(New List(Of CxCurve) From {circle}, Nothing, CxXYZ.BasisZ)
        Assert.That(disc, [Is].Not.Null)
        Assert.That(BaseTransform3DTo2D.TransformCurve3DTo2DGraphy(disc), [Is].Null)
        Assert.That(BaseTransform3DTo2D.TransformCurve3DTo2DGraphy(disc.LoopList), [Is].Null)
    End Sub

    <Test>
    Public Sub CurvesOfAnOutlineMakeOneAreaInPlan()
        ' a 4000 x 3000 plan outline whose top edge is an arc rising 1000 above the corners
        Dim col As New Collection
        col.Add(New CxLine(Xyz(0, 0, 0), Xyz(4000, 0, 0)))
        col.Add(New CxLine(Xyz(4000, 0, 0), Xyz(4000, 3000, 0)))
        col.Add(New CxArc(Xyz(4000, 3000, 0), Xyz(0, 3000, 0), Xyz(2000, 4000, 0)))
        col.Add(New CxLine(Xyz(0, 3000, 0), Xyz(0, 0, 0)))
        Dim obj As GraphicsBlock = Nothing

        Assert.That(Cx2DGeometry.GetGraphyByObjCol(col, obj), [Is].True)
        ' radius 2500 (centre at y = 1500), the segment above the chord: r²·θ/2 − chord·(r − rise)/2
        Dim r As Double = 2500, theta As Double = 2 * Math.Asin(2000 / r)
        Dim segment As Double = r * r * theta / 2 - 4000 * (r - 1000) / 2
        Assert.That(obj.CalcArea(), [Is].EqualTo(4000.0 * 3000 + segment).Within(12000.0 * 0.001))
    End Sub

    <Test>
    Public Sub OnlyAClosedShapeCountsAsClosedAndContinuous()
        Dim square = GeoLayer.ConstructGraphy(New GraphicsBlock() {
            GeoLayer.ConstructGraphy(New PointDouble(100, 100), New PointDouble(1100, 100)),
            GeoLayer.ConstructGraphy(New PointDouble(1100, 100), New PointDouble(1100, 1100)),
            GeoLayer.ConstructGraphy(New PointDouble(1100, 1100), New PointDouble(100, 1100)),
            GeoLayer.ConstructGraphy(New PointDouble(100, 1100), New PointDouble(100, 100))})
        Dim threeSides = GeoLayer.ConstructGraphy(New GraphicsBlock() {
            GeoLayer.ConstructGraphy(New PointDouble(100, 100), New PointDouble(1100, 100)),
            GeoLayer.ConstructGraphy(New PointDouble(1100, 100), New PointDouble(1100, 1100)),
            GeoLayer.ConstructGraphy(New PointDouble(1100, 1100), New PointDouble(100, 1100))})

        Assert.That(Cx2DGeometry.BoolGraphClosedAndContinuous(square), [Is].True)
        Assert.That(Cx2DGeometry.BoolGraphClosedAndContinuous(threeSides), [Is].False)
    End Sub

    <Test>
    Public Sub WallLinesThatCrossAreCutIntoRooms()
        ' centre lines of a 6000 x 4000 plan with a dividing wall at x = 2000; the outer walls run 500 past the
        ' corners and a stub wall ends free in the larger room
        Dim data As New GraphicsMathLib.GraphicsBlockDataClass
        data.DrawLine(New PointDouble(-500, 0), New PointDouble(6500, 0), 10, 200)
        data.DrawLine(New PointDouble(-500, 4000), New PointDouble(6500, 4000), 10, 200)
        data.DrawLine(New PointDouble(0, -500), New PointDouble(0, 4500), 10, 200)
        data.DrawLine(New PointDouble(6000, -500), New PointDouble(6000, 4500), 10, 200)
        data.DrawLine(New PointDouble(2000, 0), New PointDouble(2000, 4000), 20, 100)
        data.DrawLine(New PointDouble(4000, 0), New PointDouble(4000, 1500), 30, 100)
        data.DrawLine(New PointDouble(2000, 0), New PointDouble(2000, 4000), 20, 100)
        data.DelSameObj()
        Dim search As New GraphicsMathLib.CloseClassNew
        search.SetData(data.Tkeylist, data.BlockInfoDic)

        Dim rooms() As Collection = Nothing
        search.GetAllClose(rooms)
        Assert.That(rooms, [Is].Not.Null)
        Dim areas = rooms.Select(Function(c) UnionArea(search, c)).OrderBy(Function(a) a).ToArray()
        Assert.That(areas, [Is].EqualTo({2000.0 * 4000, 4000.0 * 4000}).Within(1.0))

        Dim outline() As Collection = Nothing, reversed() As Collection = Nothing
        search.GetMaxCloseArea(outline, reversed)
        Assert.That(outline.Length, [Is].EqualTo(1))
        Assert.That(UnionArea(search, outline(0)), [Is].EqualTo(6000.0 * 4000).Within(1.0))
        ' the rooms' outline moved in by half of each wall's width: 100 off the outer walls, 50 off the divider
        Dim inside As Collection = Nothing
        Dim small As Collection = rooms.First(Function(c) Math.Abs(UnionArea(search, c) - 2000.0 * 4000) < 1)
        search.TransformIntOutClose(small, Nothing, inside, True, 0)
        Assert.That(UnionArea(search, inside), [Is].EqualTo((2000.0 - 150) * (4000 - 200)).Within(1.0))
    End Sub

    <Test>
    Public Sub AnOutlineIsWidenedAllRound()
        ' 058 and 027 widen a member's outline by a cover or a thickness
        Dim outline = GeoLayer.ConstructGraphy(New PointDouble() {New PointDouble(0, 0), New PointDouble(10000, 0),
                                                                  New PointDouble(10000, 6000), New PointDouble(0, 6000), New PointDouble(0, 0)})
        Dim wider As GraphicsBlock = Nothing
        GeoLayer.GetExtenGraphy(outline, 100, wider, False)
        Assert.That(wider.CalcArea(), [Is].EqualTo(10200.0 * 6200).Within(1.0))
        GeoLayer.GetExtenGraphy(outline, 100, wider, True)
        Assert.That(wider.CalcArea(), [Is].EqualTo(9800.0 * 5800).Within(1.0))
    End Sub

    Private Shared Function UnionArea(search As GraphicsMathLib.CloseClassNew, c As Collection) As Double
        Dim u As UnionBlock = Nothing
        search.UnionPsToUnion(c, u)
        Return u.CalcArea()
    End Function

    Private Shared Function GraphyPoints(g As GraphicsBlock) As PointDouble()
        Dim ps As New List(Of PointDouble)
        For Each item As GraphicsBlock In CType(g, UnionBlock).data
            Dim a, b As PointDouble
            item.GetBegEndPoint(a, b)
            ps.Add(a) : ps.Add(b)
        Next
        Return ps.ToArray()
    End Function
End Class
