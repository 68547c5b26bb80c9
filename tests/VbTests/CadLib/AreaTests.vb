Imports CadLib
Imports NUnit.Framework

Namespace CadLibTests

    ''' <summary>
    ''' The area rules the component commands rest on: rooms and slabs formed from the drawn lines, and areas with
    ''' curved edges.
    ''' </summary>
    <TestFixture>
    Public Class AreaTests

        ''' <summary>Two 1000 x 1000 rooms, one above the other: their outline and the wall between them.</summary>
        Private Shared Sub DrawTwoRooms(d As Drawing)
            d.AddLine(1, 0, 0, 1000, 0)
            d.AddLine(2, 1000, 0, 1000, 1000)
            d.AddLine(3, 1000, 1000, 1000, 2000)
            d.AddLine(4, 1000, 2000, 0, 2000)
            d.AddLine(5, 0, 2000, 0, 1000)
            d.AddLine(6, 0, 1000, 0, 0)
            d.AddLine(7, 0, 1000, 1000, 1000)
        End Sub

        ''' <summary>Outer and inner face of a square wall 500 thick.</summary>
        Private Shared Sub DrawWall(d As Drawing)
            Dim fid As Integer = 0
            For Each s As Double() In {New Double() {0, 0, 3000}, New Double() {500, 500, 2500}}
                Dim c() As PointDouble = {New PointDouble(s(0), s(1)), New PointDouble(s(2), s(1)), New PointDouble(s(2), s(2)), New PointDouble(s(0), s(2))}
                For i As Integer = 0 To 3
                    fid += 1
                    d.AddLine(fid, c(i).X, c(i).Y, c((i + 1) Mod 4).X, c((i + 1) Mod 4).Y)
                Next
            Next
        End Sub

        Private Shared Function Areas(blocks() As GraphicsBlock) As Double()
            If blocks Is Nothing Then Return New Double() {}
            Return blocks.Select(Function(b) b.CalcArea()).OrderBy(Function(a) a).ToArray()
        End Function

        <Test>
        Public Sub ThePointPicksTheRoomAroundIt()
            Using d As New Drawing()
                DrawTwoRooms(d)
                Dim room() As GraphicsBlock = Nothing
                d.Cad.GetCloseAreaByPoint({Drawing.Fno}, New Point(400, 600), room)
                Assert.That(Areas(room), [Is].EqualTo({1000000.0}))
                Dim ps() As PointDouble = CType(room(0), PolyLineBlock).ps
                Assert.That({ps.Min(Function(p) p.X), ps.Min(Function(p) p.Y), ps.Max(Function(p) p.X), ps.Max(Function(p) p.Y)}, [Is].EqualTo({0, 0, 1000, 1000}))

                Dim none() As GraphicsBlock = Nothing
                d.Cad.GetCloseAreaByPoint({Drawing.Fno}, New Point(1500, 600), none)
                Assert.That(none, [Is].Null, "outside every room")
            End Using
        End Sub

        <Test>
        Public Sub ThePointPicksTheRoomBehindTheNearestSegmentOfALongerPolyline()
            Using d As New Drawing()
                ' the two rooms, with the top wall and the wall between them drawn as polylines of three points
                ' whose first segments the upward ray from the point misses
                d.AddLine(1, 0, 0, 1000, 0)
                d.AddLine(2, 1000, 0, 1000, 1000)
                d.AddLine(3, 1000, 1000, 1000, 2000)
                d.Cad.AppendObject(Drawing.Fno, New PolyLineBlock With {.ps = {New PointDouble(1000, 2000), New PointDouble(800, 2000), New PointDouble(0, 2000)}}, New GraphyRec With {.fid = 4})
                d.AddLine(5, 0, 2000, 0, 1000)
                d.AddLine(6, 0, 1000, 0, 0)
                d.Cad.AppendObject(Drawing.Fno, New PolyLineBlock With {.ps = {New PointDouble(0, 1000), New PointDouble(200, 1000), New PointDouble(1000, 1000)}}, New GraphyRec With {.fid = 7})
                Dim room() As GraphicsBlock = Nothing
                d.Cad.GetCloseAreaByPoint({Drawing.Fno}, New Point(400, 600), room)
                Assert.That(Areas(room), [Is].EqualTo({1000000.0}))
                Dim ps() As PointDouble = CType(room(0), PolyLineBlock).ps
                Assert.That({ps.Min(Function(p) p.Y), ps.Max(Function(p) p.Y)}, [Is].EqualTo({0, 1000}))
            End Using
        End Sub

        <Test>
        Public Sub AClosedPolylineInTheLayerLeavesTheRoomsFound()
            Using d As New Drawing()
                DrawWall(d)
                ' a column outline drawn as one polyline that ends where it began
                d.Cad.AppendObject(Drawing.Fno, New PolyLineBlock With {.ps = {New PointDouble(4000, 0), New PointDouble(4500, 0), New PointDouble(4500, 500), New PointDouble(4000, 500), New PointDouble(4000, 0)}}, New GraphyRec With {.fid = 9})
                Dim inner() As GraphicsBlock = Nothing
                d.Cad.GetInnerArea({Drawing.Fno}, inner)
                Assert.That(Areas(inner), [Is].EqualTo({4000000.0}))
            End Using
        End Sub

        <Test>
        Public Sub TheInnerAreaIsTheRoomAndTheOuterAreaTheWallsOutline()
            Using d As New Drawing()
                DrawWall(d)
                Dim inner() As GraphicsBlock = Nothing, outer() As GraphicsBlock = Nothing
                d.Cad.GetInnerArea({Drawing.Fno}, inner)
                d.Cad.GetOuterArea({Drawing.Fno}, outer)
                Assert.That(Areas(inner), [Is].EqualTo({4000000.0}))
                Assert.That(Areas(outer), [Is].EqualTo({9000000.0}))
            End Using
        End Sub

        <Test>
        Public Sub AnAreaWithACurvedEdgeKeepsItsShapeInTheLayer()
            Using d As New Drawing()
                ' a 1000 x 1000 square whose left side bulges out as a half circle of radius 500; the parts are
                ' single segments, as the program builds its areas
                Dim area As New UnionBlock
                area.data.Add(New PolyLineBlock With {.ps = {New PointDouble(0, 0), New PointDouble(1000, 0)}})
                area.data.Add(New PolyLineBlock With {.ps = {New PointDouble(1000, 0), New PointDouble(1000, 1000)}})
                area.data.Add(New PolyLineBlock With {.ps = {New PointDouble(1000, 1000), New PointDouble(0, 1000)}})
                area.data.Add(New ArcBlock With {.StartAng = 90, .EndAng = 270, .DblMbr = New MBRDoubleVar With {.XMin = -500, .YMin = 0, .XMax = 500, .YMax = 1000}})
                d.Cad.AppendObject(Drawing.Fno, area, New GraphyRec With {.fid = 1})

                Dim back As UnionBlock = CType(d.Cad.GetObjValue(Drawing.Fno, 1), UnionBlock)
                Assert.That(back.data.Count, [Is].EqualTo(4))
                Assert.That(back.CalcArea(), [Is].EqualTo(1000000 + Math.PI * 500 * 500 / 2).Within(0.01))
                Assert.That(back.IsVisiable(-300.0, 500.0), [Is].True, "inside the bulge")
                Assert.That(back.IsVisiable(-480.0, 100.0), [Is].False, "beside the bulge")
                Assert.That(back.IsVisiable(500.0, 500.0), [Is].True, "inside the square")
                Assert.That(back.IsVisiable(1100.0, 500.0), [Is].False, "right of the square")
            End Using
        End Sub
    End Class

End Namespace
