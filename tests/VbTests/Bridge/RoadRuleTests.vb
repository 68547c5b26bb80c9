Imports System.Threading
Imports BridgeModelChange
Imports NUnit.Framework

''' <summary>
''' The rules the route and section tables rest on: stations (K1+234.5) and their millimetres, the number checks of the
''' tables' cells, the checks of a substructure row's cells, and the plane geometry of the route elements.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class RoadRuleTests

    ''' <summary>A station is kilometres and metres; its millimetres are counted from the route's start station.</summary>
    <Test>
    Public Sub Stations_AreMillimetresFromTheRouteStartAndBack()
        Dim start = RoadCommonClass.StartStation
        Try
            RoadCommonClass.StartStation = 0
            Assert.That(RoadCommonClass.ConvertPileMarkerToMeters("K1+234.5"), [Is].EqualTo(1234500).Within(0.000001))
            Assert.That(RoadCommonClass.LC2String(1234500), [Is].EqualTo("K1+234.500"))
            Assert.That(RoadCommonClass.LC2String(5200), [Is].EqualTo("K0+005.200"))
            RoadCommonClass.StartStation = 1000
            Assert.That(RoadCommonClass.ConvertPileMarkerToMeters("K1+234.5"), [Is].EqualTo(234500).Within(0.000001))
        Finally
            RoadCommonClass.StartStation = start
        End Try
        Assert.That(RoadCommonClass.MatchStation("K12+345.678"), [Is].True)
        Assert.That(RoadCommonClass.MatchStation("12+345"), [Is].False)
        Assert.That(RoadCommonClass.MatchStation("K+100"), [Is].False)
    End Sub

    ''' <summary>A table cell's number: what it refuses, with the message the user sees.</summary>
    <Test>
    Public Sub NumberCells_RefuseSignsLeadingZerosNegativesAndTooManyDigits()
        Using boxes As New MessageBoxWatcher()
            Assert.That(RoadCommonClass.FloatNumberMatch("12.5"), [Is].True)
            Assert.That(RoadCommonClass.FloatNumberMatch("0", zero:=True), [Is].True)
            Assert.That(boxes.Texts, [Is].Empty)
            Assert.That(RoadCommonClass.FloatNumberMatch("+5"), [Is].False)
            Assert.That(RoadCommonClass.FloatNumberMatch("05"), [Is].False)
            Assert.That(RoadCommonClass.FloatNumberMatch("0"), [Is].False)
            Assert.That(RoadCommonClass.FloatNumberMatch("-3", minus:=False), [Is].False)
            Assert.That(RoadCommonClass.FloatNumberMatch("1234", 3), [Is].False)
            Assert.That(boxes.Texts, [Is].EqualTo({"输入的数据不是数值，设置为默认值", "请输入大于0的数值，设置为默认值",
                                                   "请输入大于0的数值，设置为默认值", "输入的数据不是数值，设置为默认值",
                                                   "请输入-999～999范围的数值，设置为默认值"}))
        End Using
    End Sub

    ''' <summary>A substructure row edited in the grid: a station needs three decimals, coordinates a number (kept to
    ''' three decimals); what is refused is told and the old value stays.</summary>
    <Test>
    Public Sub SubstructureRow_KeepsItsValueWhenTheEditIsRefused()
        Dim row As New PipeCapClass("典型桩", "K0+050.000", "1", "2", "3", "0", "")
        Using boxes As New MessageBoxWatcher()
            row.PipeName = "K1+234.567"
            row.Xcoord = "12.34560"
            Assert.That(boxes.Texts, [Is].Empty)
            row.PipeName = "K1+234.5"
            row.Ycoord = "abc"
            Assert.That(boxes.Texts, [Is].EqualTo({"请输入格式为 Kxx+xxx.xx的桩号", "请输入数字"}))
        End Using
        Assert.That(row.PipeName, [Is].EqualTo("K1+234.567"))
        Assert.That(row.Xcoord, [Is].EqualTo("12.346"))
        Assert.That(row.Ycoord, [Is].EqualTo("2"))
    End Sub

    ''' <summary>
    ''' Route elements from a start point and heading: a circular curve of radius R turning left over a quarter circle
    ''' ends at (R, -R) heading -90° (a left turn runs clockwise in the table's axes, which the route families mirror by
    ''' exchanging X and Y); a transition from straight to radius R over L turns by L / 2R.
    ''' </summary>
    <Test>
    Public Sub RouteElements_CircularCurveAndTransitionTurnAsTheirRadiiSay()
        Dim r As Double = 100000
        Dim arc As New SimpsonRoadCurve(Vector2.Zero, 0, r, Math.PI * r / 2, RoadTurn.Left)
        Assert.That(arc.EndPoint.X, [Is].EqualTo(r).Within(0.1))
        Assert.That(arc.EndPoint.Y, [Is].EqualTo(-r).Within(0.1))
        Assert.That(arc.EndRadian, [Is].EqualTo(-Math.PI / 2).Within(0.0000001))
        Dim spiral As New SimpsonRoadCurve(Vector2.Zero, 0, -1, 200000, 100000, RoadTurn.Right)
        Assert.That(spiral.Type, [Is].EqualTo(RoadType.Clothoid))
        Assert.That(spiral.EndRadian, [Is].EqualTo(0.25).Within(0.0000001))
        Assert.That(spiral.GetRadian(50000), [Is].EqualTo(0.0625).Within(0.0000001))
    End Sub
End Class
