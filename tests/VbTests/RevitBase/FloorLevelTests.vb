Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitLibIxreVik

''' <summary>
''' 030 RevitDBOClass / RevitFloorClass: which levels are the project's floors, how they are numbered, and which
''' floor a height or an element belongs to.
''' </summary>
<TestFixture>
Public Class FloorLevelTests
    Private Shared Function Levels(ParamArray elevations() As Integer) As XElement
        Dim id As Integer = 10
        Return <Model version="2019">
                   <%= From e In elevations Select <Level id=<%= NextId(id) %> name=<%= "L" & e %> elevation=<%= e %>/> %>
               </Model>
    End Function
    Private Shared Function NextId(ByRef id As Integer) As Integer
        id += 1
        Return id
    End Function
    Private Shared Function LevelAt(doc As Document, millimetres As Double) As Level
        Return New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().Single(Function(l) Math.Abs(l.Elevation - millimetres * Mm) < 0.000001)
    End Function

    <Test>
    Public Sub LevelsWithoutFloorNumbersAreNumberedByElevation()
        Dim doc As Document = Open(Levels(0, 4000, -6000, -3000))
        Dim floors As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        Assert.That(floors.Select(Function(f) f.Number), [Is].EqualTo({"-2", "-1", "1", "2"}))
        Assert.That(floors.Select(Function(f) f.mElevation), [Is].EqualTo({-6.0, -3.0, 0.0, 4.0}))
    End Sub

    <Test>
    Public Sub NumberedLevelsAloneAreFloorsNumberedWithoutGaps()
        Dim doc As Document = Open(Levels(0, 3000, 6000))
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each pair In {(0, "3"), (6000, "7")}
                            Dim lv As Level = LevelAt(doc, pair.Item1)
                            RevitDBOClass.AddProperty(lv, RevitDBOClass.GetEntity("楼层属性", doc))
                            RevitDBOClass.SetPropertyValue(lv, "楼层编号", pair.Item2, doc)
                        Next
                    End Sub)
        Dim floors As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(doc)
        Assert.That(floors.Select(Function(f) f.Number), [Is].EqualTo({"3", "4"}))
        Assert.That(floors.Select(Function(f) f.mElementId), [Is].EqualTo({LevelAt(doc, 0).Id, LevelAt(doc, 6000).Id}))
        ' the plain level at 3000 belongs to the floor below it
        Assert.That(RevitFloorClass.GetFloorLevel(doc, LevelAt(doc, 3000)).Id, [Is].EqualTo(LevelAt(doc, 0).Id))
    End Sub

    <Test>
    Public Sub TheHighestFloorNumberCountsTheTopFloor()
        Dim doc As Document = Open(Levels(0, 3000, 6000))
        Assert.That(RevitFloorClass.GetMaxLay(doc), [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub HeightsBelongToTheFloorTheyReach()
        Dim doc As Document = Open(Levels(0, 3000, 6000))
        Dim floorAt = Function(z As Double) RevitFloorClass.GetFloorLevel(doc, z * Mm).Elevation / Mm
        Assert.That(floorAt(2999.99), [Is].EqualTo(3000).Within(0.001), "within the tolerance below a floor")
        Assert.That(floorAt(4500), [Is].EqualTo(3000).Within(0.001))
        Assert.That(floorAt(-1000), [Is].EqualTo(0).Within(0.001), "below the lowest floor")
        Assert.That(floorAt(9000), [Is].EqualTo(6000).Within(0.001), "above the highest floor")
    End Sub

    <Test>
    Public Sub AnElementWithoutLevelBelongsToTheFloorItsBottomIsOn()
        Dim model As XElement = Levels(0, 3000, 6000)
        model.Add(<Family id="50" name="设备" category="OST_GenericModel">
                      <Symbol id="51" name="箱">
                          <Param name="b" type="Length" value="600"/><Param name="h" type="Length" value="400"/><Param name="H" type="Length" value="800"/>
                      </Symbol>
                  </Family>,
                  <FamilyInstance id="52" symbol="51" at="1000,1000,3500"/>)
        Dim doc As Document = Open(model)
        Dim box As Element = doc.GetElement(New ElementId(52))
        Assert.That(RevitFloorClass.GetElemFloor(doc, box).Elevation / Mm, [Is].EqualTo(3000).Within(0.001))
    End Sub
End Class
