Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports ElevationLib

''' <summary>
''' 044 ElevationLib: the elevations (millimetres) of the members that the quantity calculation measures — columns,
''' beams, walls and floors — and the section sizes it reads them with, on a one-storey model in the Revit stand-in.
''' </summary>
<TestFixture>
Public Class ElevationTests
    Private _doc As Document

    <SetUp>
    Public Sub OpenModel()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "elevation-model-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/>
                 <Level id="3" name="F2" elevation="3000"/>
                 <WallType id="4" name="200" width="200"/>
                 <FloorType id="5" name="120" thickness="120"/>
                 <Family id="6" name="矩形柱" category="OST_StructuralColumns">
                     <Symbol id="7" name="400x600"><Param name="b" type="Length" value="400"/><Param name="h" type="Length" value="600"/></Symbol>
                 </Family>
                 <Family id="8" name="矩形梁" category="OST_StructuralFraming">
                     <Symbol id="9" name="300x700"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="700"/></Symbol>
                 </Family>
                 <Wall id="10" type="4" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0" height="3000"><Line from="0,3000,0" to="6000,3000,0"/></Wall>
                 <Floor id="11" type="5" level="3" offset="0">
                     <Line from="0,0,3000" to="6000,0,3000"/><Line from="6000,0,3000" to="6000,3000,3000"/>
                     <Line from="6000,3000,3000" to="0,3000,3000"/><Line from="0,3000,3000" to="0,0,3000"/>
                 </Floor>
                 <Column id="12" symbol="7" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                 <Beam id="13" symbol="9" level="3" from="0,0,3000" to="6000,0,3000"/>
             </Model>.Save(file)
        Dim app As New Application("2019")
        _doc = app.OpenDocumentFile(file)
        ' the calculation's start: the shared document, application and caches of the library
        MemoryProperDataClass.doc = _doc
        MemoryProperDataClass.app = app
        MemoryProperDataClass.colComponentProper = New Collection
    End Sub

    <Test>
    Public Sub MembersAreMeasuredFromTheirBodies()
        Dim up, down As Double
        MemoryProperDataClass.GetComponentElevation(_doc, _doc.GetElement(New ElementId(12)), up, down)
        Assert.That({up, down}, [Is].EqualTo({3000.0, 0.0}), "column between its levels")
        ' the beam hangs under its line: its top at the line, its bottom a section height lower
        MemoryProperDataClass.GetQFAbsoluteUDHeight(_doc, _doc.Application, _doc.GetElement(New ElementId(13)), down, up)
        Assert.That({up, down}, [Is].EqualTo({3000.0, 2300.0}), "beam")
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(_doc, _doc.GetElement(New ElementId(11)), up, down)
        Assert.That({up, down}, [Is].EqualTo({3000.0, 2880.0}), "floor on F2, 120 thick")
        MemoryProperDataClass.GetWallAbsoluteUDHeight(_doc, _doc.GetElement(New ElementId(10)), up, down)
        Assert.That({up, down}, [Is].EqualTo({3000.0, 0.0}), "wall")
        Dim height As Double
        MemoryProperDataClass.GetComponentHeight(_doc, _doc.GetElement(New ElementId(12)), height)
        Assert.That(height, [Is].EqualTo(3000.0))
    End Sub

    <Test>
    Public Sub ElevationsAreKeptPerElementOnceMeasured()
        Dim column As Element = _doc.GetElement(New ElementId(12))
        Dim up, down As Double
        MemoryProperDataClass.GetComponentElevation(_doc, column, up, down)
        Using t As New Transaction(_doc, "柱顶偏移")
            t.Start()
            column.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(-500 / 304.8)
            t.Commit()
        End Using
        ' the calculation reads each member's heights once; a new calculation starts with a new cache
        MemoryProperDataClass.GetComponentElevation(_doc, column, up, down)
        Assert.That(up, [Is].EqualTo(3000.0))
        MemoryProperDataClass.colComponentProper = New Collection
        MemoryProperDataClass.GetComponentElevation(_doc, column, up, down)
        Assert.That(up, [Is].EqualTo(2500.0))
    End Sub

    <Test>
    Public Sub BeamSectionComesFromItsType()
        Dim beam As Element = _doc.GetElement(New ElementId(13))
        Dim height, width As Double
        UpDownHeightClass.GetGriderHeight(_doc, beam, height, width, _doc.Application)
        Assert.That({width, height}, [Is].EqualTo({300.0, 700.0}))
        height = 0 : width = 0
        MemoryProperDataClass.GetGriderHeight(_doc, beam, height, width, _doc.Application)
        Assert.That({width, height}, [Is].EqualTo({300.0, 700.0}))
    End Sub

    <Test>
    Public Sub ThicknessOfAMemberIsTheNarrowSideOfItsPlan()
        ' a wall by its layers; any other member by the shortest side of its outline in plan
        Assert.That(MemoryProperDataClass.GetWallPlyByType(_doc, _doc.GetElement(New ElementId(10))), [Is].EqualTo(200.0).Within(0.001))
        Assert.That(MemoryProperDataClass.GetWallPlyByType(_doc, _doc.GetElement(New ElementId(12))), [Is].EqualTo(400.0).Within(0.001))
    End Sub
End Class
