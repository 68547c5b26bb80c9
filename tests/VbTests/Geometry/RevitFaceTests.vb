Imports Autodesk.Revit.DB
Imports CadLib
Imports CXSolidClass
Imports NUnit.Framework
Imports RevitTranCxSolid

''' <summary>
''' 059 RevitTranCxSolid: the host's curves (in feet) turned into the program's geometry (in millimetres), flat in
''' the plane they lie in and back, as the wall and floor jobs draw a member's face.
''' </summary>
<TestFixture>
Public Class RevitFaceTests

    <Test>
    Public Sub AHostFaceIsDrawnFlatInMillimetresAndComesBackInFeet()
        ' a 10 ft x 5 ft face in the vertical plane x = 2 ft
        Dim p = {New XYZ(2, 1, 0), New XYZ(2, 11, 0), New XYZ(2, 11, 5), New XYZ(2, 1, 5)}
        Dim curves As New List(Of Curve)
        For i As Integer = 0 To 3
            curves.Add(Line.CreateBound(p(i), p((i + 1) Mod 4)))
        Next
        Dim frame As Transform3DTo2D = Transform3DTo2D.CreateTransform3D(curves)
        Dim graphy As GraphicsBlock = frame.Transform3DTo2DGraphy(curves)

        Assert.That(graphy, [Is].InstanceOf(Of UnionBlock)())
        ' (the first corner, the frame's origin, is drawn 0.01 off (0,0), which the drawing takes for no point)
        Assert.That(graphy.CalcArea(), [Is].EqualTo(3048.0 * 1524).Within(0.001).Percent)
        Dim back As CurveLoop = frame.Transform2DTo3DGraphy(CType(graphy, UnionBlock))
        Dim ends As New List(Of XYZ)
        For Each c As Curve In back
            ends.Add(c.GetEndPoint(0))
        Next
        For Each corner As XYZ In p
            Assert.That(ends.Any(Function(q) q.DistanceTo(corner) < 0.01), [Is].True, "corner " & corner.ToString())
        Next
    End Sub

    <Test>
    Public Sub AHostArcBecomesTheSameArcInMillimetres()
        ' a quarter arc of radius 10 ft round (1, 2, 3) ft, from +X to +Y
        Dim c As New XYZ(1, 2, 3)
        Dim rvtArc As Arc = Arc.Create(c + New XYZ(10, 0, 0), c + New XYZ(0, 10, 0), c + New XYZ(10 / Math.Sqrt(2), 10 / Math.Sqrt(2), 0))
        Dim cx As CxArc = TransformCxAndRvt.RvtArcToCxArc(rvtArc)

        Assert.That(cx.Radius, [Is].EqualTo(3048.0).Within(0.001))
        Assert.That(cx.Orig.CalcDistance(New CxXYZ(304.8, 609.6, 914.4)), [Is].LessThan(0.001))
        Assert.That(cx.Starxyz.CalcDistance(New CxXYZ(11 * 304.8, 609.6, 914.4)), [Is].LessThan(0.01))
        Assert.That(cx.Endxyz.CalcDistance(New CxXYZ(304.8, 12 * 304.8, 914.4)), [Is].LessThan(0.01))
        ' and back to the host
        Dim again As Arc = TransformCxAndRvt.CxArcToRvtArc(cx)
        Assert.That(again.Radius, [Is].EqualTo(10.0).Within(0.000001))
        Assert.That(again.Center.DistanceTo(c), [Is].LessThan(0.000001))
    End Sub
End Class
