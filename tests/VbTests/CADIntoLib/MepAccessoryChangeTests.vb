Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 附件转化 (069 BlockChangeMainForm as AccessoryChangeCmd opens it, once its licence check has passed): the form hands
    ''' the extracted blocks to BlackChange (连接风管/管道), which puts an instance of the chosen type on the run under each
    ''' block, at the foot of the block's centre on the run and at the run's offset, and splits the run there.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepAccessoryChangeTests

        <Test>
        Public Sub ABlockOverADuctSplitsItAndTakesTheDuctsOffset()
            Dim drawing As New MepDrawing(
                {<Family id="30" name="防火阀" category="OST_DuctAccessory"><Symbol id="31" name="400x200"/></Family>,
                 <Duct id="50" level="2" from="0,0,2800" to="6000,0,2800" width="400" height="200"/>})
            Dim symbol = CType(drawing.Doc.GetElement(New ElementId(31)), FamilySymbol)
            ' one block drawn on the duct (inside its 400 width), 50 off its line; one far from any run
            Dim blocks As New List(Of RebarChange.BoundingBoxClass)
            For Each at In {(2000.0, 50.0), (3000.0, 5000.0)}
                Dim outline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(at.Item1 - 150, at.Item2 - 100), New CadLib.PointDouble(at.Item1 + 150, at.Item2 + 100))
                blocks.Add(New RebarChange.BoundingBoxClass With {.Origt = New XYZ(at.Item1 / 304.8, at.Item2 / 304.8, 0), .Union = outline,
                                                                  .Mbr = outline.DblMbr, .LayerName = "FHF"})
            Next
            Dim change As New CADIntoLibIxreVik.BlackChange()
            change.Init("附件转化", "连接风管/管道", "0", symbol, blocks)
            Dim made = change.BlockLayerChange()

            Assert.That(made.Count, [Is].EqualTo(1))
            Dim at0 = CType(made(0).Location, LocationPoint).Point
            Assert.That({Math.Round(at0.X * 304.8), Math.Round(at0.Y * 304.8), Math.Round(at0.Z * 304.8)}, [Is].EqualTo({2000, 0, 2800}))
            ' the block that found no run stays for the user to see
            Assert.That(blocks.Single().Origt.Y * 304.8, [Is].EqualTo(5000).Within(0.001))
            Dim runs = drawing.Elements(Of Duct)().Select(Function(d) CType(d.Location, LocationCurve).Curve).
                Select(Function(c) {Math.Round(c.GetEndPoint(0).X * 304.8), Math.Round(c.GetEndPoint(1).X * 304.8)}).OrderBy(Function(r) r(0)).ToList()
            Assert.That(runs, [Is].EqualTo({New Double() {0, 2000}, New Double() {2000, 6000}}))
        End Sub
    End Class
End Namespace
