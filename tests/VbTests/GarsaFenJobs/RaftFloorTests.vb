Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 自动底板装饰 (AutoBaseFloorClass), behind its licence check: what Execute runs once the check has passed
''' (the window AutoFloorForm for the raft class, with PubModule.doc set as the add-in does); its 选墙梁布置 picks the
''' walls on the lowest storey, and the window's event makes a raft of the selected foundation-slab type in the area
''' they close, out to their outer faces (056 AutoCreateBaseFloor, through the version layer's NewFoundationSlab).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class RaftFloorTests
    <Test>
    Public Sub RaftFloor_ThePickedWallsGetARaftOfTheSelectedTypeUnderThem()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="240" width="240"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,0,0" to="6000,4000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="6000,4000,0" to="0,4000,0"/></Wall>
                <Wall id="8" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="0,0,0"/></Wall>
                <FloorType id="9" name="FB-500" thickness="500" foundation="true"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        Dim raft = doc.GetElement(New ElementId(9))
                        RevitDBOClass.AddProperty(raft, RevitDBOClass.GetEntity("筏板基础", doc))
                        RevitDBOClass.SetPropertyValue(raft, "构件类型", "筏板基础", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        FuncIxreVik.PubModule.doc = doc
        Dim form As New AutoFloorForm
        FuncIxreVik.PubModule.m_Handler.m_Form = form
        form.Init(doc, Decorate.baseFloorClassid)
        form.Show()
        Try
            ' the user picks the four walls
            ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5), New ElementId(6), New ElementId(7), New ElementId(8))
            Using boxes As New MessageBoxWatcher()
                form.Controls.OfType(Of Button)().First(Function(b) b.Text = "选墙梁布置").PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"已布置筏板基础 1 个。"}))
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Dim rafts = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().ToList()
        Assert.That(rafts.Count, [Is].EqualTo(1))
        Dim made = rafts(0)
        Assert.That(made.GetTypeId().IntegerValue, [Is].EqualTo(9))
        Assert.That(made.Category.Id.IntegerValue, [Is].EqualTo(CInt(BuiltInCategory.OST_StructuralFoundation)))
        Assert.That(made.LevelId.IntegerValue, [Is].EqualTo(2))
        Assert.That(RevitDBOClass.GetPropertyValue(made, "构件类型", doc), [Is].EqualTo("筏板基础"))
        Dim box = made.BoundingBox(Nothing)
        ' the walls' outer faces, its top at the lowest storey, the type's 500 mm down
        Assert.That({box.Min.X, box.Min.Y, box.Min.Z}.Select(Function(v) v / Mm), [Is].EqualTo({-120, -120, -500}).Within(0.5))
        Assert.That({box.Max.X, box.Max.Y, box.Max.Z}.Select(Function(v) v / Mm), [Is].EqualTo({6120, 4120, 0}).Within(0.5))
    End Sub
End Class
