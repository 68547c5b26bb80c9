Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 道面转化 (069 PavementChangeFrm, opened by PavementChangeCmd once its licence check has passed): 全图转化 (ChangZD)
    ''' finds the slabs that the lines of the division layers close (RebarChange.ComPavementIdentify), draws each as a
    ''' floor of the chosen type, and lifts its corners to the spot heights (metres) written at them.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class PavementChangeTests

        ''' <summary>The plan with a linked drawing of two slabs of 5 m side (layer FK) and a spot height written at each
        ''' corner (layer BG), and the form opened on them with a new slab type (新建: XJDM1, 200 mm) chosen.</summary>
        Private Shared Function OpenForm(ByRef drawing As MepDrawing) As CADIntoLibIxreVik.PavementChangeFrm
            drawing = New MepDrawing({<FloorType id="30" name="道面C40" thickness="400"/>})
            ' the program's property classes: its data set and the slab's (现浇板), which the slabs and their type get
            RevitModels.ShippedPropertyClasses(drawing.Doc)
            ' the plan's detail level and discipline, which a Revit plan has and the conversion sets
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            Dim entities As New List(Of String) From {
                MepDrawing.DxfLine("FK", 0, 0, 10000, 0), MepDrawing.DxfLine("FK", 0, 5000, 10000, 5000),
                MepDrawing.DxfLine("FK", 0, 0, 0, 5000), MepDrawing.DxfLine("FK", 5000, 0, 5000, 5000), MepDrawing.DxfLine("FK", 10000, 0, 10000, 5000)}
            For Each h In {(0, 0, "10.00"), (5000, 0, "10.05"), (10000, 0, "10.10"), (0, 5000, "10.20"), (5000, 5000, "10.25"), (10000, 5000, "10.30")}
                entities.Add(MepDrawing.DxfText("BG", h.Item1 + 50, h.Item2 + 50, h.Item3))
            Next
            drawing.Link(entities.ToArray())
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.PavementChangeFrm()
            form.m_doc = drawing.Doc
            form.Init(New Collection From {drawing.Layer("BG")}, New Collection From {drawing.Layer("FK")}, drawing.Layers)
            form.Show()
            form.ChangeModel(CInt(CADIntoLibIxreVik.RevitEventType.CalBuildingNumData))
            Return form
        End Function

        ''' <summary>Each floor's type and the corners of its shape (mm, the height from the spot height in metres).</summary>
        Private Shared Function Slabs(drawing As MepDrawing) As List(Of String)
            Return drawing.Elements(Of Floor)().OrderBy(Function(f) f.Id.IntegerValue).
                Select(Function(f) drawing.Doc.GetElement(f.GetTypeId()).Name & " " & String.Join(" ", f.SlabShapeEditor.SlabShapeVertices.Cast(Of SlabShapeVertex)().
                    Select(Function(v) $"({Math.Round(v.Position.X * 304.8)},{Math.Round(v.Position.Y * 304.8)},{Math.Round(v.Position.Z * 304.8)})").OrderBy(Function(t) t))).ToList()
        End Function

        <Test>
        Public Sub EachSlabOfTheDivisionLinesBecomesAFloorLiftedToItsSpotHeights()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing), boxes As New MessageBoxWatcher()
                Assert.That(form.ChangZD(), [Is].True)
                Assert.That(boxes.Texts.Last(), Does.StartWith("成功识别2个板"))
            End Using
            Assert.That(Slabs(drawing), [Is].EqualTo({"XJDM1 (0,0,10000) (0,5000,10200) (5000,0,10050) (5000,5000,10250)",
                                                      "XJDM1 (10000,0,10100) (10000,5000,10300) (5000,0,10050) (5000,5000,10250)"}))
        End Sub

        ''' <summary>点选转化 converts the slab at the picked point only.</summary>
        <Test>
        Public Sub APickedPointConvertsTheSlabThatHoldsIt()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing), boxes As New MessageBoxWatcher()
                form.PickPointChange(New XYZ(7500, 2500, 0) / 304.8)
                Assert.That(boxes.Texts.Last(), Does.StartWith("成功识别1个板"))
            End Using
            Assert.That(Slabs(drawing), [Is].EqualTo({"XJDM1 (10000,0,10100) (10000,5000,10300) (5000,0,10050) (5000,5000,10250)"}))
        End Sub
    End Class
End Namespace
