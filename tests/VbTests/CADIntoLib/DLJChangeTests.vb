Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 独立基础转化 (069 DLJForm, opened by DLJCChangeCmd once its licence check has passed): 一键转化 (ChangZD) finds
    ''' the closed outlines of the outline layers (ComPoleClass), names each by the label of the label layers that starts
    ''' with a key (CT, J, ZT), and places each as an isolated foundation of a type named by its label and size, its
    ''' thickness 独基厚度 (ComPoleChangeClass).
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class DLJChangeTests

        ''' <summary>A closed rectangle of four lines (mm).</summary>
        Private Shared Function Rect(x As Double, y As Double, w As Double, h As Double) As String()
            Return {MepDrawing.DxfLine("DJ", x, y, x + w, y), MepDrawing.DxfLine("DJ", x + w, y, x + w, y + h),
                    MepDrawing.DxfLine("DJ", x + w, y + h, x, y + h), MepDrawing.DxfLine("DJ", x, y + h, x, y)}
        End Function

        ''' <summary>The plan with the foundation family (独立基础-矩形) and the drawing linked (outlines on DJ, labels on
        ''' DJ_BZ); the form made on those layers as the command makes it, its data set in the model.</summary>
        Private Shared Function OpenForm(ByRef drawing As MepDrawing, ParamArray entities As String()) As CADIntoLibIxreVik.DLJForm
            Return OpenForm(drawing, {}, entities)
        End Function

        ''' <summary>The same, with more elements in the model.</summary>
        Private Shared Function OpenForm(ByRef drawing As MepDrawing, model As XElement(), ParamArray entities As String()) As CADIntoLibIxreVik.DLJForm
            drawing = New MepDrawing({
                <Family id="40" name="独立基础-矩形" category="OST_StructuralFoundation">
                    <Symbol id="41" name="默认"><Param name="宽度" type="Length" value="1000"/><Param name="长度" type="Length" value="1000"/>
                        <Param name="厚度" type="Length" value="500"/>
                        <!-- the stand-in's body of a placed type: b x h, H high from its point -->
                        <Param name="b" type="Length" value="1000"/><Param name="h" type="Length" value="1000"/><Param name="H" type="Length" value="500"/></Symbol>
                </Family>}.Concat(model))
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            ' what the command does before it makes the form: the extraction's state reset
            FuncIxreVik.RevitDwgClass.InitData(CADIntoLibIxreVik.PubModule.commandData)
            Dim form As New CADIntoLibIxreVik.DLJForm()
            form.Init(New Collection From {drawing.Layer("DJ_BZ")}, New Collection From {drawing.Layer("DJ")}, drawing.Layers)
            form.DataSaveClass = DataSet(drawing.Doc)
            Return form
        End Function

        Private Shared Function DataSet(doc As Document) As RevitLibIxreVik.DataSaveInDataStorage
            Using t As New Transaction(doc, "生成数据集")
                t.Start()
                DataSet = New RevitLibIxreVik.DataSaveInDataStorage(doc)
                t.Commit()
            End Using
        End Function

        ''' <summary>Converts (一键转化) on the open form; gives the message shown and each foundation as
        ''' "type width x length thickness (centre)" in mm.</summary>
        Private Shared Function Convert(form As CADIntoLibIxreVik.DLJForm, drawing As MepDrawing, ByRef message As String) As List(Of String)
            Using boxes As New MessageBoxWatcher()
                Assert.That(form.ChangZD(), [Is].True)
                message = boxes.Texts.FirstOrDefault()
            End Using
            Return drawing.Elements(Of FamilyInstance)().Select(Function(f)
                                                                     Dim sym As FamilySymbol = f.Symbol
                                                                     Dim p As XYZ = CType(f.Location, LocationPoint).Point
                                                                     Return $"{sym.Name} {Math.Round(sym.LookupParameter("宽度").AsDouble() * 304.8)}x{Math.Round(sym.LookupParameter("长度").AsDouble() * 304.8)} {Math.Round(sym.LookupParameter("厚度").AsDouble() * 304.8)} ({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)})"
                                                                 End Function).OrderBy(Function(s) s).ToList()
        End Function

        <Test>
        Public Sub EachLabelledOutlineBecomesAFoundationOfItsLabelAndSize()
            Dim entities As New List(Of String)
            entities.AddRange(Rect(0, 0, 2000, 2000))
            entities.AddRange(Rect(6000, 0, 2400, 1600))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 800, 900, "J-1"))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 6900, 700, "J-2"))
            Dim drawing As MepDrawing = Nothing
            Dim message As String = Nothing
            Using form = OpenForm(drawing, entities.ToArray())
                form.Show()
                Dim footings = Convert(form, drawing, message)
                Assert.That(message, Does.StartWith("成功识别2个独立基础"))
                Assert.That(footings, [Is].EqualTo({"J-1(2000x2000) 2000x2000 1000 (1000,1000)", "J-2(2400x1600) 2400x1600 1000 (7200,800)"}))
            End Using
        End Sub

        ''' <summary>点选转化 places the foundation whose outline holds the picked point only.</summary>
        <Test>
        Public Sub APickedPointConvertsTheOutlineThatHoldsIt()
            Dim entities As New List(Of String)
            entities.AddRange(Rect(0, 0, 2000, 2000))
            entities.AddRange(Rect(6000, 0, 2400, 1600))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 800, 900, "J-1"))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 6900, 700, "J-2"))
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, entities.ToArray()), boxes As New MessageBoxWatcher()
                form.Show()
                form.PickPointChange(New XYZ(7000, 500, 0) / 304.8)
            End Using
            Assert.That(drawing.Elements(Of FamilyInstance)().Select(Function(f) f.Symbol.Name), [Is].EqualTo({"J-2(2400x1600)"}))
        End Sub

        ''' <summary>With 周长 chosen (3200 to 12000 mm), an outline of a smaller or a larger perimeter is no foundation.</summary>
        <Test>
        Public Sub OutlinesOutsideThePerimeterRangeMakeNoFoundation()
            Dim entities As New List(Of String)
            entities.AddRange(Rect(0, 0, 2000, 2000))
            entities.AddRange(Rect(5000, 0, 500, 500))
            entities.AddRange(Rect(9000, 0, 4000, 4000))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 800, 900, "J-1"))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 5100, 200, "J-2"))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 10800, 1900, "J-3"))
            Dim drawing As MepDrawing = Nothing
            Dim message As String = Nothing
            Using form = OpenForm(drawing, entities.ToArray())
                form.Show()
                Dim footings = Convert(form, drawing, message)
                Assert.That(message, Does.StartWith("成功识别1个独立基础"))
                Assert.That(footings, [Is].EqualTo({"J-1(2000x2000) 2000x2000 1000 (1000,1000)"}))
            End Using
            ' the check list that the two outlines left out open
            For Each check In OpenFormsNow().OfType(Of CADIntoLibIxreVik.InspectForm)().ToList()
                check.Dispose()
            Next
        End Sub

        ''' <summary>独基顶标高同底板顶标高: each foundation is raised or lowered so its top is the top of the floor (base
        ''' slab) it lies under, not of another floor of the plan (DJAlignCmd).</summary>
        <Test>
        Public Sub WithTheTopAtTheSlabTopEachFoundationTakesTheTopOfItsOwnSlab()
            Dim entities As New List(Of String)
            entities.AddRange(Rect(0, 0, 2000, 2000))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 800, 900, "J-1"))
            Dim slabs As XElement() = {
                <FloorType id="50" name="底板" thickness="400"/>,
                <Floor id="51" type="50" level="2" offset="-1500">
                    <Line from="-1000,-1000,0" to="3000,-1000,0"/><Line from="3000,-1000,0" to="3000,3000,0"/>
                    <Line from="3000,3000,0" to="-1000,3000,0"/><Line from="-1000,3000,0" to="-1000,-1000,0"/>
                </Floor>,
                <Floor id="52" type="50" level="2" offset="-2000">
                    <Line from="10000,0,0" to="14000,0,0"/><Line from="14000,0,0" to="14000,4000,0"/>
                    <Line from="14000,4000,0" to="10000,4000,0"/><Line from="10000,4000,0" to="10000,0,0"/>
                </Floor>}
            Dim drawing As MepDrawing = Nothing
            Dim message As String = Nothing
            Using form = OpenForm(drawing, slabs, entities.ToArray())
                form.Show()
                form.rbSetByDB.Checked = True
                Convert(form, drawing, message)
                Assert.That(message, Does.StartWith("成功识别1个独立基础"))
            End Using
            Dim footing As FamilyInstance = drawing.Elements(Of FamilyInstance)().Single()
            Assert.That(Math.Round(footing.BoundingBox(Nothing).Max.Z * 304.8), [Is].EqualTo(-1500))
        End Sub

        ''' <summary>识别基础表 hides the form and opens the foundation table window on a fresh pick of layers; when that
        ''' window closes, the form comes back with the layers picked before (kept in the cache) and converts with them.</summary>
        <Test>
        Public Sub AfterTheTableWindowClosesTheFormConvertsWithTheLayersPickedBefore()
            Dim entities As New List(Of String)(Rect(0, 0, 2000, 2000))
            entities.Add(MepDrawing.DxfText("DJ_BZ", 800, 900, "J-1"))
            Dim drawing As MepDrawing = Nothing
            Dim message As String = Nothing
            Using form = OpenForm(drawing, entities.ToArray())
                ' the layers as the extraction (提取) leaves them in the shared lists, which the command hands the form
                For Each key In {drawing.Layer("DJ_BZ"), drawing.Layer("DJ")}
                    FuncIxreVik.RevitDwgClass.AllLayerCol.Add(drawing.Layers(key), key)
                Next
                FuncIxreVik.RevitDwgClass.ZFCol.Add(drawing.Layer("DJ_BZ"), drawing.Layer("DJ_BZ"))
                FuncIxreVik.RevitDwgClass.ZLCol.Add(drawing.Layer("DJ"), drawing.Layer("DJ"))
                form.Init(FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
                form.Show()
                form.btnDJTable.PerformClick()
                Dim table = TryCast(FuncIxreVik.PubModule.m_Handler.m_Form, CADIntoLibIxreVik.DLJCTableChangeFrm)
                Assert.That(table, [Is].Not.Null)
                Assert.That(FuncIxreVik.RevitDwgClass.ZLCol.Count, [Is].EqualTo(0))
                table.Close()
                Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].SameAs(form))
                Assert.That(form.Visible, [Is].True)
                Dim footings = Convert(form, drawing, message)
                Assert.That(footings, [Is].EqualTo({"J-1(2000x2000) 2000x2000 1000 (1000,1000)"}))
            End Using
        End Sub

        ''' <summary>The settings of the form are kept in the model when it closes (独基转化设置) and read back by the next
        ''' form of that model.</summary>
        <Test>
        Public Sub TheSettingsAreKeptInTheModelWhenTheFormCloses()
            Dim drawing As MepDrawing = Nothing
            Using form = OpenForm(drawing, Rect(0, 0, 2000, 2000))
                form.Show()
                form.tDJHeight.Text = "800"
                form.TextBzKey.Text = "DJ,CT"
                form.rbArea.Checked = True
                form.cbLevel.SelectedIndex = 1
                form.tbName.Text = "CT9"
                form.Close()
            End Using
            Using again As New CADIntoLibIxreVik.DLJForm()
                again.Init(New Collection, New Collection, drawing.Layers)
                again.DataSaveClass = DataSet(drawing.Doc)
                again.Show()
                Assert.That({again.tDJHeight.Text, again.TextBzKey.Text, again.rbArea.Checked.ToString(), again.cbLevel.SelectedIndex.ToString(), again.tbName.Text},
                            [Is].EqualTo({"800", "DJ,CT", "True", "1", "CT9"}))
            End Using
        End Sub
    End Class
End Namespace
