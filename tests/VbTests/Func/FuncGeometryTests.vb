Imports CadLib
Imports NUnit.Framework

''' <summary>
''' The geometry rules of 078 Func that the drawing and quantity jobs rest on: where a line meets an arc, what
''' kind of outline a component has, and the dimensioned sketch a component dialog draws.
''' </summary>
<TestFixture>
Public Class FuncGeometryTests
    Private Shared Function Pt(x As Double, y As Double) As PointDouble
        Return New PointDouble(x, y)
    End Function

    Private Shared Function Outline(ParamArray xy() As Double) As GraphicsBlock
        Dim ps As New List(Of PointDouble)
        For i As Integer = 0 To xy.Length - 1 Step 2
            ps.Add(Pt(xy(i), xy(i + 1)))
        Next
        ps.Add(ps(0))
        Return Func.LayerObjectClass.ConstructGraphy(ps.ToArray())
    End Function

    <Test>
    Public Sub LineMeetsArcAtTwoPointsOneWhenTouchingNoneWhenMissing()
        Dim ps() As PointDouble = Nothing
        ' the line y = 300 through the circle of radius 500 about (1000, 0): x = 1000 -+ 400, in the order met from pt1
        Func.ComponentMath.GetArcLineIntersectPt(Pt(0, 300), Pt(100, 300), Pt(1000, 0), 500, 0, 360, ps)
        Assert.That(ps.Length, [Is].EqualTo(2))
        Assert.That(ps(0).X, [Is].EqualTo(600).Within(0.001))
        Assert.That(ps(1).X, [Is].EqualTo(1400).Within(0.001))
        Assert.That(ps(0).Y, [Is].EqualTo(300).Within(0.001))
        ' the points lie beyond the segment's ends: the callers keep what lies on their arc and segment
        Func.ComponentMath.GetArcLineIntersectPt(Pt(100, 300), Pt(0, 300), Pt(1000, 0), 500, 0, 360, ps)
        Assert.That(ps(0).X, [Is].EqualTo(1400).Within(0.001))

        Func.ComponentMath.GetArcLineIntersectPt(Pt(0, 500), Pt(10, 500), Pt(1000, 0), 500, 0, 360, ps)
        Assert.That(ps.Length, [Is].EqualTo(1))
        Assert.That(ps(0).X, [Is].EqualTo(1000).Within(0.001))

        Func.ComponentMath.GetArcLineIntersectPt(Pt(0, 501), Pt(10, 501), Pt(1000, 0), 500, 0, 360, ps)
        Assert.That(ps, [Is].Null)
        Func.ComponentMath.GetArcLineIntersectPt(Pt(5, 5), Pt(5, 5), Pt(0, 0), 500, 0, 360, ps)
        Assert.That(ps, [Is].Null)
    End Sub

    <Test>
    Public Sub LineThroughArcCountsOnlyWhereItCrossesTheArc()
        ' LayerObjectClass.LineArcArea: from the centre of the upper half circle (0 to 180 degrees) only the segment
        ' going up reaches the arc
        Dim arc = CType(Func.LayerObjectClass.ConstructGraphy(Pt(5000, 5000), 1000, 0, 180), ArcBlock)
        Dim up = CType(Func.LayerObjectClass.ConstructGraphy(Pt(5000, 5000), Pt(5000, 7000)), PolyLineBlock)
        Dim down = CType(Func.LayerObjectClass.ConstructGraphy(Pt(5000, 5000), Pt(5000, 3000)), PolyLineBlock)
        Assert.That(Func.LayerObjectClass.LineArcArea(up, arc), [Is].True)
        Assert.That(Func.LayerObjectClass.LineArcArea(down, arc), [Is].False)
    End Sub

    <Test>
    Public Sub ArcsMeetWhereTheArcPastThreeSixtyCrossesBeforeThreeSixty()
        ' arc 1 runs from 300 to 420 degrees about (0, 0); the circle about (0, 1500) through its points at 350 and
        ' 190 degrees meets it at 350, which lies on arc 1 and, at about 300.5 degrees, on arc 2 (280 to 320)
        Dim at350 As PointDouble = Func.ComponentMath.GetExtendPt(Pt(0, 0), 350, 1000)
        Dim r2 As Double = Func.ComponentMath.CalcDistance(Pt(0, 1500), at350)
        Dim met As PointDouble = Func.ComponentMath.GetArcArcPt(Pt(0, 0), 1000, 300, 420, Pt(0, 1500), r2, 280, 320)
        Assert.That(met.X, [Is].EqualTo(at350.X).Within(1))
        Assert.That(met.Y, [Is].EqualTo(at350.Y).Within(1))
    End Sub

    <Test>
    Public Sub AnArcMeetsALineOrAnotherArcWhereTheyCross()
        ' LayerObjectClass.GetTowGraphyPt: the circle of radius 500 about (1000, 1000) meets the line x = 1300, and the
        ' circle of radius 500 about (1600, 1000), at (1300, 1000 -+ 400)
        Dim arc = Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1000), 500, 0, 180)
        Dim line = Func.LayerObjectClass.ConstructGraphy(Pt(1300, 0), Pt(1300, 2000))
        Dim arc2 = Func.LayerObjectClass.ConstructGraphy(Pt(1600, 1000), 500, 90, 270)
        For Each met As PointDouble In {Func.LayerObjectClass.GetTowGraphyPt(arc, line), Func.LayerObjectClass.GetTowGraphyPt(arc, arc2)}
            Assert.That(met.X, [Is].EqualTo(1300).Within(0.01))
            Assert.That(Math.Abs(met.Y - 1000), [Is].EqualTo(400).Within(0.01))
        Next
    End Sub

    <Test>
    Public Sub ArcsOnFarApartCentresShareNoPart()
        ' LayerObjectClass.GetCrossPartObj: arcs of one radius over the same angles, one about (1000, 1000) and one
        ' about (5000, 1000), don't touch; the same arcs on one centre overlap
        Dim arc = Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1000), 500, 0, 90)
        Dim far = Func.LayerObjectClass.ConstructGraphy(Pt(5000, 1000), 500, 30, 120)
        Dim near = Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1000), 500, 30, 120)
        Assert.That(Func.LayerObjectClass.GetCrossPartObj(arc, far), [Is].Null)
        Assert.That(Func.LayerObjectClass.GetCrossPartObj(arc, near), [Is].Not.Null)
    End Sub

    <Test>
    Public Sub UnionProbePointLiesInsideTheOutline()
        ' LayerObjectClass.GetUnionIntPt: a 100 by 100 square of four segments, each starting where the last ends
        Dim sq = Func.LayerObjectClass.ConstructGraphy(New GraphicsBlock() {
            Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1000), Pt(1100, 1000)), Func.LayerObjectClass.ConstructGraphy(Pt(1100, 1000), Pt(1100, 1100)),
            Func.LayerObjectClass.ConstructGraphy(Pt(1100, 1100), Pt(1000, 1100)), Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1100), Pt(1000, 1000))})
        Dim probe As PointDouble = Func.LayerObjectClass.GetUnionIntPt(CType(sq, UnionBlock))
        Assert.That(probe.X, [Is].InRange(1000.0, 1100.0))
        Assert.That(probe.Y, [Is].InRange(1000.0, 1100.0))
    End Sub

    <Test>
    Public Sub ANewArcCutsAStoredChordAtBothCrossings()
        ' GirderBreakClass.DrawArc: the upper half circle of radius 500 about (1000, 2000) meets the stored line y = 2300
        ' at x = 1000 -+ 400, so the line falls into three pieces and so does the arc
        Using d As New CadLibTests.Drawing()
            d.AddLine(1, 0, 2300, 2000, 2300)
            Dim gb As New Func.GirderBreakClass With {.fno = CadLibTests.Drawing.Fno, .CadObj = d.Cad}
            gb.DrawArc(Pt(1000, 2000), 500, 0, 180, 0)
            Dim fids() As Integer = Nothing
            d.Cad.GetLayerObj(CadLibTests.Drawing.Fno, -10000, -10000, 10000, 10000, fids, True)
            Dim shapes = fids.Select(Function(f) d.Cad.GetObjValue(CadLibTests.Drawing.Fno, f)).ToList()
            Assert.That(shapes.OfType(Of PolyLineBlock)().Count(), [Is].EqualTo(3))
            Assert.That(shapes.OfType(Of ArcBlock)().Count(), [Is].EqualTo(3))
        End Using
    End Sub

    <Test>
    Public Sub SectionShapesAreNamedByTheirCorners()
        Dim kind = Function(g As GraphicsBlock) Func.SameGraphyClass.GetJMType(g)
        Assert.That(kind(Outline(0, 0, 600, 0, 600, 400, 0, 400)), [Is].EqualTo("矩形"))
        Assert.That(kind(Outline(0, 0, 500, 0, 500, 200, 200, 200, 200, 700, 0, 700)), [Is].EqualTo("L形"))
        Assert.That(kind(Outline(0, 0, 200, 0, 200, 500, 700, 500, 700, 700, -500, 700, -500, 500, 0, 500)), [Is].EqualTo("T形"))
        Assert.That(kind(Outline(200, 0, 400, 0, 400, 200, 600, 200, 600, 400, 400, 400, 400, 600, 200, 600, 200, 400, 0, 400, 0, 200, 200, 200)), [Is].EqualTo("十字形"))
        Assert.That(kind(Func.LayerObjectClass.ConstructGraphy(Pt(1000, 1000), 300, 0, 360)), [Is].EqualTo("圆形"))
        Assert.That(kind(Outline(0, 0, 600, 0, 300, 500)), [Is].EqualTo("异形"))
    End Sub

    <Test>
    Public Sub SlabSketchDrawsItsDimensionBoxes()
        Using panel As New Panel With {.Width = 400, .Height = 300}
            Dim sketch As New Func.FuncGraphyClass()
            Dim bmp As Bitmap = Nothing
            Dim texts As New Collection
            Dim index As New Collection
            Dim sizes = {100, 200, 300, 400, 500, 600, 700, 800}
            ' 97: an air-conditioner slab (KongTiaoBan), eight sizes each in a box beside its dimension line
            sketch.Drawgraphy(97, panel, bmp, sizes, 0, texts, index)
            Assert.That(bmp, [Is].Not.Null)
            Assert.That(panel.Controls.Count, [Is].EqualTo(8))
            Dim shown = panel.Controls.OfType(Of TextBox)().Select(Function(t) CInt(t.Text)).OrderBy(Function(v) v).ToArray()
            Assert.That(shown, [Is].EqualTo(sizes))
            For Each box As Control In panel.Controls
                Assert.That(box.Left, [Is].InRange(-60, panel.Width), box.Text)
                Assert.That(box.Top, [Is].InRange(-60, panel.Height), box.Text)
            Next
            ' the sketch itself: lines drawn on the black bitmap
            Dim drawn As Integer = 0
            For x As Integer = 0 To bmp.Width - 1 Step 2
                For y As Integer = 0 To bmp.Height - 1 Step 2
                    If bmp.GetPixel(x, y).ToArgb() <> Color.Black.ToArgb() AndAlso bmp.GetPixel(x, y).A <> 0 Then drawn += 1
                Next
            Next
            Assert.That(drawn, [Is].GreaterThan(50))
        End Using
    End Sub

    <Test>
    Public Sub ThreeFlightStairSketchGivesEverySizeItsOwnBox()
        Using panel As New Panel With {.Width = 600, .Height = 400}
            Dim sketch As New Func.FuncGraphyClass()
            Dim bmp As Bitmap = Nothing
            Dim sizes(32) As Integer
            For i As Integer = 0 To 32
                sizes(i) = 100 + i
            Next
            ' 109: the three-flight stair without walls; the dialog reads the values back by box name "1" to "33"
            sketch.Drawgraphy(109, panel, bmp, sizes, 0, New Collection, New Collection)
            Assert.That(panel.Controls.Count, [Is].EqualTo(33))
            For n As Integer = 1 To 33
                Assert.That(panel.Controls(CStr(n)), [Is].Not.Null, "box " & n)
                Assert.That(panel.Controls(CStr(n)).Text, [Is].EqualTo(CStr(sizes(n - 1))), "box " & n)
            Next
        End Using
    End Sub

    <Test>
    Public Sub ArcCrossingTwoSidesOfAnAreaIsCutOnce()
        ' OverlayClass.FGLineObj1Graphy (walls and decorations under beams): the quarter arc of radius 1000 about
        ' (5000, 5000) enters the area x >= 5300, y >= 5600 through its bottom side at 36.87 degrees and leaves it
        ' through its left side at 72.54 degrees; the parts outside, 0 to 36.87 and 72.54 to 90 degrees, come back
        ' once each
        Dim arc As GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(Pt(5000, 5000), 1000, 0, 90)
        Dim inside() As GraphicsBlock = Nothing
        Dim outside() As GraphicsBlock = Nothing
        Func.OverlayClass.FGLineObj1Graphy(Nothing, arc, Outline(5300, 5600, 7000, 5600, 7000, 7000, 5300, 7000), inside, outside)
        Assert.That(outside.Length, [Is].EqualTo(2))
        Dim sweep As Double = 0
        For Each piece As ArcBlock In outside
            sweep += piece.EndAng - piece.StartAng
        Next
        Assert.That(sweep, [Is].EqualTo(36.87 + 90 - 72.54).Within(0.1))
    End Sub
End Class
