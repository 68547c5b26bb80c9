Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 梁转化 (069 GirderChangleForm, opened by GirderChangeCmd once its licence check has passed): 一键转化 (ChangZD)
    ''' pairs the parallel edge lines of the beam-line layers (RebarChange.ComGirderChangeClass through ComGirderClass),
    ''' names each pair by the beam label along it, and draws each beam (GirderChangleClass) on its centre line at the
    ''' level above, with a type named by its label and size.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class GirderChangeTests
        Private Const ColumnGuid As String = "d1f2e3d4-0000-0000-0000-000000000691"

        ''' <summary>The plan with the beam families, two 400x400 frame columns (构件类型 框架柱) at (0,0) and (6000,0), the
        ''' drawing linked (edges on BEAM, labels on BEAM_TEXT), the form (GirderChangleForm or JCLForm) opened on those
        ''' layers as its command opens it and converted (一键转化); gives the message and the model's beams.</summary>
        Friend Shared Function Convert(form As Object, ByRef message As String, ParamArray entities As String()) As List(Of FamilyInstance)
            Dim drawing As New MepDrawing({<Family id="40" name="CX矩形梁" category="OST_StructuralFraming">
                                               <Symbol id="41" name="默认"><Param name="b" type="Length" value="200"/><Param name="h" type="Length" value="400"/></Symbol>
                                           </Family>,
                                           <Family id="42" name="CX基础梁" category="OST_StructuralFraming">
                                               <Symbol id="43" name="默认"><Param name="b" type="Length" value="200"/><Param name="h" type="Length" value="400"/></Symbol>
                                           </Family>,
                                           <Family id="50" name="CX矩形柱" category="OST_StructuralColumns">
                                               <Symbol id="51" name="KZ1"><Param name="b" type="Length" value="400"/><Param name="h" type="Length" value="400"/></Symbol>
                                           </Family>,
                                           <Schema guid=<%= ColumnGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>,
                                           <Column id="52" symbol="51" at="0,0,0" baseLevel="2" topLevel="3">
                                               <Entity schema=<%= ColumnGuid %>><Item field="数据集合" key="构件类型">框架柱</Item></Entity></Column>,
                                           <Column id="53" symbol="51" at="6000,0,0" baseLevel="2" topLevel="3">
                                               <Entity schema=<%= ColumnGuid %>><Item field="数据集合" key="构件类型">框架柱</Item></Entity></Column>,
                                           <ViewFamilyType id="26" name="三维视图" family="ThreeDimensional"/>})
            ' the plan's detail level and discipline, which a Revit plan has and the conversion sets
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DETAIL_LEVEL, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Doc.ActiveView.AddBuiltIn(BuiltInParameter.VIEW_DISCIPLINE, StorageType.Integer, ParameterType.Integer, 1)
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            form.Init(New Collection From {drawing.Layer("BEAM_TEXT")}, New Collection From {drawing.Layer("BEAM")}, drawing.Layers)
            Using t As New Transaction(drawing.Doc, "生成数据集")
                t.Start()
                form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(drawing.Doc)
                t.Commit()
            End Using
            ' the columns' class (构件类型), registered once the form's data set stands
            RevitLibIxreVik.RevitDBOClass.NewInitProPerties(drawing.Doc, RevitModels.PropertyFile("框架柱", ColumnGuid, "d1f2e3d4-0000-0000-0000-000000000692", "构件类型"))
            Try
                form.Show()
                Using boxes As New MessageBoxWatcher()
                    Assert.That(form.ChangZD(), [Is].True)
                    message = boxes.Texts.FirstOrDefault()
                End Using
            Finally
                ' the check list the conversion opens on the beams it flags
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.InspectForm)().ToList()
                    f.Close()
                Next
                CType(form, System.Windows.Forms.Form).Dispose()
                System.Windows.Forms.Application.DoEvents()
            End Try
            Return drawing.Elements(Of FamilyInstance)().Where(Function(f) f.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming).ToList()
        End Function

        ''' <summary>"type bxh (end 0),(end 1) level" of a beam, in mm.</summary>
        Friend Shared Function Describe(beam As FamilyInstance) As String
            Dim doc As Document = beam.Document
            Dim type As FamilySymbol = beam.Symbol
            Dim line As Curve = CType(beam.Location, LocationCurve).Curve
            Return type.Name & " " & Math.Round(type.LookupParameter("b").AsDouble() * 304.8) & "x" & Math.Round(type.LookupParameter("h").AsDouble() * 304.8) & " " &
                String.Join(",", {line.GetEndPoint(0), line.GetEndPoint(1)}.Select(Function(p) $"({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)})")) & " " &
                doc.GetElement(beam.LevelId).Name
        End Function

        <Test>
        Public Sub TwoEdgeLinesBetweenColumnsBecomeTheLabelledBeamOnTheLevelAbove()
            ' the beam's edges 300 apart between the columns' faces, its label along it
            Dim message As String = Nothing
            Dim beams = Convert(New CADIntoLibIxreVik.GirderChangleForm(), message, MepDrawing.DxfLine("BEAM", 200, -150, 5800, -150), MepDrawing.DxfLine("BEAM", 200, 150, 5800, 150),
                                MepDrawing.DxfText("BEAM_TEXT", 2000, 300, "KL1(1) 300x600"))
            Assert.That(message, Does.StartWith("成功识别1个梁"))
            Assert.That(beams.Select(AddressOf Describe), [Is].EqualTo({"KL1(1)(300x600) 300x600 (200,0),(5800,0) F2"}))
        End Sub

        ''' <summary>
        ''' 基础梁转化 (069 JCLForm, opened by JCLChangeCmd once its licence check has passed): the same recognition with the
        ''' foundation beam's supports; the beam is drawn on the plan's own level with a foundation beam type.
        ''' </summary>
        <Test>
        Public Sub FoundationBeamEdgesBecomeTheLabelledFoundationBeamOnThePlansLevel()
            Dim message As String = Nothing
            Dim beams = Convert(New CADIntoLibIxreVik.JCLForm(), message, MepDrawing.DxfLine("BEAM", 200, -200, 5800, -200), MepDrawing.DxfLine("BEAM", 200, 200, 5800, 200),
                                MepDrawing.DxfText("BEAM_TEXT", 2000, 350, "JL1(1) 400x800"))
            Assert.That(message, Does.StartWith("成功识别1个基础梁"))
            Assert.That(beams.Select(AddressOf Describe), [Is].EqualTo({"JL1(1)(400x800) 400x800 (200,0),(5800,0) F1"}))
            Assert.That(beams.Single().Symbol.Family.Name, [Is].EqualTo("CX基础梁"))
        End Sub

        ''' <summary>A top elevation written by the label (梁顶标高, in m) is measured from the level above, which hosts the
        ''' beam: 3.550 on F2 (3600) gives an offset of -50.</summary>
        <Test>
        Public Sub ATopElevationByTheLabelIsMeasuredFromTheLevelThatHostsTheBeam()
            Dim message As String = Nothing
            Dim beams = Convert(New CADIntoLibIxreVik.GirderChangleForm(), message, MepDrawing.DxfLine("BEAM", 200, -150, 5800, -150), MepDrawing.DxfLine("BEAM", 200, 150, 5800, 150),
                                MepDrawing.DxfText("BEAM_TEXT", 2000, 300, "KL1(1) 300x600"), MepDrawing.DxfText("BEAM_TEXT", 2000, 700, "梁顶标高 3.550"))
            Assert.That(message, Does.StartWith("成功识别1个梁"))
            Assert.That(Math.Round(beams.Single().LookupParameter("起点标高偏移").AsDouble() * 304.8), [Is].EqualTo(-50))
        End Sub
    End Class
End Namespace
