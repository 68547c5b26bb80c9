Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 窗台 (OtherAutoCT), behind its licence check: what the command runs once the check has passed (its window's
''' Init), then what the window's 按楼层布置 hands its event (the chosen storey): under each window in a plain (not
''' structural) wall, a sill beam as wide and as high as the wall (the default rule), the window's width plus 250 mm each
''' side, at the window's sill.
''' The sill family is the one the add-in ships (RFA\2019\CX窗台.rfa), which the window's Init loads.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WindowSillTests
    <Test>
    Public Sub WindowSill_AWindowInAPlainWallGetsASillBeamUnderIt()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Family id="6" name="窗" category="OST_Windows">
                    <Symbol id="7" name="C0915"><Param name="宽度" type="Length" value="900"/><Param name="高度" type="Length" value="1500"/></Symbol>
                </Family>
                <FamilyInstance id="8" symbol="7" level="2" at="3000,0,900" rotation="0" host="5"/>
            </Model>)
        ' the program's property sets this job reads: the sill's, and the project data set where the rules are kept
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Dim form As New AutoCTForm()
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
        Dim sills = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Cast(Of FamilyInstance)().ToList()
        Assert.That(sills.Select(Function(s) s.Symbol.Name), [Is].EqualTo({"CT(200x200)"}))
        Dim line = CType(sills(0).Location, LocationCurve).Curve
        Dim xs = {line.GetEndPoint(0).X, line.GetEndPoint(1).X}.Select(Function(x) Math.Round(x / Mm)).OrderBy(Function(x) x)
        Assert.That(xs, [Is].EqualTo({2300, 3700}))
        Assert.That(line.GetEndPoint(0).Z / Mm, [Is].EqualTo(900).Within(0.5))
    End Sub

    ''' <summary>Sill rules set anew (数据导入), fewer than the project holds, are all that stay.</summary>
    <Test>
    Public Sub WindowSill_FewerRulesReplaceAllTheStoredOnes()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ShippedPropertyClasses(doc)
        Dim data As DataSaveInDataStorage = Nothing
        Change(doc, Sub() data = New DataSaveInDataStorage(doc))
        Dim rule = Function(min As Integer) New BeamCTRuleData With {.OpeningMin = min, .OpeningMax = min + 1000, .H = -1, .DTL = 250}
        AutoCTForm.SetCTRule(doc, data, New List(Of BeamCTRuleData) From {rule(0), rule(1000)})
        AutoCTForm.SetCTRule(doc, data, New List(Of BeamCTRuleData) From {rule(2000)})
        Dim rules As New List(Of BeamCTRuleData)
        AutoCTForm.GetCTRule(data, rules)
        Assert.That(rules.Select(Function(r) r.OpeningMin), [Is].EqualTo({2000}))
    End Sub
End Class
