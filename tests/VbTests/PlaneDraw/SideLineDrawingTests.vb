Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's DrawSideLineClass (边线绘制; not in the ribbon's TabConfiguration.xml): the window's handler puts a sketch
''' plane on the chosen floor's level and posts the host's line command; each line the user then draws is handed back
''' by AnnotationUpdater and given the red "CX-边界线" line style.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SideLineDrawingTests
    <Test>
    Public Sub LinesDrawnOnTheChosenLevel_GetTheBoundaryLineStyle()
        Dim doc = Open(<Model version="2019">
                           <ViewPlan id="21" name="F2" level="12"/>
                           <Level id="11" name="F1" elevation="0"/>
                           <Level id="12" name="F2" elevation="3000"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each i In {11, 12}
                            RevitDBOClass.AddProperty(doc.GetElement(New ElementId(i)), RevitDBOClass.GetEntity("楼层属性", doc))
                            RevitDBOClass.SetPropertyValue(doc.GetElement(New ElementId(i)), "楼层编号", (i - 10).ToString(), doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New DrawSideLineClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim frm = OpenFormsNow().OfType(Of DrawSideLine)().Single()
        Try
            Assert.That(frm.ComBox_Level.SelectedItem, [Is].EqualTo("F2"))
            frm.BtnLev.Checked = True
            frm.Drawbtn.PerformClick()
        Finally
            frm.Close()
        End Try

        Assert.That(ui.PostedCommands.Single().Id, [Is].EqualTo(CInt(PostableCommand.Line)))
        Assert.That(doc.ActiveView.SketchPlane.GetPlane().Origin.Z * 304.8, [Is].EqualTo(3000).Within(0.001))
        ' the user draws a line with the posted command; the host runs the updater on its addition
        Dim drawn As ModelCurve = Nothing
        Change(doc, Sub()
                        drawn = doc.Create.NewModelCurve(Line.CreateBound(New XYZ(0, 0, 3000 / 304.8), New XYZ(10, 0, 3000 / 304.8)), doc.ActiveView.SketchPlane)
                        AnnotationUpdater.annotationUpdater.Execute(New UpdaterData(doc, {drawn.Id}, Nothing, Nothing))
                    End Sub)
        AnnotationUpdater.TestDrawLine = Nothing

        Dim style = CType(drawn.LineStyle, GraphicsStyle)
        Assert.That(style.GraphicsStyleCategory.Name, [Is].EqualTo("CX-边界线"))
        Assert.That(style.GraphicsStyleCategory.LineColor.Red, [Is].EqualTo(255))
    End Sub
End Class
