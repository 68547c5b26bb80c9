Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 圈梁 (BeamAutoQL), behind its licence check: what the command runs once the check has passed (its window's
''' Init), then the window's 按楼层布置 with its default settings (方式1: a wall higher than 4 m gets a ring beam at half
''' its height), the storey chosen in its storey list: a plain (not structural) wall 4.5 m high gets a ring beam as wide
''' and as high as the wall along it.
''' The ring beam family is the one the add-in ships (RFA\2019\CX圈梁.rfa), which the window's Init loads.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RingBeamTests
    <Test>
    Public Sub RingBeam_APlainWallHigherThan4mGetsARingBeamAtHalfItsHeight()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="4500"><Line from="0,0,0" to="6000,0,0"/></Wall>
            </Model>)
        ' the program's property sets this job reads: the ring beam's, and the project data set where the rules are kept
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        FuncIxreVik.PubModule.doc = doc   ' what the add-in's start hands the shared handlers for the open document

        Dim form As New AutoQLForm()
        Using boxes As New MessageBoxWatcher()
            Try
                Assert.That(form.Init(doc), [Is].True)
                form.Show()
                Using levels As New ModalFormDriver(Of SelectLevelForm)(Sub(f)
                                                                             f.FloorList.SetItemChecked(0, True)
                                                                             CType(f.Controls.Find("BtnOk", True).Single(), Windows.Forms.Button).PerformClick()
                                                                         End Sub)
                    CType(form.Controls.Find("BtnOk", True).Single(), Windows.Forms.Button).PerformClick()
                    Assert.That(levels.Seen, [Is].True)
                    If levels.Failure IsNot Nothing Then Throw levels.Failure
                End Using
            Finally
                form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim beams = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Cast(Of FamilyInstance)().ToList()
        Assert.That(beams.Select(Function(s) s.Symbol.Name), [Is].EqualTo({"QL(200x200)"}))
        Dim line = CType(beams(0).Location, LocationCurve).Curve
        Assert.That({line.GetEndPoint(0), line.GetEndPoint(1)}.Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm) & "," & Math.Round(p.Z / Mm)),
                    [Is].EquivalentTo({"0,0,2250", "6000,0,2250"}))
    End Sub

    ''' <summary>The rules as the data export reads them (GetRule's keyed form), set back: the window's settings
    ''' stay the settings.</summary>
    <Test>
    Public Sub RingBeam_RulesSetBackKeepTheWindowSettings()
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        ShippedPropertyClasses(doc)
        Dim data As DataSaveInDataStorage = Nothing
        Change(doc, Sub()
                        data = New DataSaveInDataStorage(doc)
                        data.SetPropertyValue("布置圈梁0", "0,200,-1,-1,200,1")
                        data.SetPropertyValue("圈梁规则", "1,False,4,半高,200,4,3,200")
                    End Sub)
        Dim rules As List(Of BeamQLRuleData) = Nothing
        Dim pdic As Dictionary(Of String, Dictionary(Of String, String)) = Nothing
        AutoQLForm.GetRule(data, "", rules)
        AutoQLForm.GetRule(data, pdic)
        AutoQLForm.SetQlRule(doc, data, rules, pdic)
        Assert.That(data.GetProperValue("圈梁规则"), [Is].EqualTo("1,False,4,半高,200,4,3,200"))
    End Sub
End Class
