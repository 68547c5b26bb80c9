Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports CxFmRevitBase

''' <summary>
''' 066 ElementCreate: the element types and elements the modelling module makes from a drawing, with the type names
''' it gives them, the class (构件类型) it files them under and the geometry of the bar lines it draws.
''' </summary>
<TestFixture>
Public Class ElementCreateTests
    Private Shared ReadOnly Table As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ElementCreate).Assembly.Location), "Data", "AiFmData", "Config", "AiFmAutoClassifyConfig.xml")
    Private _shipped As Byte()

    ''' <summary>The classification table beside the library (read once, on first use): the tests' own classes over the
    ''' shipped table (which has none), put back after.</summary>
    <OneTimeSetUp>
    Public Sub WriteClassificationTable()
        _shipped = IO.File.ReadAllBytes(Table)
        Call <Config>
                 <Catagry>
                     <Type Name="柱"><Item ClassifyName="构造柱" Keyword="GZ"/></Type>
                     <Type Name="砌体墙"><Item ClassifyName="砌体外墙" Keyword="WQ"/></Type>
                 </Catagry>
             </Config>.Save(Table)
    End Sub

    <OneTimeTearDown>
    Public Sub PutBackTheShippedTable()
        IO.File.WriteAllBytes(Table, _shipped)
    End Sub

    Private Shared Function LevelNamed(doc As Document, name As String) As Level
        Return New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().Single(Function(l) l.Name = name)
    End Function

    <Test>
    Public Sub ColumnsTakeTheirTypeFromTheSectionAndTheirClassFromTheName()
        Dim doc As Document = CxFmModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                <Family id="4" name="CX矩形柱" category="OST_StructuralColumns">
                    <Symbol id="5" name="默认"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="300"/></Symbol>
                </Family>
            </Model>)
        CxFmModels.LoadClasses(doc, "框架柱", "构造柱")
        Dim gz, gzAgain, kz As FamilySymbol
        Dim gzColumn, kzColumn As FamilyInstance
        Change(doc, Sub()
                        gz = ElementCreate.NewRectColumType(doc, "GZ1", 240, 360)
                        gzAgain = ElementCreate.NewRectColumType(doc, "GZ1", 240, 360)
                        kz = ElementCreate.NewRectColumType(doc, "KZ1", 400, 400)
                        gzColumn = ElementCreate.DrawColumn(New DrawParamColumn With {.Doc = doc, .Symbol = gz, .InsertPt = New XYZ(1000 * Mm, 2000 * Mm, 0),
                                                            .BottomLevel = LevelNamed(doc, "F1"), .TopLevel = LevelNamed(doc, "F2"), .Rotate = 90})
                        kzColumn = ElementCreate.DrawColumn(New DrawParamColumn With {.Doc = doc, .Symbol = kz, .InsertPt = New XYZ(5000 * Mm, 0, 0),
                                                            .BottomLevel = LevelNamed(doc, "F1"), .TopLevel = LevelNamed(doc, "F2")})
                    End Sub)
        ' one type per name and section, copied from the family's type with the section set
        Assert.That(gz.Name, [Is].EqualTo("GZ1(240x360)"))
        Assert.That(gzAgain.Id, [Is].EqualTo(gz.Id))
        Assert.That(gz.LookupParameter("h").AsDouble() / Mm, [Is].EqualTo(360).Within(0.001))
        ' the column stands between the levels, turned a quarter about its point
        Dim box As BoundingBoxXYZ = gzColumn.BoundingBox(Nothing)
        Assert.That((box.Max.X - box.Min.X) / Mm, [Is].EqualTo(360).Within(0.001))
        Assert.That((box.Min.Y + box.Max.Y) / 2 / Mm, [Is].EqualTo(2000).Within(0.001))
        Assert.That(box.Max.Z / Mm, [Is].EqualTo(3000).Within(0.001))
        ' the keyword of the table names the class; without one the column is a frame column
        Assert.That(CxFmModels.ClassOf(doc, gzColumn), [Is].EqualTo("构造柱"))
        Assert.That(CxFmModels.ClassOf(doc, gz), [Is].EqualTo("构造柱"))
        Assert.That(CxFmModels.ClassOf(doc, kzColumn), [Is].EqualTo("框架柱"))
    End Sub

    <Test>
    Public Sub BrickWallsStandBetweenTheirLevelsWithoutJoiningAtTheirEnds()
        Dim doc As Document = CxFmModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="常规 - 200mm" width="200"/>
            </Model>)
        CxFmModels.LoadClasses(doc, "砌体内墙", "砌体外墙")
        Dim outer, inner As Wall
        Change(doc, Sub()
                        outer = ElementCreate.DrawBrickWall(New DrawParamWall With {.Doc = doc, .Name = "WQ1", .Width = 240,
                                                            .Location = Line.CreateBound(XYZ.Zero, New XYZ(6000 * Mm, 0, 0)),
                                                            .BottomLevel = LevelNamed(doc, "F1"), .TopLevel = LevelNamed(doc, "F2")})
                        inner = ElementCreate.DrawBrickWall(New DrawParamWall With {.Doc = doc, .Name = "Q2", .Width = 120,
                                                            .Location = Line.CreateBound(New XYZ(0, 3000 * Mm, 0), New XYZ(6000 * Mm, 3000 * Mm, 0)),
                                                            .BottomLevel = LevelNamed(doc, "F1"), .TopLevel = LevelNamed(doc, "F2")})
                    End Sub)
        Dim outerType As WallType = doc.GetElement(outer.GetTypeId())
        Assert.That(outerType.Name, [Is].EqualTo("WQ1(240)"))
        Assert.That(outerType.Width / Mm, [Is].EqualTo(240).Within(0.001))
        Dim box As BoundingBoxXYZ = outer.BoundingBox(Nothing)
        Assert.That((box.Max.Y - box.Min.Y) / Mm, [Is].EqualTo(240).Within(0.001))
        Assert.That(box.Max.Z / Mm, [Is].EqualTo(3000).Within(0.001))
        Assert.That(CxFmModels.ClassOf(doc, outer), [Is].EqualTo("砌体外墙"))
        Assert.That(CxFmModels.ClassOf(doc, outerType), [Is].EqualTo("砌体外墙"))
        Assert.That(CxFmModels.ClassOf(doc, inner), [Is].EqualTo("砌体内墙"))
        Assert.That(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(outer, "墙体材质", doc), [Is].EqualTo("砌体墙-普通砖"))
        Assert.That({WallUtils.IsWallJoinAllowedAtEnd(outer, 0), WallUtils.IsWallJoinAllowedAtEnd(outer, 1)}, [Is].EqualTo({False, False}))
    End Sub

    <Test>
    Public Sub DoorTypesComeFromTheFamilyLibrary()
        ' the library is the add-in's shipped RFA\2019 (CX门.rfa, CX窗.rfa)
        Dim doc As Document = CxFmModels.Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        CxFmModels.LoadClasses(doc, "门", "窗")
        Dim door, window As FamilySymbol
        Using box As New MessageBoxWatcher()
            Change(doc, Sub()
                            door = ElementCreate.NewDoorType(doc, "M1", 1000, 2400)
                            window = ElementCreate.NewWindowType(doc, "C1", 1500, 1500)
                        End Sub)
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(window.Family.Name, [Is].EqualTo("CX窗"))
        Assert.That(door.Family.Name, [Is].EqualTo("CX门"))
        Assert.That(door.Name, [Is].EqualTo("M1(1000x2400)"))
        Assert.That(door.LookupParameter("宽度").AsDouble() / Mm, [Is].EqualTo(1000).Within(0.001))
        Assert.That(door.LookupParameter("高度").AsDouble() / Mm, [Is].EqualTo(2400).Within(0.001))
        Assert.That(door.IsActive, [Is].True)
        Assert.That(CxFmModels.ClassOf(doc, door), [Is].EqualTo("门"))
    End Sub

    <Test>
    Public Sub PadFootingsTakeTheClassGivenElseTheFootingClass()
        Dim doc As Document = CxFmModels.Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Family id="4" name="CX独立基础" category="OST_StructuralFoundation"><Symbol id="5" name="DJ1"/></Family>
            </Model>)
        CxFmModels.LoadClasses(doc, "独立基础(桩承台)", "桩承台")
        Dim dj As FamilySymbol = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).Cast(Of FamilySymbol)().Single()
        Dim given, plain As FamilyInstance
        Change(doc, Sub()
                        given = ElementCreate.DrawIF(New DrawParamIF With {.Doc = doc, .Symbol = dj, .InsertPt = XYZ.Zero, .BottomLevel = LevelNamed(doc, "F1"),
                                                     .HasClassifyType = True, .ClassifyType = "桩承台"})
                        plain = ElementCreate.DrawIF(New DrawParamIF With {.Doc = doc, .Symbol = dj, .InsertPt = New XYZ(3000 * Mm, 0, 0), .BottomLevel = LevelNamed(doc, "F1")})
                    End Sub)
        Assert.That(CxFmModels.ClassOf(doc, given), [Is].EqualTo("桩承台"))
        Assert.That(CxFmModels.ClassOf(doc, plain), [Is].EqualTo("独立基础(桩承台)"))
    End Sub

    <Test>
    Public Sub FootingsOfAnyOutlineGetAFamilyOfTheirOwn()
        Dim here As String = IO.Path.GetDirectoryName(GetType(RevitLibIxreVik.CreateDetailElement).Assembly.Location)
        IO.Directory.CreateDirectory(IO.Path.Combine(here, "RFT", "2019"))
        IO.Directory.CreateDirectory(IO.Path.Combine(here, "RFA", "2019"))
        Call <Model version="2019">
                 <Level id="2" name="参照标高" elevation="0"/>
                 <Family id="3" name="公制结构基础" category="OST_StructuralFoundation"/>
             </Model>.Save(IO.Path.Combine(here, "RFT", "2019", "公制结构基础.rft"))
        Dim doc As Document = CxFmModels.Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>)
        Dim outline As New CurveArray
        Dim corners = {New XYZ(0, 0, 0), New XYZ(2000 * Mm, 0, 0), New XYZ(2000 * Mm, 1000 * Mm, 0), New XYZ(1000 * Mm, 2000 * Mm, 0), New XYZ(0, 2000 * Mm, 0)}
        For i As Integer = 0 To corners.Length - 1
            outline.Append(Line.CreateBound(corners(i), corners((i + 1) Mod corners.Length)))
        Next
        Dim first, again As FamilySymbol
        Change(doc, Sub()
                        first = ElementCreate.NewIFTypeSpecial(doc, "DJ1", outline, 600)
                        again = ElementCreate.NewIFTypeSpecial(doc, "DJ1", outline, 800)
                    End Sub)
        Assert.That(first.Family.Name, [Is].EqualTo("CX异形独基_DJ1"))
        Assert.That(first.Name, [Is].EqualTo("DJ1"))
        Assert.That(again.Id, [Is].EqualTo(first.Id))
        ' the family's thickness is the last one asked for; the family file made on the way is gone
        Assert.That(first.LookupParameter("厚度").AsDouble() / Mm, [Is].EqualTo(800).Within(0.001))
        Assert.That(IO.File.Exists(IO.Path.Combine(here, "RFA", "2019", "CX异形独基_DJ1.rfa")), [Is].False)
    End Sub

    <Test>
    Public Sub BarLinesRunFromTheirLowerEnd()
        Dim ends = Function(c As Curve) {c.GetEndPoint(0).X, c.GetEndPoint(0).Y}
        ' slab bars: the lower end first, or the left one when both ends lie level (within 0.001 ft)
        Assert.That(ends(ElementCreate.newGetReversedCurve(Line.CreateBound(New XYZ(5, 0, 0), New XYZ(1, 0.0005, 0)))), [Is].EqualTo({1, 0.0005}))
        Assert.That(ends(ElementCreate.newGetReversedCurve(Line.CreateBound(New XYZ(0, 5, 0), New XYZ(0.5, 1, 0)))), [Is].EqualTo({0.5, 1}))
        ' raft bars: kept while they point between east and north-west, turned round from there to south-east
        Assert.That(ends(ElementCreate.GetReversedCurve(Line.CreateBound(New XYZ(0, 0, 0), New XYZ(-1, 1.5, 0)))), [Is].EqualTo({0, 0}))
        Assert.That(ends(ElementCreate.GetReversedCurve(Line.CreateBound(New XYZ(1, 0, 0), New XYZ(0, 0, 0)))), [Is].EqualTo({0, 0}))
        Assert.That(ends(ElementCreate.GetReversedCurve(Line.CreateBound(New XYZ(0, 0, 0), New XYZ(1, -1, 0)))), [Is].EqualTo({0, 0}))
        ' support bars: turned round when they point between north-east and south-west
        Assert.That(ends(ElementCreate.GetFBJLeftCurve(Line.CreateBound(New XYZ(0, 0, 0), New XYZ(0, 1, 0)))), [Is].EqualTo({0, 1}))
        Assert.That(ends(ElementCreate.GetFBJLeftCurve(Line.CreateBound(New XYZ(0, 0, 0), New XYZ(1, 0.5, 0)))), [Is].EqualTo({0, 0}))
    End Sub
End Class
