Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitLibIxreVik

''' <summary>
''' 030 RevitVersionClass over the version layers 018 Version2014 and 005 Version2016: the layer of the running
''' Revit makes the call in that version's form.
''' </summary>
<TestFixture>
Public Class VersionLayerTests
    Private Shared Function Model() As XElement
        Return <Model version="2019">
                   <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="9144"/>
                   <Family id="4" name="矩形柱" category="OST_StructuralColumns">
                       <Symbol id="5" name="400x400"/><Symbol id="6" name="500x500"/>
                   </Family>
                   <WallType id="7" name="240" width="240"/>
                   <Wall id="8" type="7" baseLevel="2" topLevel="3" from="0,0,0" to="6000,0,0"/>
                   <WallFoundationType id="9" name="条基" width="600" thickness="300"/>
                   <WallFoundation id="10" type="9" wall="8"/>
               </Model>
    End Function

    <Test>
    Public Sub NewGridReachesPastTheLevelsFrom2016On()
        For Each version In {("2014", 0.0, 30.0), ("2019", -15.0, 45.0)}
            Dim doc As Document = Open(Model(), version.Item1)
            Dim grid As Grid = Nothing
            Change(doc, Sub() grid = RevitVersionClass.NewGrid(doc, Line.CreateBound(XYZ.Zero, New XYZ(20, 0, 0))))
            Dim box As BoundingBoxXYZ = grid.BoundingBox(Nothing)
            Assert.That({box.Min.Z, box.Max.Z}, [Is].EqualTo({version.Item2, version.Item3}).Within(0.000001), "Revit " & version.Item1)
        Next
    End Sub

    <Test>
    Public Sub BothLayersFindTheSameSymbolsFoundationsAndSelection()
        Dim found As New List(Of String)
        For Each version In {"2014", "2016"}
            Dim doc As Document = Open(Model(), version)
            Dim uiDoc As UIDocument = New UIApplication(doc.Application).ActiveUIDocument
            RevitVersionClass.SetSelectElemIds(uiDoc, New List(Of ElementId) From {New ElementId(8), New ElementId(10)})
            Dim family As Family = doc.GetElement(New ElementId(4))
            found.Add(String.Join(",", RevitVersionClass.GetFamilySymbols(family).Select(Function(e) e.Id.IntegerValue)) & " | " &
                      String.Join(",", RevitVersionClass.GetWallFoundationTypeIds(doc).Concat(RevitVersionClass.GetWallFoundationIds(doc)).Select(Function(i) i.IntegerValue)) & " | " &
                      String.Join(",", RevitVersionClass.GetSelectElemIds(uiDoc).Select(Function(i) i.IntegerValue)))
        Next
        Assert.That(found, [Is].EqualTo({"5,6 | 9,10 | 8,10", "5,6 | 9,10 | 8,10"}))
    End Sub
End Class
