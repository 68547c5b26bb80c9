Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' The rules the beam recognition (RebarChange.ComGirderChangeClass) rests on, run through 梁转化's 一键转化 as in
    ''' GirderChangeTests (edge lines on BEAM, labels and leaders on BEAM_TEXT; the form's defaults: marks KL,LL,DL,L,
    ''' connect size 1000, widths 100 to 600, unlabelled beams kept under the name KL1). Each beam is given as
    ''' GirderChangeTests.Describe gives it, in order of its line's Y.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class GirderRecognitionTests

        Private Shared Function Convert(ByRef message As String, ParamArray entities As String()) As List(Of FamilyInstance)
            Return GirderChangeTests.Convert(New CADIntoLibIxreVik.GirderChangleForm(), message, entities).
                OrderBy(Function(b) CType(b.Location, LocationCurve).Curve.GetEndPoint(0).Y).ToList()
        End Function

        ''' <summary>Two parallel lines at w apart, their centre line at y, from x1 to x2.</summary>
        Private Shared Function Edges(y As Double, w As Double, x1 As Double, x2 As Double) As String
            Return MepDrawing.DxfLine("BEAM", x1, y - w / 2, x2, y - w / 2) & MepDrawing.DxfLine("BEAM", x1, y + w / 2, x2, y + w / 2)
        End Function

        ''' <summary>Edges broken by a gap up to the connect size (a column) join into one beam over both spans; a wider
        ''' gap ends the beam, and the piece beyond it, which no label names, becomes a beam of the default name whose
        ''' height is unknown.</summary>
        <Test>
        Public Sub EdgesJoinAcrossGapsUpToTheConnectSizeOnly()
            Dim message As String = Nothing
            Dim beams = Convert(message, Edges(0, 300, 200, 5800), Edges(0, 300, 6200, 11800), MepDrawing.DxfText("BEAM_TEXT", 5000, 300, "KL2(2) 300x600"),
                              Edges(3000, 250, 0, 2000), Edges(3000, 250, 3500, 5500), MepDrawing.DxfText("BEAM_TEXT", 300, 3250, "L1 250x500"))
            Assert.That(message, Does.StartWith("成功识别3个梁"))
            Assert.That(beams.Select(AddressOf GirderChangeTests.Describe),
                        [Is].EqualTo({"KL2(2)(300x600) 300x600 (200,0),(11800,0) F2", "L1(250x500) 250x500 (0,3000),(2000,3000) F2",
                                      "KL1(250x10) 250x10 (3500,3000),(5500,3000) F2"}))
        End Sub

        ''' <summary>A label names the edges along it only when it starts with a listed mark and its width is their
        ''' spacing; a name-only label takes the size of a sized label of the same name; the others leave their beam
        ''' unnamed.</summary>
        <Test>
        Public Sub ALabelNamesTheEdgesOnlyWithAListedMarkAndTheirWidth()
            Dim message As String = Nothing
            Dim beams = Convert(message, Edges(0, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 300, "KL3 300x600"),
                              Edges(3000, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 3300, "KL3"),
                              Edges(6000, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 6300, "Z1 300x600"),
                              Edges(9000, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 9300, "KL4 250x500"))
            Assert.That(message, Does.StartWith("成功识别4个梁"))
            Assert.That(beams.Select(AddressOf GirderChangeTests.Describe),
                        [Is].EqualTo({"KL3(300x600) 300x600 (200,0),(5800,0) F2", "KL3(300x600) 300x600 (200,3000),(5800,3000) F2",
                                      "KL1(300x10) 300x10 (200,6000),(5800,6000) F2", "KL1(300x10) 300x10 (200,9000),(5800,9000) F2"}))
        End Sub

        ''' <summary>A label far from its beam names it through a leader that starts at the label and ends on the beam,
        ''' and the elevation written under the label sets the beam's offset; the same label with no leader names
        ''' nothing.</summary>
        <Test>
        Public Sub AFarLabelNamesItsBeamThroughALeaderAndItsElevationSetsTheOffset()
            Dim message As String = Nothing
            Dim beams = Convert(message, Edges(0, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 2000, "KL5 300x600"),
                              MepDrawing.DxfLine("BEAM_TEXT", 2500, 1950, 2500, 100), MepDrawing.DxfText("BEAM_TEXT", 2000, 1600, "(-0.100)"),
                              Edges(6000, 300, 200, 5800), MepDrawing.DxfText("BEAM_TEXT", 2000, 8000, "KL6 300x600"))
            Assert.That(beams.Select(AddressOf GirderChangeTests.Describe),
                        [Is].EqualTo({"KL5(300x600) 300x600 (200,0),(5800,0) F2", "KL1(300x10) 300x10 (200,6000),(5800,6000) F2"}))
            Assert.That(RevitLibIxreVik.RevitVersionClass.GetElemParameter(beams(0), "起点标高偏移").AsDouble() * 304.8, [Is].EqualTo(-100).Within(0.01))
            Assert.That(RevitLibIxreVik.RevitVersionClass.GetElemParameter(beams(1), "起点标高偏移").AsDouble(), [Is].EqualTo(0))
        End Sub

        ''' <summary>Two concentric arcs at the label's width apart (a label with a leader) make an arc beam on their middle arc.</summary>
        <Test>
        Public Sub ConcentricArcsBecomeAnArcBeamOnTheirMiddleArc()
            Dim message As String = Nothing
            Dim arc = Function(r As Double) String.Format("0\nARC\n8\nBEAM\n10\n1000\n20\n1000\n30\n0\n40\n{0}\n50\n0\n51\n90\n", r)
            Dim beams = Convert(message, arc(4850), arc(5150), MepDrawing.DxfText("BEAM_TEXT", 7000, 7000, "KL7 300x600"),
                                MepDrawing.DxfLine("BEAM_TEXT", 7000, 6950, 4536, 4536))
            Assert.That(message, Does.StartWith("成功识别1个梁"))
            Assert.That(beams.Select(AddressOf GirderChangeTests.Describe), [Is].EqualTo({"KL7(300x600) 300x600 (6000,1000),(1000,6000) F2"}))
            Assert.That(TypeOf CType(beams.Single().Location, LocationCurve).Curve Is Arc, [Is].True)
        End Sub
    End Class
End Namespace
