Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 车位转化 (069 ParkingChange, opened by ParkingChangleCmd once its licence check has passed): 生成 (ChangZD) turns
    ''' each parking block of the chosen CAD layers into a 车位 filled region of the block's outline.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class ParkingChangeTests
        <Test>
        Public Sub EachParkingBlockBecomesARegionOfItsOutline()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "parking-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                     <FilledRegionType id="4" name="填充1">
                         <Param name="前景填充样式" type="ElementId" value="-1"/>
                     </FilledRegionType>
                 </Model>.Save(file)
            Dim doc = New Application("2019").OpenDocumentFile(file)
            Using t As New Transaction(doc, "填充样式")
                t.Start()
                FillPatternElement.Create(doc, New FillPattern("实体填充", True))
                t.Commit()
            End Using
            CADIntoLibIxreVik.PubModule.m_doc = doc
            ' the drawing's parking blocks (2500 x 5300) on layer PARK, as the extraction keeps them
            Dim blocks As New List(Of Collection)
            For Each x0 In {0.0, 2500.0}
                Dim block As New Collection
                Dim pts = {New XYZ(x0, 0, 0), New XYZ(x0 + 2500, 0, 0), New XYZ(x0 + 2500, 5300, 0), New XYZ(x0, 5300, 0)}
                For i As Integer = 0 To 3
                    block.Add(Line.CreateBound(pts(i) / 304.8, pts((i + 1) Mod 4) / 304.8))
                Next
                blocks.Add(block)
            Next
            FuncIxreVik.RevitDwgClass.AllBlockLayerCol.Add(blocks, "PARK")
            Try
                Using form As New CADIntoLibIxreVik.ParkingChange()
                    form.Init(Nothing, New Collection From {"PARK"}, Nothing, New Collection)
                    form.Show()
                    Assert.That(form.ChangZD(), [Is].False)
                End Using
            Finally
                FuncIxreVik.RevitDwgClass.AllBlockLayerCol.Remove("PARK")
            End Try
            Dim made = New FilteredElementCollector(doc).OfClass(GetType(FilledRegion)).Cast(Of FilledRegion)().ToList()
            Assert.That(made.Select(Function(r) doc.GetElement(r.GetTypeId()).Name), [Is].EqualTo({"车位", "车位"}))
            Dim boxes = made.Select(Function(r) r.GetBoundaries().Single().SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()).
                Select(Function(p) {p.Min(Function(q) q.X), p.Min(Function(q) q.Y), p.Max(Function(q) q.X), p.Max(Function(q) q.Y)}.Select(Function(v) Math.Round(v * 304.8)).ToArray()).
                OrderBy(Function(b) b(0)).ToList()
            Assert.That(boxes, [Is].EqualTo({New Double() {0, 0, 2500, 5300}, New Double() {2500, 0, 5000, 5300}}))
        End Sub
    End Class
End Namespace
