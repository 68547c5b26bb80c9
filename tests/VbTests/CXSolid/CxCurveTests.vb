Imports CXSolidClass
Imports NUnit.Framework

Namespace CXSolidTests

    ''' <summary>
    ''' The curve rules of 051's own classes that the rebar and take-off jobs rest on: where lines and arcs meet,
    ''' how a bar is lengthened, and how the edges of a round face are read.
    ''' </summary>
    <TestFixture>
    Public Class CxCurveTests

        Private Shared Function P(x As Double, y As Double, Optional z As Double = 0) As CxXYZ
            Return New CxXYZ(x, y, z)
        End Function

        Private Shared Sub AssertAt(pt As CxXYZ, x As Double, y As Double, z As Double)
            Assert.That({pt.X, pt.Y, pt.Z}, [Is].EqualTo({x, y, z}).Within(0.001))
        End Sub

        <Test>
        Public Sub LinesMeetOnlyWithinTheEndsThatAreBound()
            Dim a As New CxLine(P(0, 0), P(1000, 0))
            Dim crossing As New CxLine(P(400, -500), P(400, 500))
            Dim pts = a.Intersect(crossing)
            Assert.That(pts.Count, [Is].EqualTo(1))
            AssertAt(pts(0), 400, 0, 0)

            ' This line would reach a only if it went on past its end at y = -100.
            Dim short1 As New CxLine(P(700, -500), P(700, -100))
            Assert.That(a.Intersect(short1), [Is].Empty)
            Dim unbound = a.Intersect(short1, True, False)
            Assert.That(unbound.Count, [Is].EqualTo(1))
            AssertAt(unbound(0), 700, 0, 0)

            ' Parallel lines and lines in different planes never meet.
            Assert.That(a.Intersect(New CxLine(P(0, 100), P(1000, 100)), False, False), [Is].Empty)
            Assert.That(a.Intersect(New CxLine(P(400, -500, 50), P(400, 500, 50)), False, False), [Is].Empty)
        End Sub

        <Test>
        Public Sub ALineCrossesAnArcOfItsPlaneWhereTheArcRuns()
            Dim pl As New CxPlane(P(0, 0), CxXYZ.BasisZ)
            ' The upper half of a circle of radius 500 round the origin.
            Dim arc As New CxArc(500, 0, 180, pl)
            Dim through As New CxLine(P(-1000, 300), P(1000, 300))
            Dim pts = through.Intersect(arc).OrderBy(Function(q) q.X).ToList()
            Assert.That(pts.Count, [Is].EqualTo(2))
            AssertAt(pts(0), -400, 300, 0)
            AssertAt(pts(1), 400, 300, 0)
            ' Below the centre the line only meets the half that the arc leaves out.
            Assert.That(New CxLine(P(-1000, -300), P(1000, -300)).Intersect(arc), [Is].Empty)
        End Sub

        <Test>
        Public Sub ALineThroughAnArcsPlaneMeetsItsWholeCircleWhenTheArcIsUnbound()
            Dim arc As New CxArc(500, 0, 180, New CxPlane(P(0, 0), CxXYZ.BasisZ))
            ' The upright line passes the circle at (0, -500), in the half that the arc leaves out.
            Dim upright As New CxLine(P(0, -500, -100), P(0, -500, 100))
            Assert.That(upright.Intersect(arc), [Is].Empty)
            Dim pts = upright.Intersect(arc, True, False)
            Assert.That(pts.Count, [Is].EqualTo(1))
            AssertAt(pts(0), 0, -500, 0)
        End Sub

        <Test>
        Public Sub ExtendingABarLengthensEachEndAlongIt()
            Dim bar As New CxLine(P(0, 0), P(1000, 0))
            Dim longer = bar.ExtendCurve(100, 200)
            AssertAt(longer.Starxyz, -100, 0, 0)
            AssertAt(longer.Endxyz, 1200, 0, 0)
            Assert.That(longer.CalcDistance(), [Is].EqualTo(1300).Within(0.001))
            AssertAt(longer.Evaluate(0.25), 225, 0, 0)
            ' Moving keeps length and direction.
            Dim moved = bar.Move(P(0, 0), P(0, 50))
            AssertAt(moved.Starxyz, 0, 50, 0)
            AssertAt(moved.Endxyz, 1000, 50, 0)
        End Sub

        <Test>
        Public Sub TheEdgesOfARoundFaceGiveItsTwoArcs()
            ' A cone's edges as a model hands them over: each circle in two halves, and the seam line.
            Dim low As New CxPlane(P(0, 0, 0), CxXYZ.BasisZ)
            Dim high As New CxPlane(P(0, 0, 1000), CxXYZ.BasisZ)
            Dim edges As New List(Of CxCurve) From {
                New CxArc(600, 0, 180, low), New CxLine(P(-600, 0, 0), P(-300, 0, 1000)),
                New CxArc(300, 180, 360, high), New CxArc(600, 180, 360, low), New CxArc(300, 0, 180, high)}
            Dim arc1 As CxArc = Nothing, arc2 As CxArc = Nothing
            Assert.That(CxConicalFace.GetUpArcAndDownArc(edges, arc1, arc2), [Is].True)
            Assert.That({arc1.Radius, arc1.StarAngle, arc1.EndAngle, arc1.Orig.Z}, [Is].EqualTo({600, 0, 360, 0}))
            Assert.That({arc2.Radius, arc2.StarAngle, arc2.EndAngle, arc2.Orig.Z}, [Is].EqualTo({300, 0, 360, 1000}))
            ' Arcs of one circle only are no cone.
            Assert.That(CxConicalFace.GetUpArcAndDownArc(edges.Take(1).ToList(), arc1, arc2), [Is].False)
        End Sub
    End Class
End Namespace
