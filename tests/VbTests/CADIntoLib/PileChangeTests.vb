Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 桩基转化 (069 ZJForm, opened by ZJChangeCmd once its licence check has passed): 一键转化 (ChangZD) finds the closed
    ''' outlines of the pile layers (ComPoleClass), names each by the label of the label layers that starts with a pile
    ''' mark (ZJ, ZH, WKZ), and places a pile of a type named by its label and size (ComPoleChangeClass): a round one of
    ''' the family CX圆桩, a square one of 矩形桩, at the outline's centre on the first floor.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class PileChangeTests

        ''' <summary>The plan with the pile families (CX圆桩 with its 半径, 矩形桩 with its 宽度 and 长度, both with the pile's
        ''' length 桩长度), the drawing linked (outlines on PILE, labels on PILE_TEXT) and the form opened on those layers as
        ''' the command opens it.</summary>
        Private Shared Function OpenForm(ByRef drawing As MepDrawing, ParamArray entities As String()) As CADIntoLibIxreVik.ZJForm
            drawing = New MepDrawing({<Family id="40" name="CX圆桩" category="OST_StructuralFoundation">
                                          <Param name="桩长度" type="Length" value="0"/>
                                          <Symbol id="41" name="默认"><Param name="半径" type="Length" value="300"/></Symbol>
                                      </Family>,
                                      <Family id="42" name="矩形桩" category="OST_StructuralFoundation">
                                          <Param name="桩长度" type="Length" value="0"/>
                                          <Symbol id="43" name="默认"><Param name="宽度" type="Length" value="400"/><Param name="长度" type="Length" value="400"/></Symbol>
                                      </Family>})
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Dim form As New CADIntoLibIxreVik.ZJForm()
            form.Init(New Collection From {drawing.Layer("PILE_TEXT")}, New Collection From {drawing.Layer("PILE")}, drawing.Layers)
            Using t As New Transaction(drawing.Doc, "生成数据集")
                t.Start()
                form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(drawing.Doc)
                t.Commit()
            End Using
            form.Show()
            Return form
        End Function

        ''' <summary>Each pile as "family:type size (x,y) level length" in mm, in the order placed.</summary>
        Private Shared Function Piles(drawing As MepDrawing) As List(Of String)
            Return drawing.Elements(Of FamilyInstance)().OrderBy(Function(p) p.Id.IntegerValue).Select(
                Function(p)
                    Dim size = String.Join("x", {"半径", "宽度", "长度"}.Select(Function(n) p.Symbol.LookupParameter(n)).Where(Function(q) q IsNot Nothing).
                                                    Select(Function(q) Math.Round(q.AsDouble() * 304.8).ToString()))
                    Dim at = CType(p.Location, LocationPoint).Point
                    Return $"{p.Symbol.Family.Name}:{p.Symbol.Name} {size} ({Math.Round(at.X * 304.8)},{Math.Round(at.Y * 304.8)}) {drawing.Doc.GetElement(p.LevelId).Name} {Math.Round(p.LookupParameter("桩长度").AsDouble() * 304.8)}"
                End Function).ToList()
        End Function

        Private Shared Function Square(layer As String, x As Double, y As Double, side As Double) As String
            Return MepDrawing.DxfLine(layer, x, y, x + side, y) & MepDrawing.DxfLine(layer, x + side, y, x + side, y + side) &
                   MepDrawing.DxfLine(layer, x + side, y + side, x, y + side) & MepDrawing.DxfLine(layer, x, y + side, x, y)
        End Function

        <Test>
        Public Sub LabelledCirclesAndSquaresOfThePileLayerBecomePilesOfTheirLabelAndSize()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, MepDrawing.DxfCircle("PILE", 1000, 1000, 400), MepDrawing.DxfText("PILE_TEXT", 1500, 1500, "ZJ1"),
                                  Square("PILE", 5000, 0, 600), MepDrawing.DxfText("PILE_TEXT", 5000, 700, "ZH2")),
                  boxes As New MessageBoxWatcher()
                Assert.That(form.ChangZD(), [Is].True)
                Assert.That(boxes.Texts.First(), Does.StartWith("成功识别2个桩基"))
            End Using
            Assert.That(Piles(drawing), [Is].EqualTo({"CX圆桩:ZJ1-R400 400 (1000,1000) F1 1000", "矩形桩:ZH2(600x600) 600x600 (5300,300) F1 1000"}))
        End Sub

        ''' <summary>A label that starts with no pile mark names nothing; an outline left with no label is made under the
        ''' default name (生成无名称的桩基且命名为 ZJ1, on by default) and its size.</summary>
        <Test>
        Public Sub AnOutlineWithNoLabelOfAPileMarkBecomesAPileOfTheDefaultName()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, Square("PILE", 0, 0, 600), MepDrawing.DxfText("PILE_TEXT", 0, 700, "KZ3")),
                  boxes As New MessageBoxWatcher()
                Assert.That(form.ChangZD(), [Is].True)
            End Using
            Assert.That(Piles(drawing), [Is].EqualTo({"矩形桩:ZJ1(600x600) 600x600 (300,300) F1 1000"}))
        End Sub

        ''' <summary>点选转化 converts only the pile whose outline holds the picked point.</summary>
        <Test>
        Public Sub APickedPointConvertsOnlyThePileThatHoldsIt()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, MepDrawing.DxfCircle("PILE", 1000, 1000, 400), MepDrawing.DxfText("PILE_TEXT", 1500, 1500, "ZJ1"),
                                  Square("PILE", 5000, 0, 600), MepDrawing.DxfText("PILE_TEXT", 5000, 700, "ZH2")),
                  boxes As New MessageBoxWatcher()
                form.PickPointChange(New XYZ(5200, 200, 0) / 304.8)
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(Piles(drawing), [Is].EqualTo({"矩形桩:ZH2(600x600) 600x600 (5300,300) F1 1000"}))
        End Sub

        ''' <summary>With 面积 chosen the area bounds (square metres) decide instead: of two outlines within the perimeter
        ''' bounds, the one under the least area (0.36 of 0.5 m²) is no pile.</summary>
        <Test>
        Public Sub WithTheAreaChosenTheAreaBoundsInSquareMetresDecide()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, Square("PILE", 0, 0, 600), Square("PILE", 3000, 0, 1000)),
                  boxes As New MessageBoxWatcher()
                form.rbArea.Checked = True
                form.txtMinArea.Text = "0.5"
                Assert.That(form.ChangZD(), [Is].True)
            End Using
            Assert.That(Piles(drawing), [Is].EqualTo({"矩形桩:ZJ1(1000x1000) 1000x1000 (3500,500) F1 1000"}))
        End Sub

        ''' <summary>Without an outline layer picked, 一键转化 asks for one and converts nothing.</summary>
        <Test>
        Public Sub WithoutAnOutlineLayerNothingIsConverted()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, MepDrawing.DxfCircle("PILE", 1000, 1000, 400), MepDrawing.DxfText("PILE_TEXT", 1500, 1500, "ZJ1")),
                  boxes As New MessageBoxWatcher()
                form.ListZL.Items.Clear()
                Assert.That(form.ChangZD(), [Is].False)
                Assert.That(boxes.Texts, [Is].EqualTo({"请先提取边线图层。"}))
            End Using
            Assert.That(Piles(drawing), [Is].Empty)
        End Sub

        ''' <summary>Closing the form keeps its settings in the document (one "/"-separated string, read back by position),
        ''' and the next opening shows them.</summary>
        <Test>
        Public Sub TheSettingsAreKeptInTheDocumentWhenTheFormClosesAndShownOnTheNextOpening()
            Dim drawing As MepDrawing = Nothing
            FuncIxreVik.PubModule.m_Handler.RestoreData()
            Using form = OpenForm(drawing, MepDrawing.DxfCircle("PILE", 1000, 1000, 400))
                form.tDJHeight.Text = "1500"
                form.tLevelOffset.Text = "-1.5"
                form.TextBzKey.Text = "GZ"
                form.tNameBefore.Text = "A-"
                form.BtnIsNeedChangle.Checked = False
                form.rbArea.Checked = True
                form.rbSRCT.Checked = True
                form.tbName.Text = "ZJ9"
                form.Close()
            End Using
            Dim again As New CADIntoLibIxreVik.ZJForm()
            again.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(drawing.Doc)
            Using again
                again.Show()
                Assert.That({again.tDJHeight.Text, again.tLevelOffset.Text, again.TextBzKey.Text, again.tNameBefore.Text, again.tbName.Text},
                            [Is].EqualTo({"1500", "-1.5", "GZ", "A-", "ZJ9"}))
                Assert.That({again.BtnIsNeedChangle.Checked, again.rbArea.Checked, again.rbSRCT.Checked}, [Is].EqualTo({False, True, True}))
            End Using
        End Sub

        ''' <summary>The check list (InspectForm) that a run with failures opens beside the form.</summary>
        <TearDown>
        Public Sub CloseCheckList()
            For Each f In OpenFormsNow().Where(Function(x) x.Name = "InspectForm").ToList()
                f.Dispose()
            Next
        End Sub
    End Class
End Namespace
