Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 立管转化 (069 VerticaPipeChangeFrm, opened by VerticaPipeChangeCmd once its licence check has passed): 转化 reads the
    ''' risers (circles) of the chosen layer and their labels (the number JL-1, the diameter DN150, along a label line) into
    ''' the preview (VerticalPipePreviewFrm), whose 转化 draws each riser from this level up to the next.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class MepVerticalPipeChangeTests

        <Test>
        Public Sub EachCircleBecomesARiserUpToTheNextLevelWithItsLabels()
            Dim drawing As New MepDrawing(
                {<PipingSystemType id="40" name="给水"/>, <PipeSegment id="41" name="PVC"/>,
                 <PipeType id="42" name="PVC-U" segment="41" minSize="0" maxSize="1000"/>})
            ' a riser labelled along a bent label line; another, unlabelled
            drawing.Link(MepDrawing.DxfCircle("WS-RISER", 1000, 1000, 50), MepDrawing.DxfCircle("WS-RISER", 5000, 1000, 50),
                         MepDrawing.DxfLine("WS-LABEL", 1035, 1035, 1600, 1600), MepDrawing.DxfLine("WS-LABEL", 1600, 1600, 2600, 1600),
                         MepDrawing.DxfText("WS-LABEL", 1700, 1700, "JL-1"), MepDrawing.DxfText("WS-LABEL", 1700, 1400, "DN150"))
            Dim form As New CADIntoLibIxreVik.VerticaPipeChangeFrm()
            Try
                ' what VerticaPipeChangeCmd does after the check, with the layers picked (提取管线, 提取标注)
                form.Init(New Collection From {drawing.Layer("WS-LABEL")}, New Collection From {drawing.Layer("WS-RISER")}, drawing.Layers, New Collection)
                form.Show()
                form.ChangZD()
                Dim preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.VerticalPipePreviewFrm)().Single()
                Using boxes As New MessageBoxWatcher()
                    CType(preview.Controls.Find("BtnChange", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts.Select(Function(s) s.Split(ChrW(13))(0)), [Is].EqualTo({"转化成功2个管道实例"}))
                End Using
                Dim risers = drawing.Elements(Of Pipe)().OrderBy(Function(p) CType(p.Location, LocationCurve).Curve.GetEndPoint(0).X).ToList()
                Dim ends = risers.Select(Function(p) CType(p.Location, LocationCurve).Curve).
                    Select(Function(c) {c.GetEndPoint(0).X, c.GetEndPoint(0).Y, c.GetEndPoint(0).Z, c.GetEndPoint(1).Z}.Select(Function(v) Math.Round(v * 304.8)).ToArray()).ToList()
                Assert.That(ends(0), [Is].EqualTo({1000, 1000, 3600, 0}))
                Assert.That(ends(1), [Is].EqualTo({5000, 1000, 3600, 0}))
                Assert.That(risers.Select(Function(p) Math.Round(p.Diameter * 304.8)), [Is].EqualTo({150, 100}))
                Assert.That(risers(0).LookupParameter("管道编号").AsString(), [Is].EqualTo("JL-1"))
            Finally
                For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.VerticalPipePreviewFrm)().ToList()
                    f.Dispose()
                Next
                form.Dispose()
                FuncIxreVik.PubModule.m_Handler.RestoreData()
            End Try
        End Sub

        ''' <summary>批量修改 of rows whose levels differ: the levels stay 不进行替换 and OK closes the dialog.</summary>
        <Test>
        Public Sub BatchDialogTakesLevelsLeftUnchanged()
            Dim drawing As New MepDrawing(
                {<PipingSystemType id="40" name="给水"/>, <PipeSegment id="41" name="PVC"/>,
                 <PipeType id="42" name="PVC-U" segment="41" minSize="0" maxSize="1000"/>})
            Using dialog As New CADIntoLibIxreVik.VerticaBacthForm()
                dialog.Init(New Dictionary(Of String, ElementId) From {{"给水", New ElementId(40)}}, New Dictionary(Of String, ElementId) From {{"PVC-U", New ElementId(42)}},
                            "100", "0", "0", "给水", "PVC-U", "不进行替换", "不进行替换")
                dialog.Show()
                Using boxes As New MessageBoxWatcher()
                    CType(dialog.Controls.Find("BtnOK", True)(0), System.Windows.Forms.Button).PerformClick()
                    Assert.That(boxes.Texts, [Is].Empty)
                End Using
                Assert.That(dialog.DialogResult, [Is].EqualTo(System.Windows.Forms.DialogResult.OK))
                Assert.That({dialog.uplevel, dialog.bottomlevel}, [Is].EqualTo({"不进行替换", "不进行替换"}))
            End Using
        End Sub
    End Class
End Namespace
