Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 设备转化 (069 BlockChangeMainForm as EquipmentChangeCmd opens it, once its licence check has passed): once the
    ''' blocks of the drawing are extracted (BoundingBoxClass: each block's centre and outline) and the user confirms,
    ''' the form hands them to BlackChange, which places an instance of the chosen type at the centre of each block on
    ''' the plan's level (自定义标高). (The offset and the number it then writes go to the family's own parameters,
    ''' which the stand-in's point-placed instances don't carry.)
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepEquipmentChangeTests

        <Test>
        Public Sub EachBlockBecomesAnEquipmentInstanceAtItsCentre()
            Dim drawing As New MepDrawing(
                {<Family id="30" name="风机盘管" category="OST_MechanicalEquipment"><Symbol id="31" name="FP-51"/></Family>})
            Dim symbol = CType(drawing.Doc.GetElement(New ElementId(31)), FamilySymbol)
            Dim blocks As New List(Of RebarChange.BoundingBoxClass)
            For Each at In {(1000.0, 2000.0), (4000.0, 2000.0)}
                Dim outline = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(at.Item1 - 300, at.Item2 - 200), New CadLib.PointDouble(at.Item1 + 300, at.Item2 + 200))
                blocks.Add(New RebarChange.BoundingBoxClass With {.Origt = New XYZ(at.Item1 / 304.8, at.Item2 / 304.8, 0), .Union = outline,
                                                                  .Mbr = outline.DblMbr, .LayerName = "EQUIP"})
            Next
            Dim change As New CADIntoLibIxreVik.BlackChange()
            change.Init("设备转化", "自定义标高", "2500", symbol, blocks)
            Dim made = change.BlockLayerChange()

            Assert.That(made.Count, [Is].EqualTo(2))
            Dim placed = drawing.Elements(Of FamilyInstance)().OrderBy(Function(f) CType(f.Location, LocationPoint).Point.X).ToList()
            Assert.That(placed.Select(Function(f) CType(f.Location, LocationPoint).Point).Select(Function(p) {Math.Round(p.X * 304.8), Math.Round(p.Y * 304.8)}),
                        [Is].EqualTo({New Double() {1000, 2000}, New Double() {4000, 2000}}))
            Assert.That(placed.All(Function(f) f.Symbol.Id.IntegerValue = 31), [Is].True)
        End Sub
    End Class
End Namespace
