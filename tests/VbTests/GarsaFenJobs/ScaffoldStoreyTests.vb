Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 集水井 (DecorateJSJ, no licence check; its type is of the class 外墙脚手架): what the window's event runs for
''' 按楼层布置 (Decorate.NewJSJ for the chosen storey): a wall of the type along each side of the storey's outer outline,
''' from the type's 底高度 to the storey's top, its start extension cleared and its base offset set by the host's Chinese
''' parameter names (a host in Chinese, as the program's users run it).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ScaffoldStoreyTests
    <Test>
    Public Sub Scaffold_EachOuterSideOfTheStoreyGetsAWallFromTheTypesBottomHeight()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "revit-model-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/>
                 <Level id="3" name="F2" elevation="3000"/>
                 <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                 <ViewPlan id="22" name="F1" level="2" type="25"/>
                 <WallType id="4" name="200" width="200"/>
                 <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                 <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,0,0" to="6000,4000,0"/></Wall>
                 <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,4000,0" to="0,4000,0"/></Wall>
                 <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="0,0,0"/></Wall>
                 <WallType id="13" name="脚手架" width="10"/>
             </Model>.Save(path)
        Dim app As New Application("2019", LanguageType.Chinese_Simplified)
        Dim ui As New UIApplication(app)
        RevitVersion.Init(app)
        Dim doc = app.OpenDocumentFile(path)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        Dim scaffold = doc.GetElement(New ElementId(13))
                        RevitDBOClass.AddProperty(scaffold, RevitDBOClass.GetEntity("外墙脚手架", doc))
                        RevitDBOClass.SetPropertyValue(scaffold, "构件类型", "外墙脚手架", doc)
                        RevitDBOClass.SetPropertyValue(scaffold, "底高度", "500", doc)
                        RevitDBOClass.SetPropertyValue(scaffold, "顶高度", "同层高", doc)
                        For Each id In {5, 6, 7, 8}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("砼外墙", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "砼外墙", doc)
                        Next
                    End Sub)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, Decorate.jsjClassid), [Is].True)
        Decorate.m_TypeId = New ElementId(13)
        Decorate.m_drawType = DrawType.ForLevels
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made = Decorate.NewJSJ(New List(Of Level) From {CType(doc.GetElement(New ElementId(2)), Level)}, crs)
        Assert.That(crs, [Is].Empty)
        Dim walls = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.GetTypeId().IntegerValue = 13).ToList()
        Assert.That(made.Select(Function(e) e.Id), [Is].EquivalentTo(walls.Select(Function(e) e.Id)))
        Dim ends = Function(w As Wall) String.Join(";", {CType(w.Location, LocationCurve).Curve.GetEndPoint(0), CType(w.Location, LocationCurve).Curve.GetEndPoint(1)}.
                                                            Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)))
        ' along the outline's outer faces (200 mm walls about 6000 x 4000), 500 up, to the storey's top
        Assert.That(walls.Select(ends), [Is].EquivalentTo({"-100,-100;6100,-100", "6100,-100;6100,4100", "6100,4100;-100,4100", "-100,4100;-100,-100"}))
        For Each w In walls
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() / Mm, [Is].EqualTo(500).Within(0.5))
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(2500).Within(0.5))
        Next
    End Sub
End Class
