Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 墙保温 (DecorateQBW, no licence check): the command opens its window (BaoWenForm); what the window's 按楼层布置
''' hands its event once the storey is chosen (the concrete-wall insulation type of its first list, 内保温) lines each
''' concrete outer wall of the storey's closed outline with an insulation wall of that type.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WallInsulationTests
    <Test>
    Public Sub WallInsulation_EachConcreteOuterWallOfTheStoreyGetsAnInsulationWall()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,0,0" to="6000,4000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,4000,0" to="0,4000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="0,0,0"/></Wall>
                <WallType id="9" name="保温50" width="50"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each pair In {({5, "砼外墙"}), ({6, "砼外墙"}), ({7, "砼外墙"}), ({8, "砼外墙"}), ({9, "砼墙保温"})}
                            Dim e = doc.GetElement(New ElementId(CInt(pair(0))))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity(CStr(pair(1)), doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", CStr(pair(1)), doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Dim form As BaoWenForm = Nothing
        Using boxes As New MessageBoxWatcher()
            Try
                Assert.That(New DecorateQBW().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                form = OpenFormsNow().OfType(Of BaoWenForm)().Single()
                ' what 按楼层布置 hands the event once F1 is chosen: the type its first list shows, by storey
                Assert.That(form.ComboBox1.Text, [Is].EqualTo("保温50"))
                Decorate.m_TypeId_tqbw = CType(form.m_TypeIdColl_tq.Item(form.ComboBox1.Text), ElementId)
                Decorate.m_TypeId_zqbw = Nothing
                Decorate.m_drawType = DrawType.ForLevels
                form.m_selectLevels.Add(CType(doc.GetElement(New ElementId(2)), Level))
                form.m_Handler.funName = "CreateZS"
                form.m_ExEvent.Raise()
            Finally
                If form IsNot Nothing Then form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}))
        End Using
        Dim made = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.GetTypeId().IntegerValue = 9).ToList()
        Assert.That(made.Count, [Is].EqualTo(4))
        ' 内保温: along the inner faces of the outline
        Dim ends = Function(w As Wall) String.Join(";", {CType(w.Location, LocationCurve).Curve.GetEndPoint(0), CType(w.Location, LocationCurve).Curve.GetEndPoint(1)}.Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)))
        Assert.That(made.Select(ends), [Is].EquivalentTo({"100,100;5900,100", "5900,100;5900,3900", "5900,3900;100,3900", "100,3900;100,100"}))
    End Sub

    ''' <summary>Two insulation types whose names differ only in case: the window opens and reports the later one.</summary>
    <Test>
    Public Sub WallInsulation_TypeNamesDifferingOnlyInCaseAreReported()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="9" name="BW50" width="50"/>
                <WallType id="10" name="bw50" width="50"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {9, 10}
                            Dim e = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(e, RevitDBOClass.GetEntity("砼墙保温", doc))
                            RevitDBOClass.SetPropertyValue(e, "构件类型", "砼墙保温", doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Using boxes As New MessageBoxWatcher()
            Assert.That(New DecorateQBW().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Dim form = OpenFormsNow().OfType(Of BaoWenForm)().Single()
            Assert.That(form.ComboBox1.Items.Cast(Of String)(), [Is].EqualTo({"BW50"}))
            form.Close()
            Assert.That(boxes.Texts, [Is].EqualTo({"构件类型名称重复(bw50)！"}))
        End Using
    End Sub
End Class
