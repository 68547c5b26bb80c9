Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports CxFmDB
Imports CxFmRevitLib
Imports RevitLibIxreVik

''' <summary>
''' 001 FloorOperationForRvt: the floor list that the modelling module edits is written back to the model's levels
''' (through RevitCommandManager, which CxFmRevitBase.Init readies) and read back into its floor manager.
''' </summary>
<TestFixture>
Public Class FloorOperationTests
    Private Shared Function Storeys() As XElement
        Dim storey = <Param builtIn="LEVEL_IS_BUILDING_STORY" type="YesNo" value="0"/>
        Return <Model version="2019">
                   <Level id="2" name="B1" elevation="-3000"><%= storey %></Level>
                   <Level id="3" name="F1" elevation="0"><%= storey %></Level>
                   <Level id="4" name="F2" elevation="3000"><%= storey %></Level>
                   <Level id="5" name="F3" elevation="6000"><%= storey %></Level>
                   <ViewFamilyType id="9" name="楼层平面" family="FloorPlan"/>
               </Model>
    End Function

    Private Shared Function LevelsOf(doc As Document) As List(Of Level)
        Return New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().OrderBy(Function(l) l.Elevation).ToList()
    End Function

    <Test>
    Public Sub SavedFloorsMoveRenameAndDropTheModelsLevels()
        Dim doc As Document = CxFmModels.Open(Storeys())
        Dim floors As List(Of FloorLevel) = FloorOperationForRvt.GetFloorList()
        ' storeys below the first one at or above zero count down from -1; 0 is skipped
        Assert.That(floors.Select(Function(f) f.FloorId), [Is].EqualTo({-1, 1, 2, 3}))
        Assert.That(floors.Select(Function(f) f.Level), [Is].EqualTo({-3.0, 0.0, 3.0, 6.0}))

        floors(2).Name = "二层"
        floors(2).Level = 3.3
        floors.RemoveAt(3)
        Using box As New MessageBoxWatcher()
            FloorOperationForRvt.SaveRvtFloor(floors)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(RevitCommandManager.LastError, [Is].Null)

        ' metres become feet; the dropped floor's level is gone; the levels are saved with the model
        For Each d As Document In {doc, New Autodesk.Revit.ApplicationServices.Application("2019").OpenDocumentFile(doc.PathName)}
            Dim levels As List(Of Level) = LevelsOf(d)
            Assert.That(levels.Select(Function(l) l.Name), [Is].EqualTo({"B1", "F1", "二层"}))
            Assert.That(levels.Select(Function(l) Math.Round(l.Elevation / Mm, 3)), [Is].EqualTo({-3000.0, 0.0, 3300.0}))
        Next
        Assert.That(LevelsOf(doc).Select(Function(l) l.Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY).AsInteger()), [Is].EqualTo({1, 1, 1}))

        ' the floor manager is read again from the model: storey heights in mm up to the next storey
        Dim kept As List(Of FloorLevel) = m_DbM.FloorManager.Floors
        Assert.That(kept.Select(Function(f) f.FloorId), [Is].EqualTo({-1, 1, 2}))
        Assert.That(kept.Select(Function(f) f.Height), [Is].EqualTo({3000.0, 3300.0, 0.0}))
        Assert.That(kept.Select(Function(f) f.ElementId), [Is].EqualTo({2, 3, 4}))
        Assert.That(kept.Where(Function(f) f.IsFirstFloor).Select(Function(f) f.Name), [Is].EqualTo({"F1"}))
    End Sub

    <Test>
    Public Sub FloorsWithOneNameLeaveTheModelAlone()
        Dim doc As Document = CxFmModels.Open(Storeys())
        Dim floors As List(Of FloorLevel) = FloorOperationForRvt.GetFloorList()
        floors(1).Name = "F2"
        floors(1).Level = 0.5
        Using box As New MessageBoxWatcher()
            FloorOperationForRvt.SaveRvtFloor(floors)
            Assert.That(box.Texts, [Is].EqualTo({"楼层名称重复: F2"}))
        End Using
        Assert.That(LevelsOf(doc).Select(Function(l) l.Name), [Is].EqualTo({"B1", "F1", "F2", "F3"}))
        Assert.That(LevelsOf(doc).Select(Function(l) Math.Round(l.Elevation / Mm, 3)), [Is].EqualTo({-3000.0, 0.0, 3000.0, 6000.0}))
    End Sub

    <Test>
    Public Sub AMezzaninesTopLevelIsKeptWhenTheFloorsAreSavedAgain()
        Dim storey = <Param builtIn="LEVEL_IS_BUILDING_STORY" type="YesNo" value="0"/>
        Dim doc As Document = CxFmModels.Open(<Model version="2019">
                                                  <Level id="3" name="F1" elevation="0"><%= storey %></Level>
                                                  <Level id="4" name="F2" elevation="3000"><%= storey %></Level>
                                                  <ViewFamilyType id="9" name="楼层平面" family="FloorPlan"/>
                                              </Model>)
        Dim floors As List(Of FloorLevel) = FloorOperationForRvt.GetFloorList()
        Dim mezzanine = FloorLevel.CreateInterFloorLevel(floors(0), 1, 1.5)
        mezzanine.Name = "F1夹层"
        mezzanine.Height = 1000
        floors.Insert(1, mezzanine)
        Using box As New MessageBoxWatcher()
            FloorOperationForRvt.SaveRvtFloor(floors)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Dim topId As Integer = mezzanine.NextElementId
        Assert.That(LevelsOf(doc).Select(Function(l) l.Id.IntegerValue), Has.Member(topId))

        ' saved again, the mezzanine's top level stays the same element
        Using box As New MessageBoxWatcher()
            FloorOperationForRvt.SaveRvtFloor(floors)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(mezzanine.NextElementId, [Is].EqualTo(topId))
        Assert.That(LevelsOf(doc).Select(Function(l) l.Name), [Is].EqualTo({"F1", "F1夹层", "F1夹层顶", "F2"}))
    End Sub
End Class
