Imports Autodesk.Revit.DB
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 墙转梁布置 (WallToColumn), behind its licence check: with the range its window (BeamToColumnForm) gives,
''' the walls near a column (BeamToColumnClass.GetBeams) are made to meet inside it (BeamToBeam), in one transaction,
''' as the command runs them; what can't meet is reported for the result window.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BeamToColumnTests
    ''' <summary>A 500x500 column at the origin on F1; two walls that stop 50 mm short of two faces (by default of two
    ''' opposite faces, parallel but 100 mm apart, so their centre lines can't meet in it).</summary>
    Private Shared Function Model(Optional secondFrom As String = "300,100,0", Optional secondTo As String = "4000,100,0") As Document
        Return Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="200" width="200"/>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="-4000,0,0" to="-300,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from=<%= secondFrom %> to=<%= secondTo %>/></Wall>
            </Model>)
    End Function

    <Test>
    Public Sub WallToColumn_ParallelWallsOffOneLineAreReportedAndLeftAlone()
        Dim doc = Model()
        Dim column = doc.GetElement(New ElementId(11))
        Dim results As New List(Of ComponentFunctionLib.CheckResult)
        Dim range As Double = BeamToColumnForm.m_Range / 304.8   ' the window's default, as the command divides it
        Change(doc, Sub()
                        Dim walls = BeamToColumnClass.GetBeams(doc, column, Nothing, range, "Wall")
                        Assert.That(walls.Count, [Is].EqualTo(1))
                        Assert.That(walls(0).Select(Function(w) w.Id.IntegerValue), [Is].EquivalentTo({5, 6}))
                        BeamToColumnClass.BeamToBeam(doc, walls, column, range, results)
                    End Sub)
        ' each wall reports its partner
        Assert.That(results.Select(Function(r) r.ElemID), [Is].EquivalentTo({"6", "5"}))
        Assert.That(results.Select(Function(r) r.FailReason).Distinct(), [Is].EqualTo({"墙线平行但不在一条直线上"}))
        Assert.That(results(0).FunctionName, [Is].EqualTo("墙在柱内相交"))
        Dim a = DirectCast(doc.GetElement(New ElementId(5)).Location, LocationCurve).Curve
        Assert.That(a.GetEndPoint(1).DistanceTo(New XYZ(-300 * Mm, 0, 0)), [Is].LessThan(0.000001))
    End Sub

    <Test>
    Public Sub WallToColumn_WallsAtRightAnglesAreExtendedToMeetInTheColumn()
        Dim doc = Model("0,300,0", "0,4000,0")
        Dim column = doc.GetElement(New ElementId(11))
        Dim results As New List(Of ComponentFunctionLib.CheckResult)
        Dim range As Double = BeamToColumnForm.m_Range / 304.8
        Change(doc, Sub()
                        Dim walls = BeamToColumnClass.GetBeams(doc, column, Nothing, range, "Wall")
                        BeamToColumnClass.BeamToBeam(doc, walls, column, range, results)
                    End Sub)
        Assert.That(results, [Is].Empty)
        ' both centre lines now end at the column's centre; the second wall keeps its far end
        Dim a = DirectCast(doc.GetElement(New ElementId(5)).Location, LocationCurve).Curve
        Dim b = DirectCast(doc.GetElement(New ElementId(6)).Location, LocationCurve).Curve
        Assert.That(a.GetEndPoint(1).DistanceTo(XYZ.Zero), [Is].LessThan(0.000001))
        Assert.That(b.GetEndPoint(0).DistanceTo(XYZ.Zero), [Is].LessThan(0.000001))
        Assert.That(b.GetEndPoint(1).DistanceTo(New XYZ(0, 4000 * Mm, 0)), [Is].LessThan(0.000001))
    End Sub
End Class
