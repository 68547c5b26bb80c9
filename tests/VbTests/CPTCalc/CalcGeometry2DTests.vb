Imports CadLib
Imports CPTCalc
Imports NUnit.Framework

''' <summary>
''' 058 CPTCalc: the plan helpers of CalcGeometry2D that the quantity jobs run on an element's outlines (the top and
''' bottom search, the test whether an outline lies on a line's path).
''' </summary>
<TestFixture>
Public Class CalcGeometry2DTests
    <Test>
    Public Sub AnEmptyListOfLoopsGivesTheDefaultBoundary()
        Dim boundary As CalcGeometry2D.BoundaryGraphyHeight = Nothing
        Assert.DoesNotThrow(Sub() boundary = CalcGeometry2D.RetriveBoundaryGraphyAndZValue(New Collection),
                            "no loop produced a graphic")
        Assert.That(boundary.topestGraphy, [Is].Null)
        Assert.That(boundary.lowestGraphy, [Is].Null)
        Assert.That(boundary.count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ThePathTestLeavesTheTestedOutlineAsItWas()
        Dim outline As New PolyLineBlock
        outline.ps = {New PointDouble(0, 0), New PointDouble(1000, 0), New PointDouble(1000, 1000)}
        Dim path As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New PointDouble(100, 30), New PointDouble(900, 30))

        ' The first two corners lie 30 off the path, within half of the 100 thickness, so the edge counts as on it.
        Assert.That(CBool(CalcGeometry2D.IsOnObjPath(outline, path, 100)), [Is].True)
        Assert.That(outline.ps, [Is].EqualTo({New PointDouble(0, 0), New PointDouble(1000, 0), New PointDouble(1000, 1000)}),
                    "the corners of the tested outline were moved onto the path")
    End Sub

    <Test>
    Public Sub APointAboveALineRunningInPlusXLiesToItsLeft()
        ' SingleCalcComparison's side test of a plan point against a line's direction.
        Dim side As String = New SingleCalcComparison().JudgePtOrientation(New PointDouble(0, 0), New PointDouble(1000, 0), New PointDouble(500, 300))
        Assert.That(side, [Is].EqualTo("左边"))
    End Sub
End Class
