Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's DecentrationTagClass (偏心标注; not in the ribbon's TabConfiguration.xml): each column of the plan is
''' dimensioned to its nearest grid and to the nearest grid across it, from the grid to the column's two faces along
''' the grid's normal, in the 柱偏心距 type; the view's earlier 柱偏心距 dimensions are drawn anew.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class EccentricityDimensionTests
    <Test>
    Public Sub EachColumn_IsDimensionedToItsTwoNearestCrossingGrids()
        Dim doc = Open(<Model version="2019">
                           <ViewPlan id="21" name="F1" level="11"/>
                           <Level id="11" name="F1" elevation="0"/>
                           <Level id="12" name="F2" elevation="3000"/>
                           <DimensionType id="15" name="柱偏心距"/>
                           <Grid id="3" name="A" from="-1000,0,0" to="9000,0,0" bottom="0" top="3000"/>
                           <Grid id="4" name="1" from="0,-1000,0" to="0,9000,0" bottom="0" top="3000"/>
                           <Grid id="5" name="2" from="6000,-1000,0" to="6000,9000,0" bottom="0" top="3000"/>
                           <Family id="30" name="矩形柱" category="OST_StructuralColumns">
                               <Symbol id="31" name="500x400"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="400"/></Symbol>
                           </Family>
                           <FamilyInstance id="41" symbol="31" level="11" at="1000,300,0"/>
                       </Model>)
        Dim col = CType(doc.GetElement(New ElementId(41)), FamilyInstance)
        Dim mm = 1 / 304.8
        ShippedPropertyClasses(doc)
        Dim old As Dimension = Nothing
        Change(doc, Sub()
                        col.get_Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).Set(New ElementId(11))
                        col.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).Set(New ElementId(12))
                        RevitDBOClass.AddProperty(col, RevitDBOClass.GetEntity("框架柱", doc))
                        RevitDBOClass.SetPropertyValue(col, "构件类型", "框架柱", doc)
                        Dim refs As New ReferenceArray
                        refs.Append(New Reference(doc.GetElement(New ElementId(5))))
                        refs.Append(New Reference(col))
                        old = doc.Create.NewDimension(doc.ActiveView, Line.CreateBound(XYZ.Zero, New XYZ(1, 0, 0)), refs, doc.GetElement(New ElementId(15)))
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New DecentrationTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Dim dims = New FilteredElementCollector(doc).OfClass(GetType(Dimension)).Cast(Of Dimension)().ToList()
        Assert.That(dims.Select(Function(d) d.Id), [Has].No.Member(old.Id))
        Assert.That(dims.Select(Function(d) d.GetTypeId().IntegerValue), [Is].All.EqualTo(15))
        ' grid A (300 from the column) first, then grid 1 across it (1000 away), not grid 2 (5000 away)
        Dim byGrid = dims.ToDictionary(Function(d) d.References.Cast(Of Reference)().First().ElementId.IntegerValue,
                                       Function(d) d.References.Cast(Of Reference)().Skip(1).ToList())
        Assert.That(byGrid.Keys, [Is].EquivalentTo({3, 4}))
        ' to grid A the faces across Y (the 400 side: 100 and 500), to grid 1 those across X (the 500 side: 750 and 1250)
        Assert.That(byGrid(3).Select(Function(r) Math.Round(r.GlobalPoint.Y / mm)), [Is].EquivalentTo({100, 500}))
        Assert.That(byGrid(4).Select(Function(r) Math.Round(r.GlobalPoint.X / mm)), [Is].EquivalentTo({750, 1250}))
        Assert.That(byGrid.Values.SelectMany(Function(l) l).Select(Function(r) r.ElementId.IntegerValue), [Is].All.EqualTo(41))
    End Sub
End Class
