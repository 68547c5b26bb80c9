Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's finishes placed by storey (按楼层布置, no licence check): 外墙防水 (DecorateWQFS: Decorate.NewOutWallFS), 外墙面
''' (DecorateWQM, behind its check: the automatic window's choice handed to Decorate.NewWQM) and 建筑面积 (DecorateJZMJ:
''' Decorate.NewBuildingAreaLines), each as its window's event runs it once the storey is chosen.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class StoreyFinishTests
    ''' <summary>A 6000x4000 storey outline of four 200 mm walls on F1 (3000 high; wall 8 of 砖, the others of 砼), and
    ''' the finish types: 13 (防水), 14 (外墙面 for all walls), 15 (外墙面 for 砖), 17 (a filled-region type).</summary>
    Private Shared Function Model(ParamArray finishValues() As String) As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,0,0" to="6000,4000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,4000,0" to="0,4000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="0,0,0"/></Wall>
                <WallType id="13" name="防水3" width="3"/>
                <WallType id="14" name="面砖通用" width="20"/>
                <WallType id="15" name="面砖砖墙" width="20"/>
                <FilledRegionType id="17" name="建筑面积"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {13, 14, 15, 17}
                            Dim finish = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("装饰构件", doc))
                            For i = 0 To finishValues.Length - 1 Step 2
                                RevitDBOClass.SetPropertyValue(finish, finishValues(i), finishValues(i + 1), doc)
                            Next
                        Next
                        RevitDBOClass.SetPropertyValue(doc.GetElement(New ElementId(14)), "依附墙体材质", "所有墙体通用", doc)
                        RevitDBOClass.SetPropertyValue(doc.GetElement(New ElementId(15)), "依附墙体材质", "砖", doc)
                        For Each id In {5, 6, 7, 8}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("砼外墙", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "砼外墙", doc)
                            RevitDBOClass.SetPropertyValue(e, "墙体材质", If(id = 8, "砖", "砼"), doc)
                        Next
                    End Sub)
        Return doc
    End Function

    ''' <summary>Decorate.Init for the class on the F1 plan, and the chosen type.</summary>
    Private Shared Function Storeys(doc As Document, classId As Integer, typeId As Integer) As List(Of Level)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, classId), [Is].True)
        Decorate.m_TypeId = New ElementId(typeId)
        Decorate.m_drawType = DrawType.ForLevels
        Return New List(Of Level) From {CType(doc.GetElement(New ElementId(2)), Level)}
    End Function

    Private Shared Function Placed(doc As Document, typeId As Integer) As List(Of Wall)
        Return New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.GetTypeId().IntegerValue = typeId).ToList()
    End Function

    Private Shared Function Ends(w As Wall) As String
        Dim c = CType(w.Location, LocationCurve).Curve
        Return String.Join(";", {c.GetEndPoint(0), c.GetEndPoint(1)}.Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)))
    End Function

    <Test>
    Public Sub OuterWaterproofing_LinesTheStoreysOuterOutlineAtTheWallsHeight()
        Dim doc = Model("构件类型", "外墙防水")
        Dim levels = Storeys(doc, Decorate.wqfsClassid, 13)
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made As List(Of Element)
        Using boxes As New MessageBoxWatcher()
            made = Decorate.NewOutWallFS(levels, crs)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Assert.That(crs, [Is].Empty)
        Dim walls = Placed(doc, 13)
        Assert.That(made.Select(Function(e) e.Id), [Is].EquivalentTo(walls.Select(Function(e) e.Id)))
        Assert.That(walls.Select(AddressOf Ends), [Is].EquivalentTo({"-100,-100;6100,-100", "6100,-100;6100,4100", "6100,4100;-100,4100", "-100,4100;-100,-100"}))
        Assert.That(walls.Select(Function(w) Math.Round(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm)).Distinct(), [Is].EqualTo({3000}))
    End Sub

    <Test>
    Public Sub OuterFacing_EachWallTakesTheTypeOfItsMaterialElseTheCommonOne()
        Dim doc = Model("构件类型", "外墙面", "底高度", "同墙底", "顶高度", "同墙顶")
        Dim levels = Storeys(doc, Decorate.wqmClassid, 14)
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        ' what the automatic window (AutoWqmForm) hands on: the storey and the types ticked
        Decorate.NewWQM(levels, {doc.GetElement(New ElementId(14)), doc.GetElement(New ElementId(15))}.ToList(), crs)
        Assert.That(crs, [Is].Empty)
        Assert.That(Placed(doc, 14).Select(AddressOf Ends), [Is].EquivalentTo({"-100,-100;6100,-100", "6100,-100;6100,4100", "6100,4100;-100,4100"}))
        Assert.That(Placed(doc, 15).Select(AddressOf Ends), [Is].EqualTo({"-100,4100;-100,-100"}))
    End Sub

    <Test>
    Public Sub BuildingArea_FillsTheStoreysOuterOutlineWithARegionOfTheType()
        Dim doc = Model("构件类型", "建筑面积")
        Dim levels = Storeys(doc, Decorate.jzmjClassid, 17)
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Decorate.NewBuildingAreaLines(levels, crs)
        Assert.That(crs, [Is].Empty)
        Dim regions = New FilteredElementCollector(doc).OfClass(GetType(FilledRegion)).Cast(Of FilledRegion)().ToList()
        Assert.That(regions.Count, [Is].EqualTo(1))
        Assert.That(regions(0).GetTypeId().IntegerValue, [Is].EqualTo(17))
        Assert.That(regions(0).OwnerViewId.IntegerValue, [Is].EqualTo(22))
        ' the outline (6200 x 4200), its sketched lines deleted
        Dim box = regions(0).BoundingBox(Nothing)
        Assert.That({box.Min.X / Mm, box.Min.Y / Mm, box.Max.X / Mm, box.Max.Y / Mm}, [Is].EqualTo({-100, -100, 6100, 4100}).Within(1))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).ToElements(), [Is].Empty)
    End Sub
End Class
