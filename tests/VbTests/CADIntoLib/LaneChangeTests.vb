Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 车道转化 (069 LaneChange, opened by LaneChangleCmd once its licence check has passed): 转化 (ChangZD) turns the
    ''' centre lines of the chosen CAD layer into lanes of the width typed (5500 at first), as 车道 filled regions in the plan view; a
    ''' ring of lanes closes an island, which stays out of the region.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class LaneChangeTests
        Private _doc As Document

        <SetUp>
        Public Sub OpenModel()
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "lane-model-" & Guid.NewGuid().ToString("N") & ".xml")
            Call <Model version="2019">
                     <Level id="2" name="F1" elevation="0"/>
                     <ViewPlan id="3" name="F1" level="2"/>
                     <FilledRegionType id="4" name="填充1">
                         <Param name="前景填充样式" type="ElementId" value="-1"/>
                         <Param name="前景图案颜色" type="Integer" value="0"/>
                     </FilledRegionType>
                 </Model>.Save(file)
            _doc = New Application("2019").OpenDocumentFile(file)
            Using t As New Transaction(_doc, "填充样式")
                t.Start()
                FillPatternElement.Create(_doc, New FillPattern("实体填充", True))
                t.Commit()
            End Using
            ' what the command's start (AZRevitInit) hands the conversion
            CADIntoLibIxreVik.PubModule.m_doc = _doc
        End Sub

        ''' <summary>The drawing's layer of centre lines, as the extraction keeps it (RevitDwgClass.AllLayerCol).</summary>
        Private Shared Function Layer(ParamArray pts As Double()) As Collection
            Dim lines As New Collection
            For i As Integer = 0 To pts.Length - 4 Step 4
                lines.Add(Line.CreateBound(New XYZ(pts(i) / 304.8, pts(i + 1) / 304.8, 0), New XYZ(pts(i + 2) / 304.8, pts(i + 3) / 304.8, 0)))
            Next
            Dim all As New Collection
            all.Add(lines, "LANE")
            Return all
        End Function

        Private Function Lanes() As List(Of FilledRegion)
            Return New FilteredElementCollector(_doc).OfClass(GetType(FilledRegion)).Cast(Of FilledRegion)().
                Where(Function(r) _doc.GetElement(r.GetTypeId()).Name = "车道").ToList()
        End Function

        <Test>
        Public Sub ARingOfCentreLinesBecomesOneLaneAroundItsIsland()
            Using form As New CADIntoLibIxreVik.LaneChange()
                Dim chosen As New Collection From {"LANE"}
                form.Init(Nothing, chosen, Nothing, Layer(0, 0, 30000, 0, 30000, 0, 30000, 20000, 30000, 20000, 0, 20000, 0, 20000, 0, 0))
                form.ChangZD()
            End Using
            Dim made = Lanes()
            Assert.That(made.Count, [Is].EqualTo(1))
            Dim loops = made(0).GetBoundaries()
            Assert.That(loops.Count, [Is].EqualTo(2))
            ' the outer edge runs half the width outside the centre lines, the island's edge half the width inside
            Dim boxes = loops.Select(Function(l) l.SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()).
                Select(Function(p) {p.Min(Function(q) q.X), p.Min(Function(q) q.Y), p.Max(Function(q) q.X), p.Max(Function(q) q.Y)}.Select(Function(v) Math.Round(v * 304.8)).ToArray()).
                OrderBy(Function(b) b(0)).ToList()
            Assert.That(boxes(0), [Is].EqualTo({-2750, -2750, 32750, 22750}))
            Assert.That(boxes(1), [Is].EqualTo({2750, 2750, 27250, 17250}))
        End Sub

        <Test>
        Public Sub WithoutAChosenLayerNothingIsMadeAndTheUserIsTold()
            Using watcher As New MessageBoxWatcher(), form As New CADIntoLibIxreVik.LaneChange()
                form.Init(Nothing, New Collection, Nothing, New Collection)
                Assert.That(form.ChangZD(), [Is].True)
                Assert.That(watcher.Texts, [Is].EqualTo({"请先提取车道中心线图层。"}))
            End Using
            Assert.That(Lanes(), [Is].Empty)
        End Sub
    End Class
End Namespace
