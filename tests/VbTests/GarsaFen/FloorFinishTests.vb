Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 布置楼地面 (DecorateLDM), behind its licence check: the command's Decorate.Init for the floor-finish class,
''' then what its window's event (DecorateTransaction.DecorateLDM, 选房间绘制) runs for the picked rooms: a floor of the
''' chosen finish type over each room's outline, whose id the room keeps.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorFinishTests
    ''' <summary>A 3800x2800 room on F1 inside four 200 mm walls, and a 30 mm finish floor type (a 装饰构件).</summary>
    Private Shared Function Model() As Document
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
                <FloorType id="9" name="地砖30" thickness="30"/>
                <TextNoteType id="30" name="3.5mm"/>
                <Room id="10" number="1" level="2">
                    <Line from="100,100,0" to="3900,100,0"/><Line from="3900,100,0" to="3900,2900,0"/>
                    <Line from="3900,2900,0" to="100,2900,0"/><Line from="100,2900,0" to="100,100,0"/>
                </Room>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim finish As Element = doc.GetElement(New ElementId(9))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(finish, RevitDBOClass.GetEntity("装饰构件", doc))
                        RevitDBOClass.SetPropertyValue(finish, "楼地面底高度", "层底标高", doc)
                    End Sub)
        Return doc
    End Function

    <Test>
    Public Sub FloorFinish_APickedRoomGetsAFloorOfTheChosenFinishTypeOverItsOutline()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        Assert.That(Decorate.Init(ui, ui.ActiveUIDocument, Decorate.ldmClassid), [Is].True)
        ' what the window hands its event once the type is chosen and 选房间绘制 picked the room
        Decorate.m_TypeId = New ElementId(9)
        Decorate.m_drawType = DrawType.PickRoom
        Dim crs As New List(Of ComponentFunctionLib.CheckResult)
        Dim made As List(Of Element)
        Using boxes As New MessageBoxWatcher()
            made = Decorate.NewDecorateElemForRoom(New List(Of Element) From {doc.GetElement(New ElementId(10))}, crs)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Assert.That(crs, [Is].Empty)
        Dim finishes = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.GetTypeId().IntegerValue = 9).ToList()
        Assert.That(finishes.Count, [Is].EqualTo(1))
        Assert.That(made.Select(Function(e) e.Id), [Is].EqualTo({finishes(0).Id}))
        Dim box = finishes(0).BoundingBox(Nothing)
        Assert.That(box.Min.X / Mm, [Is].EqualTo(100).Within(1))
        Assert.That(box.Max.Y / Mm, [Is].EqualTo(2900).Within(1))
        ' the room keeps the ids of its finishes
        Assert.That(RevitDBOClass.GetPropertyValue(doc.GetElement(New ElementId(10)), "装饰ID集合", doc), Does.Contain(finishes(0).Id.ToString()))
    End Sub
End Class
