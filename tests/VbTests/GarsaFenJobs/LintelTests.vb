Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 过梁 (BeamAutoGL), behind its licence check: what the command runs once the check has passed (its window's
''' Init), then what the window's 按楼层布置 hands its event (the chosen storey): over each window in a plain (not
''' structural) wall, a lintel as wide as the wall and as high as the first default band gives (a 1000 mm opening: 120
''' mm), the opening's width plus 250 mm bearing each side, its top 120 mm above the opening's head.
''' The lintel family is the one the add-in ships (RFA\2019\CX过梁.rfa), which the window's Init loads.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LintelTests
    <Test>
    Public Sub Lintel_AWindowInAPlainWallGetsALintelOverItsHead()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Family id="6" name="窗" category="OST_Windows">
                    <Symbol id="7" name="C1015"><Param name="宽度" type="Length" value="1000"/><Param name="高度" type="Length" value="1500"/></Symbol>
                </Family>
                <FamilyInstance id="8" symbol="7" level="2" at="3000,0,900" rotation="0" host="5"/>
            </Model>)
        ' the program's property sets this job reads: the lintel's, and the project data set where the rules are kept
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Dim form As New AutoGLForm()
        Using boxes As New MessageBoxWatcher()
            Try
                Assert.That(form.Init(doc), [Is].True)
                ' what 按楼层布置 hands the event once F1 is chosen
                form.m_bPickObject = False
                form.m_selectLevels = New List(Of Level) From {CType(doc.GetElement(New ElementId(2)), Level)}
                form.m_ExEvent.Raise()
            Finally
                form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim lintels = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Cast(Of FamilyInstance)().ToList()
        Assert.That(lintels.Select(Function(s) s.Symbol.Name), [Is].EqualTo({"GL(200x120)"}))
        Dim line = CType(lintels(0).Location, LocationCurve).Curve
        Dim xs = {line.GetEndPoint(0).X, line.GetEndPoint(1).X}.Select(Function(x) Math.Round(x / Mm)).OrderBy(Function(x) x)
        Assert.That(xs, [Is].EqualTo({2250, 3750}))
        Assert.That(line.GetEndPoint(0).Z / Mm, [Is].EqualTo(2520).Within(0.5))
    End Sub

    ''' <summary>Lintel rules set anew (数据导入), fewer than the project holds, are all that stay.</summary>
    <Test>
    Public Sub Lintel_FewerRulesReplaceAllTheStoredOnes()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ShippedPropertyClasses(doc)
        Dim data As DataSaveInDataStorage = Nothing
        Change(doc, Sub() data = New DataSaveInDataStorage(doc))
        Dim rule = Function(min As Integer) New BeamGLRuleData With {.OpeningMin = min, .OpeningMax = min + 1000, .H = 120, .DTL = 250}
        AutoGLForm.SetGLRule(doc, data, New List(Of BeamGLRuleData) From {rule(0), rule(1000)})
        AutoGLForm.SetGLRule(doc, data, New List(Of BeamGLRuleData) From {rule(2000)})
        Dim rules As New List(Of BeamGLRuleData)
        AutoGLForm.GetGlRule(data, Nothing, rules)
        Assert.That(rules.Select(Function(r) r.OpeningMin), [Is].EqualTo({2000}))
    End Sub
End Class
