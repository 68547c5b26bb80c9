Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's 图名 (DrawNameLogoClass) and 图名标记 (CreateDrawingTitleExecute): at the picked point in the plan, the title
''' mark family 图名标记 is placed with the view's name (a hyphen between digits written as ~), the view's scale, and
''' marker lines 4 mm per character plus 10 mm long on either side.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DrawingTitleTests
    ''' <summary>A plan of the given name; the title mark family is the one the add-in ships (RFA\2019\图名标记.rfa), which
    ''' 图名 loads.</summary>
    Private Shared Function PlanWithTitleFamily(viewName As String) As Document
        Return Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="22" name=<%= viewName %> level="2"/>
            </Model>)
    End Function

    Private Shared Function Titles(doc As Document) As List(Of FamilyInstance)
        Return New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
    End Function

    <Test>
    Public Sub DrawingName_PlacesTheTitleWithTheViewsNameAndScale()
        Dim doc = PlanWithTitleFamily("1-5层平面")
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        Change(doc, Sub() plan.Scale = 50)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(3000 * Mm, -2000 * Mm, 0))

        Assert.That(New DrawNameLogoClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Dim title = Titles(doc).Single()
        Assert.That(title.Symbol.Name, [Is].EqualTo("图名标记"))
        Assert.That(title.OwnerViewId.IntegerValue, [Is].EqualTo(22))
        Dim at = CType(title.Location, LocationPoint).Point
        Assert.That({Math.Round(at.X / Mm), Math.Round(at.Y / Mm)}, [Is].EqualTo({3000, -2000}))
        Assert.That(title.LookupParameter("图名注释").AsString(), [Is].EqualTo("1~5层平面"))
        Assert.That(title.LookupParameter("比例").AsString(), [Is].EqualTo("1 : 50"))
        ' 6 characters: 6 × 4 + 10 = 34 mm
        Assert.That(title.LookupParameter("左侧标记线长度").AsDouble() / Mm, [Is].EqualTo(34).Within(0.001))
        Assert.That(title.LookupParameter("右侧标记线长度").AsDouble() / Mm, [Is].EqualTo(34).Within(0.001))
        ' the plan had no work plane for the pick: one is made through its origin
        Assert.That(plan.SketchPlane, [Is].Not.Null)
    End Sub

    <Test>
    Public Sub DrawingTitleMark_PlacesTheTitleWithAnInactiveSymbolAndKeepsALettersHyphen()
        Dim doc = PlanWithTitleFamily("B-2区二层平面")
        ' 图名标记 places the family that is in the project: the shipped one, as 图名 loads it (its type not yet active)
        Dim file = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DrawNameLogoClass).Assembly.Location), "RFA", "2019", "图名标记.rfa")
        Change(doc, Sub() doc.LoadFamily(file, Nothing))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 * Mm, 500 * Mm, 0))

        Assert.That(New CreateDrawingTitleExecute().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Dim title = Titles(doc).Single()
        Assert.That(title.Symbol.IsActive, [Is].True)
        Assert.That(title.OwnerViewId.IntegerValue, [Is].EqualTo(22))
        Assert.That(title.LookupParameter("图名注释").AsString(), [Is].EqualTo("B-2区二层平面"))
        Assert.That(title.LookupParameter("比例").AsString(), [Is].EqualTo("1 : 100"))
        ' 8 characters: 8 × 4 + 10 = 42 mm
        Assert.That(title.LookupParameter("左侧标记线长度").AsDouble() / Mm, [Is].EqualTo(42).Within(0.001))
    End Sub
End Class
