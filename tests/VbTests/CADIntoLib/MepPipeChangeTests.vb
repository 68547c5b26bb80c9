Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 水平管转化 (069 PipeChangeFrm, opened by PipeChangeCmd once its licence check has passed): 转化 reads the pipe lines
    ''' of the chosen layer and their diameter labels (DN50 ...) into the preview (PipePreviewFrm), whose 转化 draws the
    ''' pipes at the offset it shows (500 under the next level) and joins them where they meet.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepPipeChangeTests

        <Test>
        Public Sub LabelledPipeLinesBecomeJoinedPipesOfTheLabelsDiameter()
            Dim drawing As New MepDrawing(
                {<PipingSystemType id="40" name="给水"/>, <PipeSegment id="41" name="PVC"/>,
                 <PipeType id="42" name="PVC-U" segment="41" minSize="0" maxSize="1000"/>})
            ' an L of two pipe lines meeting at (6000, 0), labelled DN50 on its first leg; a lone line elsewhere, unlabelled
            drawing.Link(MepDrawing.DxfLine("WS-PIPE", 0, 0, 6000, 0), MepDrawing.DxfLine("WS-PIPE", 6000, 0, 6000, 4000),
                         MepDrawing.DxfLine("WS-PIPE", 0, 8000, 3000, 8000), MepDrawing.DxfText("WS-DIM", 3000, 200, "DN50"))
            Dim form As New CADIntoLibIxreVik.PipeChangeFrm()
            Try
                ' what PipeChangeCmd does after the check, with the layers picked (提取水平管线图层, 提取水平管标注图层)
                form.Init(New Collection From {drawing.Layer("WS-DIM")}, New Collection From {drawing.Layer("WS-PIPE")}, drawing.Layers, New Collection)
                form.Show()
                form.ChangZD()
                Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.PipePreviewFrm)().Single()
                Using boxes As New MessageBoxWatcher()
                    CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"转化成功3个管道实例"}))
                End Using
                Dim pipes = drawing.Elements(Of Pipe)().OrderBy(Function(p) CType(p.Location, LocationCurve).Curve.GetEndPoint(0).Y).ToList()
                Assert.That(pipes.Select(Function(p) Math.Round(p.Diameter * 304.8)), [Is].EqualTo({50, 50, 100}))
                Assert.That(pipes.All(Function(p) Math.Abs(CType(p.Location, LocationCurve).Curve.GetEndPoint(0).Z * 304.8 - 3100) < 0.001), [Is].True)
                ' the two legs of the L are joined by an elbow; the lone pipe stays free
                Dim fittings = New FilteredElementCollector(drawing.Doc).OfCategory(BuiltInCategory.OST_PipeFitting).WhereElementIsNotElementType().ToElements()
                Assert.That(fittings.Count, [Is].EqualTo(1))
                Assert.That(pipes.Take(2).All(Function(p) p.ConnectorManager.Connectors.Cast(Of Connector)().Count(Function(c) c.IsConnected) = 1), [Is].True)
                Assert.That(pipes(2).ConnectorManager.Connectors.Cast(Of Connector)().Any(Function(c) c.IsConnected), [Is].False)
            Finally
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.PipePreviewFrm)().ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub

        ''' <summary>A label reached through its label line names the branch it points at; a branch point stops the
        ''' diameter there (the main run keeps the default) and takes a tee.</summary>
        <Test>
        Public Sub ALabelLineNamesTheBranchAndTheBranchPointTakesATee()
            Dim drawing As New MepDrawing(
                {<PipingSystemType id="40" name="给水"/>, <PipeSegment id="41" name="PVC"/>,
                 <PipeType id="42" name="PVC-U" segment="41" minSize="0" maxSize="1000"/>})
            ' the label stands 1500 off the branch, beyond the reach (连通最大距离 1000) but for its label line
            drawing.Link(MepDrawing.DxfLine("WS-PIPE", 0, 0, 3000, 0), MepDrawing.DxfLine("WS-PIPE", 3000, 0, 6000, 0),
                         MepDrawing.DxfLine("WS-PIPE", 3000, 0, 3000, 3000),
                         MepDrawing.DxfLine("WS-DIM", 4400, 2000, 3000, 1500), MepDrawing.DxfText("WS-DIM", 4500, 2000, "DN80"))
            Dim form As New CADIntoLibIxreVik.PipeChangeFrm()
            Try
                form.Init(New Collection From {drawing.Layer("WS-DIM")}, New Collection From {drawing.Layer("WS-PIPE")}, drawing.Layers, New Collection)
                form.Show()
                form.ChangZD()
                Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.PipePreviewFrm)().Single()
                Using boxes As New MessageBoxWatcher()
                    CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                End Using
                Dim pipes = drawing.Elements(Of Pipe)()
                Dim branch = pipes.Single(Function(p) Math.Abs(CType(p.Location, LocationCurve).Curve.GetEndPoint(0).X * 304.8 - 3000) < 0.001 AndAlso
                                                      Math.Abs(CType(p.Location, LocationCurve).Curve.GetEndPoint(1).X * 304.8 - 3000) < 0.001)
                Assert.That(Math.Round(branch.Diameter * 304.8), [Is].EqualTo(80))
                Assert.That(pipes.Where(Function(p) p IsNot branch).Select(Function(p) Math.Round(p.Diameter * 304.8)), [Is].EqualTo({100, 100}))
                Dim fittings = New FilteredElementCollector(drawing.Doc).OfCategory(BuiltInCategory.OST_PipeFitting).WhereElementIsNotElementType().Cast(Of FamilyInstance)().ToList()
                Assert.That(fittings.Count, [Is].EqualTo(1))
                Assert.That(fittings(0).MEPModel.ConnectorManager.Connectors.Cast(Of Connector)().Count(Function(c) c.IsConnected), [Is].EqualTo(3))
            Finally
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.PipePreviewFrm)().ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub
    End Class
End Namespace
