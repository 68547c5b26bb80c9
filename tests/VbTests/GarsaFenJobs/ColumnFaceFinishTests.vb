Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 柱面 (DecorateZM, no licence check; 柱保温, DecorateZBW, takes the same path with its own class name), on the
''' add-in's shipped property classes: the command's window lists the finish types of the class, and its 选柱布置 hands
''' the event (Decorate.NewZMForColumn) the picked column: a finish wall of the chosen type along each side of it, from
''' the column's base to its top; placing again replaces the column's finishes of that kind.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ColumnFaceFinishTests
    <Test>
    Public Sub ColumnFace_EachSideOfThePickedColumnGetsAFinishAndAgainReplacesThem()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="600x400"><Param name="b" type="Length" value="600"/><Param name="h" type="Length" value="400"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <WallType id="13" name="柱面20" width="20"/>
                <TextNoteType id="30" name="3.5mm"/>
            </Model>)
        ShippedPropertyClasses(doc)
        ' the finish type as the window's 新建 makes it (a wall type of the 独立柱面 class), from the column's base to its top
        Change(doc, Sub()
                        Dim finish = doc.GetElement(New ElementId(13))
                        RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("独立柱面", doc))
                        RevitDBOClass.SetPropertyValue(finish, "底高度", "同柱底", doc)
                        RevitDBOClass.SetPropertyValue(finish, "顶高度", "同柱顶", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Dim finishes = Function() New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList()
        For Each round In {1, 2}
            Using boxes As New MessageBoxWatcher()
                Try
                    Assert.That(New DecorateZM().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                    Dim form = OpenFormsNow().OfType(Of DecorateForm)().Single()
                    Assert.That(form.m_TypeIdColl.Contains("柱面20"), [Is].True)
                    ' 选柱布置, the column picked
                    ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(11)})
                    form.Button2.PerformClick()
                Finally
                    For Each f In OpenFormsNow().OfType(Of DecorateForm)().ToList()
                        f.Close()
                    Next
                End Try
                Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}), "round " & round)
            End Using
        Next
        Dim walls = finishes()
        Assert.That(walls.Count, [Is].EqualTo(4))
        ' along the column's four sides (600 x 400 about the origin), full height
        Dim ends = Function(w As Wall) String.Join(";", {CType(w.Location, LocationCurve).Curve.GetEndPoint(0), CType(w.Location, LocationCurve).Curve.GetEndPoint(1)}.
                                                            Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)).OrderBy(Function(s) s, StringComparer.Ordinal))
        Assert.That(walls.Select(ends), [Is].EquivalentTo({"-300,-200;300,-200", "300,-200;300,200", "-300,200;300,200", "-300,-200;-300,200"}))
        For Each w In walls
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(3000).Within(0.5))
            Assert.That(RevitDBOClass.GetProperValue(w, doc, "构件类型"), [Is].EqualTo("独立柱面"))
        Next
    End Sub
End Class
