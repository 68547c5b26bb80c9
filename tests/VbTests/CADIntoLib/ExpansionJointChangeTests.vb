Imports Autodesk.Revit.DB
Imports NUnit.Framework

Namespace CADIntoLibTests

    ''' <summary>
    ''' 分隔缝 (069 ExpansionJointChangeFrm, opened by ExpansionJointChangeCmd once its licence check has passed): 一键转化
    ''' (ChangZD) gathers the lines of the joint layers into the preview (ExpansionJointPreviewFrm); its 转化 cuts each line
    ''' to the slabs of the plan's level (RebarChange.ExpansionJointIdentify) and draws each piece as a joint of the type
    ''' chosen for the layer, its ends at the slab's height there.
    ''' </summary>
    <TestFixture, Apartment(Threading.ApartmentState.STA)>
    Public Class ExpansionJointChangeTests

        ''' <summary>
        ''' The plan with a joint family (道路胀缝) and a 10 m × 5 m slab on F1 (its shape, when heights are given, raised to
        ''' them at its corners (0,0), (10000,0), (10000,5000), (0,5000), its edges the shape's creases), the drawing's lines
        ''' on layer JOINT linked; the form opened on that layer converts (一键转化), the joint type is chosen for the layer
        ''' in the preview's grid, and the preview converts (转化). Gives each joint as "type (end),(end) start/end offset"
        ''' in mm.
        ''' </summary>
        Private Shared Function Convert(expected As String, heights As Double(), ParamArray entities As String()) As List(Of String)
            Return ConvertOn(expected, heights, Nothing, entities)
        End Function

        ''' <summary>The same, with a second flat slab on the first's outline at the offset given (mm), when one is.</summary>
        Private Shared Function ConvertOn(expected As String, heights As Double(), secondOffset As Double?, ParamArray entities As String()) As List(Of String)
            Dim drawing As New MepDrawing({<Family id="9" name="道路胀缝" category="OST_StructuralFraming"><Symbol id="10" name="道路胀缝"/></Family>,
                                           <FloorType id="7" name="道面" thickness="400"/>,
                                           <Floor id="8" type="7" level="2" offset="0">
                                               <Line from="0,0,0" to="10000,0,0"/><Line from="10000,0,0" to="10000,5000,0"/>
                                               <Line from="10000,5000,0" to="0,5000,0"/><Line from="0,5000,0" to="0,0,0"/>
                                           </Floor>}.Concat(If(secondOffset.HasValue,
                                           {<Floor id="11" type="7" level="2" offset=<%= secondOffset.Value %>>
                                                <Line from="0,0,0" to="10000,0,0"/><Line from="10000,0,0" to="10000,5000,0"/>
                                                <Line from="10000,5000,0" to="0,5000,0"/><Line from="0,5000,0" to="0,0,0"/>
                                            </Floor>}, New XElement() {})))
            If heights IsNot Nothing Then
                Using t As New Transaction(drawing.Doc, "修改子图元")
                    t.Start()
                    Dim editor = CType(drawing.Doc.GetElement(New ElementId(8)), Floor).SlabShapeEditor
                    Dim corners = {New XYZ(0, 0, heights(0)), New XYZ(10000, 0, heights(1)), New XYZ(10000, 5000, heights(2)), New XYZ(0, 5000, heights(3))}.
                        Select(Function(p) editor.DrawPoint(p / 304.8)).ToList()
                    For i = 0 To 3
                        editor.DrawSplitLine(corners(i), corners((i + 1) Mod 4))
                    Next
                    t.Commit()
                End Using
            End If
            drawing.Link(entities)
            FuncIxreVik.RevitDwgClass.m_commandData = CADIntoLibIxreVik.PubModule.commandData
            Using form As New CADIntoLibIxreVik.ExpansionJointChangeFrm(), boxes As New MessageBoxWatcher()
                form.m_doc = drawing.Doc
                form.Init(New Collection From {drawing.Layer("JOINT")}, drawing.Layers)
                form.Show()
                Assert.That(form.ChangZD(), [Is].True)
                Using preview = OpenFormsNow().OfType(Of CADIntoLibIxreVik.ExpansionJointPreviewFrm)().Single()
                    ' the user picks the joint type of the layer's row in the preview's grid
                    For Each row As RebarChange.LayerDataClass In CType(Control(Of DevExpress.XtraGrid.GridControl)(preview, "GridControl1").DataSource, IEnumerable)
                        row.ExpansionJointName = "道路胀缝"
                    Next
                    Control(Of Button)(preview, "btn_change").PerformClick()
                End Using
                Assert.That(boxes.Texts, Has.Some.StartsWith(expected))
            End Using
            ' the check list the preview opens on what it could not place
            For Each f In OpenFormsNow().OfType(Of CADIntoLibIxreVik.InspectForm)().ToList()
                f.Close()
            Next
            Return drawing.Elements(Of FamilyInstance)().Select(Function(j) drawing.Doc.GetElement(j.GetTypeId()).Name & " " &
                String.Join(",", {0, 1}.Select(Function(i) CType(j.Location, LocationCurve).Curve.GetEndPoint(i)).
                    Select(Function(p) $"({Math.Round(p.X * 304.8)},{Math.Round(p.Y * 304.8)})")) & " " &
                String.Join("/", {"起点标高偏移", "终点标高偏移"}.Select(Function(n) Math.Round(j.LookupParameter(n).AsDouble() * 304.8)))).OrderBy(Function(s) s).ToList()
        End Function

        ''' <summary>A control of the window (its designer's Friend field).</summary>
        Private Shared Function Control(Of T)(form As Form, name As String) As T
            Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form), T)
        End Function

        ''' <summary>A joint line across the slab becomes a joint between the slab's edges; a line off the slab gives none.</summary>
        <Test>
        Public Sub AJointLineIsCutToTheSlabAndDrawnAsAJoint()
            Dim joints = Convert("成功识别1个分隔缝", Nothing,
                                 MepDrawing.DxfLine("JOINT", 5000, -1000, 5000, 6000), MepDrawing.DxfLine("JOINT", 20000, 0, 25000, 0))
            Assert.That(joints, [Is].EqualTo({"道路胀缝 (5000,0),(5000,5000) 0/0"}))
        End Sub

        ''' <summary>On a slab whose shape is raised, each end of a joint takes the height of the slab's edge there (between
        ''' the heights at the edge's ends).</summary>
        <Test>
        Public Sub AJointOnARaisedSlabTakesTheSlabsHeightAtItsEnds()
            Dim joints = Convert("成功识别1个分隔缝", {100, 300, 700, 500},
                                 MepDrawing.DxfLine("JOINT", 5000, -1000, 5000, 6000))
            Assert.That(joints, [Is].EqualTo({"道路胀缝 (5000,0),(5000,5000) 200/600"}))
        End Sub

        ''' <summary>Of two flat slabs on one outline, the higher is kept: the joint takes its height.</summary>
        <Test>
        Public Sub OfTwoOverlappingFlatSlabsTheJointTakesTheHigher()
            Dim joints = ConvertOn("成功识别", Nothing, 300, MepDrawing.DxfLine("JOINT", 5000, -1000, 5000, 6000))
            Assert.That(joints, [Is].EqualTo({"道路胀缝 (5000,0),(5000,5000) 300/300"}))
        End Sub
    End Class
End Namespace
