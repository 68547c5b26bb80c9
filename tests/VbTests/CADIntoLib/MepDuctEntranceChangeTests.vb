Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 风口转化 (069 BlockChangeMainForm as DuctEntranceChangeCmd opens it, once its licence check has passed): the form
    ''' hands the extracted blocks to BlackChange; 连接风管底 puts an air terminal of the chosen type at a block's centre
    ''' only where a duct runs under it at the offset typed in (the terminal takes that offset).
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepDuctEntranceChangeTests

        <Test>
        Public Sub ATerminalGoesOnlyOnTheDuctAtTheOffsetTypedIn()
            Dim drawing As New MepDrawing(
                {<Family id="30" name="散流器" category="OST_DuctTerminal"><Param name="尺寸" type="Text" value="400x250"/><Symbol id="31" name="400x250"/></Family>})
            ' two ducts on F1: one at offset 2800, one at 3000
            Using t As New Transaction(drawing.Doc, "风管")
                t.Start()
                Dim ductType = drawing.Doc.Add(New DuctType())
                Dim system = drawing.Doc.Add(New MechanicalSystemType())
                For Each at In {(0.0, 2800.0), (5000.0, 3000.0)}
                    Dim run = Duct.Create(drawing.Doc, system.Id, ductType.Id, New ElementId(2), New XYZ(0, at.Item1, at.Item2) / 304.8, New XYZ(6000, at.Item1, at.Item2) / 304.8)
                    run.Width = 630 / 304.8
                    run.Height = 320 / 304.8
                Next
                t.Commit()
            End Using
            Dim symbol = CType(drawing.Doc.GetElement(New ElementId(31)), FamilySymbol)
            ' a block over each duct
            Dim blocks As New List(Of RebarChange.BoundingBoxClass)
            For Each at In {(2000.0, 100.0), (4000.0, 5000.0)}
                Dim outline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(at.Item1 - 200, at.Item2 - 200), New CadLib.PointDouble(at.Item1 + 200, at.Item2 + 200))
                blocks.Add(New RebarChange.BoundingBoxClass With {.Origt = New XYZ(at.Item1 / 304.8, at.Item2 / 304.8, 0), .Union = outline,
                                                                  .Mbr = outline.DblMbr, .LayerName = "FK"})
            Next
            Dim change As New CADIntoLibIxreVik.BlackChange()
            change.Init("风口转化", "连接风管底", "2800", symbol, blocks)
            Dim made = change.BlockLayerChange()

            Assert.That(made.Count, [Is].EqualTo(1))
            Dim at0 = CType(made(0).Location, LocationPoint).Point
            Assert.That({Math.Round(at0.X * 304.8), Math.Round(at0.Y * 304.8), Math.Round(at0.Z * 304.8)}, [Is].EqualTo({2000, 100, 2800}))
            Assert.That(blocks.Single().Origt.Y * 304.8, [Is].EqualTo(5000).Within(0.001))
        End Sub

        ''' <summary>A duct at 2000 (kept in feet, 1999.9999... back in mm) still takes the terminal typed in at "2000".</summary>
        <Test>
        Public Sub ATerminalGoesOnADuctWhoseOffsetRoundsToTheValueTypedIn()
            Dim drawing As New MepDrawing(
                {<Family id="30" name="散流器" category="OST_DuctTerminal"><Param name="尺寸" type="Text" value="400x250"/><Symbol id="31" name="400x250"/></Family>})
            Using t As New Transaction(drawing.Doc, "风管")
                t.Start()
                Dim run = Duct.Create(drawing.Doc, drawing.Doc.Add(New MechanicalSystemType()).Id, drawing.Doc.Add(New DuctType()).Id, New ElementId(2), New XYZ(0, 0, 2000) / 304.8, New XYZ(6000, 0, 2000) / 304.8)
                run.Width = 1600 / 304.8
                run.Height = 320 / 304.8
                t.Commit()
            End Using
            Dim outline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(1500, -500), New CadLib.PointDouble(2500, 500))
            Dim blocks As New List(Of RebarChange.BoundingBoxClass) From {
                New RebarChange.BoundingBoxClass With {.Origt = New XYZ(2000 / 304.8, 0, 0), .Union = outline, .Mbr = outline.DblMbr, .LayerName = "FK"}}
            Dim change As New CADIntoLibIxreVik.BlackChange()
            change.Init("风口转化", "连接风管底", "2000", CType(drawing.Doc.GetElement(New ElementId(31)), FamilySymbol), blocks)

            Assert.That(change.BlockLayerChange().Count, [Is].EqualTo(1))
        End Sub
    End Class
End Namespace
