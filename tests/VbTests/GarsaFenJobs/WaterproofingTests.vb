Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's waterproofing of a raft (the commands hold no licence check): 侧壁防水 (BaseCBFS), 底板防水 (BaseDBFS) and
''' 上口防水 (BaseSKFS) open one window, whose 新建 makes the layer's type and whose 自动布置 lays the layer on every raft
''' (a slab of the class 筏板基础) and records it on the raft.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WaterproofingTests
    ''' <summary>A 5 x 3 m raft 500 mm thick, its top at F1.</summary>
    Private Shared Function Model() As Document
        ' (the raft's level and thickness parameters as the host's Chinese interface names them, which the jobs read by name)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="常规-200mm" width="200"/>
                <FloorType id="7" name="FB-500" thickness="500"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Param name="标高" type="ElementId" value="2"/><Param name="厚度" type="Length" value="500"/>
                    <Line from="0,0,0" to="5000,0,0"/><Line from="5000,0,0" to="5000,3000,0"/>
                    <Line from="5000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
            </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub() RevitDBOClass.AddProperty(doc.GetElement(New ElementId(8)), RevitDBOClass.GetEntity("筏板基础", doc)))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        FuncIxreVik.PubModule.doc = doc
        Return doc
    End Function

    ''' <summary>Runs the command, then 新建 and 自动布置 in its window; the job asks whether to view what it laid: no.</summary>
    Private Shared Sub LayOn(doc As Document, command As IExternalCommand)
        Dim ui As UIApplication = UIApplication.Session
        Assert.That(command.Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of BaseFSForm)().Single()
        Try
            Using boxes As New MessageBoxWatcher(Windows.Forms.DialogResult.No)
                form.BtnAdd.PerformClick()
                Assert.That(form.TypeGrid.Rows.Count, [Is].EqualTo(1))
                form.TypeGrid.Rows(0).Selected = True
                form.Button3.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"布置完成是否查看布置效果。"}))
            End Using
        Finally
            form.Close()
        End Try
    End Sub

    Private Shared Function Box(e As Element) As Double()
        Dim b = e.BoundingBox(Nothing)
        Return {b.Min.X, b.Min.Y, b.Min.Z, b.Max.X, b.Max.Y, b.Max.Z}.Select(Function(v) Math.Round(v / Mm)).ToArray()
    End Function

    <Test>
    Public Sub SideWaterproofing_AutoWrapsTheRaftsSidesInWalls()
        Dim doc = Model()
        LayOn(doc, New BaseCBFS())
        Dim walls = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList()
        Assert.That(walls.Select(Function(w) w.WallType.Name).Distinct(), [Is].EqualTo({"CBFS1"}))
        ' one 4 mm wall on each edge, from the raft's underside to its top
        Assert.That(walls.Select(Function(w) String.Join(",", Box(w))), [Is].EquivalentTo(
            {"0,-2,-500,5000,2,0", "4998,0,-500,5002,3000,0", "0,2998,-500,5000,3002,0", "-2,0,-500,2,3000,0"}))
        Assert.That(RevitDBOClass.GetProperValue(doc.GetElement(New ElementId(8)), doc, "侧壁防水ID集合").Split(";"c),
                    [Is].EquivalentTo(walls.Select(Function(w) w.Id.ToString())))
    End Sub

    <Test>
    Public Sub BottomWaterproofing_AutoLaysALayerUnderTheRaft()
        Dim doc = Model()
        LayOn(doc, New BaseDBFS())
        Dim layer = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.Id.IntegerValue <> 8).ToList()
        Assert.That(layer.Select(Function(f) f.FloorType.Name), [Is].EqualTo({"DBFS"}))
        ' 4 mm thick, its top 2 mm (FS_WIDTH) above the raft's underside
        Assert.That(Box(layer(0)), [Is].EqualTo({0, 0, -502, 5000, 3000, -498}))
        Assert.That(RevitDBOClass.GetProperValue(doc.GetElement(New ElementId(8)), doc, "底板防水ID集合"), [Is].EqualTo(layer(0).Id.ToString()))
    End Sub

    <Test>
    Public Sub TopWaterproofing_AutoLaysALayerOnTheRaft()
        Dim doc = Model()
        LayOn(doc, New BaseSKFS())
        Dim layer = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.Id.IntegerValue <> 8).ToList()
        Assert.That(layer.Select(Function(f) f.FloorType.Name), [Is].EqualTo({"SKFS"}))
        Assert.That(Box(layer(0)), [Is].EqualTo({0, 0, -2, 5000, 3000, 2}))
        Assert.That(RevitDBOClass.GetProperValue(doc.GetElement(New ElementId(8)), doc, "上口防水ID集合"), [Is].EqualTo(layer(0).Id.ToString()))
    End Sub
End Class
