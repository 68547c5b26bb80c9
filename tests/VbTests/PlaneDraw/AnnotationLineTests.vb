Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's CommentlinesClass (注释线; not in the ribbon's TabConfiguration.xml): between two points picked in a floor
''' plan a CX_注释线 line is placed in the view, flat on the plan's level, carrying the text asked for, positioned at
''' the line's middle.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AnnotationLineTests
    <Test>
    Public Sub TwoPickedPoints_GetAnAnnotationLineWithTheTextAtItsMiddle()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="3000"/>
                           <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                           <ViewPlan id="21" name="F1" level="11" type="25"/>
                       </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim mm = 1 / 304.8
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(0, 0, 0), New XYZ(4000 * mm, 0, 0))

        Using ask As New ModalFormDriver(Of AnnotationLine)(
            Sub(f)
                CType(f.Controls.Find("TextBox1", True).Single(), TextBox).Text = "详见大样"
                CType(f.Controls.Find("OkBtn", True).Single(), Button).PerformClick()
            End Sub), boxes As New MessageBoxWatcher()
            Assert.That(New CommentlinesClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(ask.Seen, [Is].True)
            If ask.Failure IsNot Nothing Then Throw ask.Failure
            Assert.That(boxes.Texts, [Is].Empty)
        End Using

        Dim line = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single()
        ' the add-in's shipped annotation line family (RFA\2019\CX_注释线.rfa), placed in the plan
        Assert.That(line.Symbol.Family.Name, [Is].EqualTo("CX_注释线"))
        Assert.That(line.OwnerViewId.IntegerValue, [Is].EqualTo(21))
        Dim curve = CType(line.Location, LocationCurve).Curve
        Assert.That({curve.GetEndPoint(0).Z, curve.GetEndPoint(1).Z}, [Is].All.EqualTo(3000 * mm).Within(0.000001))
        Assert.That(line.GetParameters("注释内容")(0).AsString(), [Is].EqualTo("详见大样"))
        Assert.That(line.GetParameters("文字定位")(0).AsDouble(), [Is].EqualTo(2000 * mm).Within(0.000001))
    End Sub

    ''' <summary>开洞符号 (OpenHoleClass, in the same file): in a plan the command loads the hole symbol family the add-in
    ''' ships (RFA\2019\CX_开洞符号.rfa), makes its type ready and hands it to the user to place.</summary>
    <Test>
    Public Sub HoleSymbol_TheShippedFamilyIsLoadedAndOfferedForPlacement()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <ViewPlan id="21" name="F1" level="11"/>
                       </Model>)
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)
        Using boxes As New MessageBoxWatcher()
            Assert.That(New OpenHoleClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim offered = ui.ActiveUIDocument.PostedPlacementType
        Assert.That(offered.Name, [Is].EqualTo("CX_开洞符号"))
        Assert.That(CType(offered, FamilySymbol).IsActive, [Is].True)
    End Sub
End Class
