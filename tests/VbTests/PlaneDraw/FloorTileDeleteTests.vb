Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's FloorTilesDeleteClass (地砖删除; not in the ribbon's TabConfiguration.xml): of the picked elements, the tiles
''' (types named DZ-size-n) are grouped by size; with more than one size a window lists them with their counts, and the
''' sizes left ticked are deleted.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorTileDeleteTests
    <Test>
    Public Sub PickedTiles_OfTheTickedSizesAreDeleted()
        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                           <Family id="30" name="地砖" category="OST_GenericModel">
                               <Symbol id="31" name="DZ-600-1"/>
                               <Symbol id="32" name="DZ-800-1"/>
                               <Symbol id="33" name="踢脚"/>
                           </Family>
                           <FamilyInstance id="41" symbol="31" level="2" at="0,0,0"/>
                           <FamilyInstance id="42" symbol="31" level="2" at="600,0,0"/>
                           <FamilyInstance id="43" symbol="32" level="2" at="0,800,0"/>
                           <FamilyInstance id="44" symbol="33" level="2" at="0,-100,0"/>
                           <FamilyInstance id="45" symbol="31" level="2" at="5000,0,0"/>
                       </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks({41, 42, 43, 44}.Select(Function(i) New ElementId(i)).ToArray())
        Dim listed As List(Of String) = Nothing

        Using window As New ModalFormDriver(Of FloorTIleDel)(
            Sub(f)
                Dim grid = CType(f.Controls.Find("TileGrid", True).Single(), DataGridView)
                Dim col = Function(name As String) grid.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.DataPropertyName = name).Index
                listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(col("FloorTileStyle")).Value) & ":" & CStr(r.Cells(col("Count")).Value)).ToList()
                grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(col("FloorTileStyle")).Value) = "DZ-800").Cells(col("SelectB")).Value = False
                CType(f.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
            End Sub)
            Assert.That(New FloorTilesDeleteClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using
        For Each f In OpenFormsNow().OfType(Of TileDelete)().ToList()
            f.Close()
        Next

        Assert.That(listed, [Is].EquivalentTo({"DZ-600:2", "DZ-800:1"}))
        Dim left = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Select(Function(e) e.Id.IntegerValue).ToList()
        ' the picked 600 tiles go; the 800 tile (unticked), the skirting (no tile) and the unpicked 600 tile stay
        Assert.That(left, [Is].EquivalentTo({43, 44, 45}))
    End Sub

    <Test>
    Public Sub APickedTypeWithoutHyphen_IsNoTileAndStays()
        Dim doc = Open(<Model version="2019">
                           <Level id="2" name="F1" elevation="0"/>
                           <Family id="30" name="地砖" category="OST_GenericModel">
                               <Symbol id="31" name="DZ-600-1"/>
                               <Symbol id="32" name="DZ600"/>
                           </Family>
                           <FamilyInstance id="41" symbol="31" level="2" at="0,0,0"/>
                           <FamilyInstance id="42" symbol="32" level="2" at="600,0,0"/>
                       </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks({41, 42}.Select(Function(i) New ElementId(i)).ToArray())
        Try
            Assert.That(New FloorTilesDeleteClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Finally
            For Each f In OpenFormsNow().OfType(Of TileDelete)().ToList()
                f.Close()
            Next
        End Try
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Select(Function(e) e.Id.IntegerValue), [Is].EquivalentTo({42}))
    End Sub
End Class
