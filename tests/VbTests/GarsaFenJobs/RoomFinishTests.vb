Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's finishes placed by room (选房间绘制), behind the licence check of 天棚/踢脚线/内墙面 (DecorateTP, DecorateTJX,
''' DecorateNQM: Decorate.Init for the class, then what the window's event runs for the picked rooms,
''' Decorate.NewDecorateElemForRoom) and behind no check for 电梯井壁 (DecorateDTJB: from the command, whose window lists the
''' lining types and hands 选房间绘制 to its event). The project's property classes are the add-in's shipped ones. 墙裙 (DecorateQQ) takes 内墙面's room
''' loop and 踢脚线's height rule, so these tests cover it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RoomFinishTests
    ''' <summary>A 3800x2800 room on F1 inside four 200 mm walls (3000 high; wall 8 is a brick wall, the others
    ''' concrete), a 120 mm slab on F2 over it, a 30 mm floor finish type and a 20 mm wall finish type.</summary>
    Private Shared Function Model(ParamArray finishValues() As String) As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="4000,0,0" to="4000,3000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="4000,3000,0" to="0,3000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,3000,0" to="0,0,0"/></Wall>
                <FloorType id="9" name="吊顶30" thickness="30"/>
                <FloorType id="11" name="板120" thickness="120"/>
                <Floor id="12" type="11" level="3">
                    <Line from="-100,-100,0" to="4100,-100,0"/><Line from="4100,-100,0" to="4100,3100,0"/>
                    <Line from="4100,3100,0" to="-100,3100,0"/><Line from="-100,3100,0" to="-100,-100,0"/>
                </Floor>
                <WallType id="13" name="面层20" width="20"/>
                <TextNoteType id="30" name="3.5mm"/>
                <Room id="10" number="1" level="2">
                    <Line from="100,100,0" to="3900,100,0"/><Line from="3900,100,0" to="3900,2900,0"/>
                    <Line from="3900,2900,0" to="100,2900,0"/><Line from="100,2900,0" to="100,100,0"/>
                </Room>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In If(finishValues.Length = 0, {}, {9, 13})
                            Dim finish = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("装饰构件", doc))
                            For i = 0 To finishValues.Length - 1 Step 2
                                RevitDBOClass.SetPropertyValue(finish, finishValues(i), finishValues(i + 1), doc)
                            Next
                        Next
                        For Each pair In {({5, "砼外墙"}), ({6, "砼外墙"}), ({7, "砼外墙"}), ({8, "砌体外墙"})}
                            RevitDBOClass.AddProperty(doc.GetElement(New ElementId(CInt(pair(0)))), RevitDBOClass.GetEntity(CStr(pair(1)), doc))
                        Next
                    End Sub)
        Return doc
    End Function

    ''' <summary>What the window hands its event once the type is chosen and 选房间绘制 picked room 10.</summary>
    Private Shared Function PlaceInRoom(doc As Document, classId As Integer, typeId As Integer, crs As List(Of ComponentFunctionLib.CheckResult)) As List(Of Element)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, classId), [Is].True)
        Decorate.m_TypeId = New ElementId(typeId)
        Decorate.m_drawType = DrawType.PickRoom
        Using boxes As New MessageBoxWatcher()
            Dim made = Decorate.NewDecorateElemForRoom(New List(Of Element) From {doc.GetElement(New ElementId(10))}, crs)
            Assert.That(boxes.Texts, [Is].Empty)
            Return made
        End Using
    End Function

    Private Shared Function Placed(doc As Document, typeId As Integer) As List(Of Element)
        Return New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements().Where(Function(e) e.GetTypeId().IntegerValue = typeId).ToList()
    End Function

    <Test>
    Public Sub Ceiling_APickedRoomGetsACeilingUnderTheSlabAbove()
        Dim doc = Model("构件类型", "天棚")
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made = PlaceInRoom(doc, Decorate.tpClassid, 9, crs)
        Assert.That(crs, [Is].Empty)
        Dim ceilings = Placed(doc, 9)
        Assert.That(ceilings.Count, [Is].EqualTo(1))
        Assert.That(made.Select(Function(e) e.Id), [Is].EqualTo({ceilings(0).Id}))
        ' 2 mm above the bottom of the F2 slab (3000 - 120), on F1
        Assert.That(ceilings(0).LevelId.IntegerValue, [Is].EqualTo(2))
        Assert.That(ceilings(0).get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble() / Mm, [Is].EqualTo(2882).Within(0.5))
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(10)), "装饰ID集合", doc), Does.Contain(ceilings(0).Id.ToString()))
    End Sub

    <Test>
    Public Sub Ceiling_ARoomWithNoSlabAboveIsReported()
        Dim doc = Model("构件类型", "天棚")
        Change(doc, Sub() doc.Delete(New ElementId(12)))
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made = PlaceInRoom(doc, Decorate.tpClassid, 9, crs)
        Assert.That(made, [Is].Empty)
        Assert.That(crs.Select(Function(c) c.FailReason), [Is].EqualTo({"未找到对应的板构件"}))
        Assert.That(crs(0).ElemID, [Is].EqualTo("10"))
    End Sub

    <Test>
    Public Sub Skirting_EachWallOfThePickedRoomGetsASkirtingOfTheTypesHeight()
        Dim doc = Model("构件类型", "踢脚线", "踢脚线无连接高度", "150", "踢脚线底高度", "同层底")
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made = PlaceInRoom(doc, Decorate.tjxClassid, 13, crs)
        Dim skirtings = Placed(doc, 13).Cast(Of Wall)().ToList()
        Assert.That(skirtings.Count, [Is].EqualTo(4))
        Assert.That(made.Select(Function(e) e.Id), [Is].EquivalentTo(skirtings.Select(Function(e) e.Id)))
        For Each w In skirtings
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(150).Within(0.5))
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() / Mm, [Is].EqualTo(0).Within(0.5))
        Next
        Dim ids = RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(10)), "装饰ID集合", doc).Split(";"c)
        Assert.That(ids, [Is].EquivalentTo(skirtings.Select(Function(e) e.Id.ToString())))
    End Sub

    <Test>
    Public Sub WallFinish_RunsFromItsBaseHeightUpToTheNextStorey()
        Dim doc = Model("构件类型", "内墙面", "内墙面底高度", "100", "内墙面顶高度", "同层高")
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        PlaceInRoom(doc, Decorate.nqmClassid, 13, crs)
        Dim finishes = Placed(doc, 13).Cast(Of Wall)().ToList()
        Assert.That(finishes.Count, [Is].EqualTo(4))
        For Each w In finishes
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble() / Mm, [Is].EqualTo(100).Within(0.5))
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(2900).Within(0.5))
        Next
    End Sub

    <Test>
    Public Sub LiftShaftLining_GoesOnConcreteWallsOnlyAndReportsTheBrickOne()
        ' the lining type as the window's 新建 makes it: a wall type of the 电梯井壁 class
        Dim doc = Model()
        Change(doc, Sub() RevitDBOClass.AddProperty(doc.GetElement(New ElementId(13)), RevitDBOClass.GetEntity("电梯井壁", doc)))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Using boxes As New MessageBoxWatcher()
            Try
                Assert.That(New DecorateDTJB().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim form = OpenFormsNow().OfType(Of DecorateForm)().Single()
                Assert.That(form.m_TypeIdColl.Contains("面层20"), [Is].True)
                ' 选房间绘制, room 10 picked
                ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(10)})
                form.Button2.PerformClick()
                ' the brick wall is reported in the window of misplacements
                Assert.That(OpenFormsNow().OfType(Of ComponentFunctionLib.MisplacementForm)().Count(), [Is].EqualTo(1))
            Finally
                For Each f In OpenFormsNow()
                    f.Close()
                Next
            End Try
            Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}))
        End Using
        Dim linings = Placed(doc, 13).Cast(Of Wall)().ToList()
        Assert.That(linings.Count, [Is].EqualTo(3))
        ' linings keep the host wall's height
        For Each w In linings
            Assert.That(w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(3000).Within(0.5))
        Next
    End Sub

    ''' <summary>The window's 规则 link: rules confirmed with OK are stored in the data storage under the window's title.</summary>
    <Test>
    Public Sub LiftShaftLining_RulesConfirmedWithOKAreStored()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Using boxes As New MessageBoxWatcher(), driver As New ModalFormDriver(Of RuleSetting)(
            Sub(rules)
                rules.CheckBox1.Checked = True
                rules.TextBox1.Text = "250"
                rules.DialogResult = DialogResult.OK
            End Sub)
            Try
                Assert.That(New DecorateDTJB().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim form = OpenFormsNow().OfType(Of DecorateForm)().Single()
                GetType(DecorateForm).GetMethod("LinkLabel1_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {Nothing, Nothing})
                If driver.Failure IsNot Nothing Then Throw driver.Failure
                Assert.That(form.m_data.GetProperValue(form.Text & "规则"), [Is].EqualTo("True,False,250"))
            Finally
                For Each f In OpenFormsNow()
                    f.Close()
                Next
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub
End Class
