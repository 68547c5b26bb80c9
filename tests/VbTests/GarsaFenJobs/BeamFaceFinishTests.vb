Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 楼层装饰 (DecorateLCZS, 梁侧装饰) and 梁保温 (DecorateLBW; no licence check): what the window's event runs for
''' 手工绘制 (Decorate.NewLines, then Decorate.NewLinesEnded once the user has sketched detail lines): a finish wall of the
''' chosen type along the side of the beam of the plan's storey that the line follows, as high as the beam.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BeamFaceFinishTests
    ' Decorate.lczsClassid and Decorate.lbwClassid
    <TestCase(10009, "梁侧装饰"), TestCase(10017, "梁保温")>
    Public Sub BeamFace_ASketchedLineAlongABeamSideGivesAFinishAsHighAsTheBeam(classId As Integer, kind As String)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="6000,0,3000">
                    <Param builtIn="STRUCTURAL_BEAM_END0_ELEVATION" type="Length" value="0"/>
                    <Param builtIn="STRUCTURAL_BEAM_END1_ELEVATION" type="Length" value="0"/>
                </Beam>
                <WallType id="13" name="梁面20" width="20"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        Dim finish = doc.GetElement(New ElementId(13))
                        RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("装饰构件", doc))
                        RevitDBOClass.SetPropertyValue(finish, "构件类型", kind, doc)
                        Dim beam = doc.GetElement(New ElementId(20))
                        RevitDBOClass.AddProperty(beam, RevitDBOClass.GetEntity("框架梁", doc))
                        RevitDBOClass.SetPropertyValue(beam, "构件类型", "框架梁", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, classId), [Is].True)
        Decorate.m_TypeId = New ElementId(13)
        Decorate.m_drawType = DrawType.Manual
        Assert.That(Decorate.NewLines(True), [Is].True)
        ' the user sketches a detail line along the beam's south side; the line updater records it
        Change(doc, Sub() Decorate.m_LineIds.Add(doc.Create.NewDetailCurve(plan, Line.CreateBound(New XYZ(1000 * Mm, -150 * Mm, 3000 * Mm), New XYZ(5000 * Mm, -150 * Mm, 3000 * Mm))).Id))
        Using boxes As New MessageBoxWatcher(Windows.Forms.DialogResult.No)
            Decorate.NewLinesEnded()
        End Using
        Dim walls = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList()
        Assert.That(walls.Count, [Is].EqualTo(1))
        ' under the beam (300 x 600, its top at F2): from the storey below, 2400 up, 600 high, along the line
        Dim w = walls(0)
        Assert.That(w.GetTypeId().IntegerValue, [Is].EqualTo(13))
        Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId().IntegerValue, [Is].EqualTo(2))
        Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() / Mm, [Is].EqualTo(2400).Within(0.5))
        Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(600).Within(0.5))
        Dim c = CType(w.Location, LocationCurve).Curve
        Assert.That({c.GetEndPoint(0).X / Mm, c.GetEndPoint(0).Y / Mm, c.GetEndPoint(1).X / Mm, c.GetEndPoint(1).Y / Mm}, [Is].EqualTo({1000, -150, 5000, -150}).Within(0.5))
        Assert.That(RevitDBOClass.GetProperValue(w, doc, "构件类型"), [Is].EqualTo(kind))
        ' the sketched line is gone
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).ToElements(), [Is].Empty)
    End Sub
End Class
