Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 喷淋转化 (069 SprayChangeFrm, opened by SprayChangeCmd once its licence check has passed): 一键转化 reads the
    ''' sprinkler pipe lines, the sprinkler circles and the diameter labels of the chosen layers into the preview
    ''' (SprayPreviewFrm), whose 转化 draws the pipes split at the sprinklers (500 under the next level), a sprinkler 500
    ''' under each pipe with its riser, and joins them.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepSprayChangeTests

        ''' <summary>The plan with a pipe type, a down and an up sprinkler, and what the start-point marker is drawn with.</summary>
        Private Shared Function Model() As MepDrawing
            Dim drawing As New MepDrawing(
                {<PipingSystemType id="40" name="湿式消防系统"/>, <PipeSegment id="41" name="镀锌钢"/>,
                 <PipeType id="42" name="镀锌钢管" segment="41" minSize="0" maxSize="1000"/>,
                 <Family id="30" name="下喷头" category="OST_Sprinklers"><Symbol id="31" name="ZSTX15"/></Family>,
                 <Family id="32" name="上喷头" category="OST_Sprinklers"><Symbol id="33" name="ZSTZ15"/></Family>,
                 <FilledRegionType id="50" name="Diagonal Crosshatch"/>, <TextNoteType id="51" name="3.5mm"/>})
            Using t As New Transaction(drawing.Doc, "填充样式")
                t.Start()
                FillPatternElement.Create(drawing.Doc, New FillPattern("实体填充", True))
                t.Commit()
            End Using
            Return drawing
        End Function

        Private Shared Function Convert(drawing As MepDrawing, form As CADIntoLibIxreVik.SprayChangeFrm) As List(Of String)
            form.ChangZD()
            Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.SprayPreviewFrm)().Single()
            Using boxes As New MessageBoxWatcher()
                CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                Return boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)).ToList()
            End Using
        End Function

        Private Shared Sub Close(form As CADIntoLibIxreVik.SprayChangeFrm)
            For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.SprayPreviewFrm)().ToList()
                f.Dispose()
            Next
            form.Dispose()
            FuncIxreVik.PubModule.m_Handler.RestoreData()
        End Sub

        <Test>
        Public Sub SprinklersOnALabelledBranchBecomeSprinklersWithRisersOnTheSplitPipe()
            Dim drawing = Model()
            ' a branch labelled DN32 with two sprinklers on it; a third circle, wider than a sprinkler (800), is no sprinkler
            drawing.Link(MepDrawing.DxfLine("FP-PIPE", 0, 0, 6000, 0), MepDrawing.DxfText("FP-DIM", 3000, 200, "DN32"),
                         MepDrawing.DxfCircle("FP-SPR", 1500, 0, 50), MepDrawing.DxfCircle("FP-SPR", 4500, 0, 50),
                         MepDrawing.DxfCircle("FP-SPR", 3000, 3000, 500))
            Dim form As New CADIntoLibIxreVik.SprayChangeFrm()
            Try
                ' what SprayChangeCmd does after the check, with the layers picked (提取)
                form.Init(New Collection From {drawing.Layer("FP-DIM")}, New Collection From {drawing.Layer("FP-PIPE")},
                          New Collection From {drawing.Layer("FP-SPR")}, drawing.Layers, New Collection)
                form.Show()
                Assert.That(Convert(drawing, form), [Is].EqualTo({"转化成功7个喷淋实例"}))
                Dim pipes = drawing.Elements(Of Pipe)()
                Dim curves = pipes.Select(Function(p) CType(p.Location, LocationCurve).Curve).ToList()
                Dim horizontal = pipes.Where(Function(p) Math.Abs(CType(p.Location, LocationCurve).Curve.GetEndPoint(0).Z - CType(p.Location, LocationCurve).Curve.GetEndPoint(1).Z) < 0.000001).ToList()
                Dim risers = pipes.Except(horizontal).ToList()
                ' the branch split at the two sprinklers, all of it DN32 at 3100
                Assert.That(horizontal.Select(Function(p) Math.Round(CType(p.Location, LocationCurve).Curve.Length * 304.8)).OrderBy(Function(l) l), [Is].EqualTo({1500, 1500, 3000}))
                Assert.That(horizontal.All(Function(p) Math.Round(p.Diameter * 304.8) = 32), [Is].True)
                ' a riser of the riser diameter (25) down to each sprinkler at 2600
                Assert.That(risers.Select(Function(p) Math.Round(p.Diameter * 304.8)), [Is].EqualTo({25, 25}))
                Dim sprinklers = New FilteredElementCollector(drawing.Doc).OfCategory(BuiltInCategory.OST_Sprinklers).WhereElementIsNotElementType().Cast(Of FamilyInstance)().ToList()
                Assert.That(sprinklers.Select(Function(s) s.Symbol.Id.IntegerValue), [Is].EqualTo({31, 31}))
                Dim points = sprinklers.Select(Function(s) CType(s.Location, LocationPoint).Point).ToList()
                Assert.That(points.Select(Function(p) Math.Round(p.X * 304.8)).OrderBy(Function(x) x), [Is].EqualTo({1500, 4500}))
                Assert.That(points.All(Function(p) Math.Abs(p.Z * 304.8 - 2600) < 0.001), [Is].True)
                ' each riser meets the branch in a tee
                Dim tees = New FilteredElementCollector(drawing.Doc).OfCategory(BuiltInCategory.OST_PipeFitting).WhereElementIsNotElementType().Cast(Of FamilyInstance)().ToList()
                Assert.That(tees.Count, [Is].EqualTo(2))
            Finally
                Close(form)
            End Try
        End Sub

        ''' <summary>推导识别: from the marked start point each pipe takes the smallest diameter of the danger-level table
        ''' (轻危险级: 25 for one sprinkler, 32 for three) that feeds the sprinklers behind it.</summary>
        <Test>
        Public Sub DerivationSizesEachPipeByTheSprinklersBehindIt()
            Dim drawing = Model()
            ' a branch from the start point (0, 0) with sprinklers at 3000, 6000 and its end 9000, no labels
            drawing.Link(MepDrawing.DxfLine("FP-PIPE", 0, 0, 9000, 0), MepDrawing.DxfCircle("FP-SPR", 3000, 0, 50),
                         MepDrawing.DxfCircle("FP-SPR", 6000, 0, 50), MepDrawing.DxfCircle("FP-SPR", 9000, 0, 50))
            Dim form As New CADIntoLibIxreVik.SprayChangeFrm()
            Try
                form.Init(New Collection, New Collection From {drawing.Layer("FP-PIPE")},
                          New Collection From {drawing.Layer("FP-SPR")}, drawing.Layers, New Collection)
                form.Show()
                CType(form.Controls.Find("cbDerivation", True)(0), System.Windows.Forms.CheckBox).Checked = True
                ' 标记: the start point picked in the plan
                form.PickPointChange(New XYZ(0, 0, 0))
                Assert.That(form.systemStarPointDic.Keys, [Is].EqualTo({"系统起始点1"}))
                Assert.That(Convert(drawing, form), [Is].EqualTo({"转化成功9个喷淋实例"}))
                Dim horizontal = drawing.Elements(Of Pipe)().Where(Function(p) Math.Abs(CType(p.Location, LocationCurve).Curve.GetEndPoint(0).Z - CType(p.Location, LocationCurve).Curve.GetEndPoint(1).Z) < 0.000001).
                    OrderBy(Function(p) CType(p.Location, LocationCurve).Curve.Evaluate(0.5, True).X).ToList()
                Assert.That(horizontal.Select(Function(p) Math.Round(p.Diameter * 304.8)), [Is].EqualTo({32, 32, 25}))
            Finally
                Close(form)
            End Try
        End Sub

        ''' <summary>标记 after 删除: a start point picked after one was deleted gets a name of its own.</summary>
        <Test>
        Public Sub AStartPointPickedAfterADeletionGetsANewName()
            Dim drawing = Model()
            drawing.Link(MepDrawing.DxfLine("FP-PIPE", 0, 0, 9000, 0), MepDrawing.DxfCircle("FP-SPR", 3000, 0, 50))
            Dim form As New CADIntoLibIxreVik.SprayChangeFrm()
            Try
                form.Init(New Collection, New Collection From {drawing.Layer("FP-PIPE")},
                          New Collection From {drawing.Layer("FP-SPR")}, drawing.Layers, New Collection)
                form.Show()
                CType(form.Controls.Find("cbDerivation", True)(0), System.Windows.Forms.CheckBox).Checked = True
                form.PickPointChange(New XYZ(0, 0, 0))
                form.PickPointChange(New XYZ(10, 0, 0))
                ' 删除 the first one, through the handler that SprayChangeCmd hands the form to
                FuncIxreVik.PubModule.m_Handler.m_Form = form
                CType(form.Controls.Find("ListPoint", True)(0), System.Windows.Forms.ListBox).SelectedIndex = 0
                CType(form.Controls.Find("BtnDelPoint", True)(0), System.Windows.Forms.Button).PerformClick()
                form.PickPointChange(New XYZ(20, 0, 0))
                Assert.That(form.systemStarPointDic.Keys, [Is].EquivalentTo({"系统起始点2", "系统起始点3"}))
            Finally
                Close(form)
            End Try
        End Sub
    End Class
End Namespace
