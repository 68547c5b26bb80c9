Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NPOI.SS.UserModel
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 墙板 from Excel (CreateWallClass): a structural wall read from the first sheet of a workbook, with an
''' insulation wall and a finish wall on each of its faces, each of a wall type made for it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CreateWallTests
    ''' <summary>The sheet as the command reads it: a header row, then labels with their value three cells to the right
    ''' (the name: one cell to the right).</summary>
    Private Shared Function Sheet(book As IWorkbook) As String
        Dim s = book.CreateSheet("墙板")
        s.CreateRow(0).CreateCell(0).SetCellValue("墙板参数")
        Dim r = 1
        Dim put = Sub(label As String, offset As Integer, value As Object)
                      Dim row = s.CreateRow(r) : r += 1
                      row.CreateCell(0).SetCellValue(label)
                      If TypeOf value Is String Then row.CreateCell(offset).SetCellValue(CStr(value)) Else row.CreateCell(offset).SetCellValue(CDbl(value))
                  End Sub
        put("构件名称", 1, "外墙板")
        put("墙板底标高", 3, 1.5)
        put("结构层中心坐标X", 3, 1000)
        put("结构层中心坐标Y", 3, 2000)
        put("结构层宽度W", 3, 3000)
        put("结构层高度H", 3, 2800)
        put("结构层厚度B", 3, 200)
        put("保温层宽度W", 3, 3200)
        put("保温层高度H", 3, 2900)
        put("保温层厚度B", 3, 50)
        put("饰面层宽度W", 3, 3400)
        put("饰面层高度H", 3, 3000)
        put("饰面层厚度B", 3, 20)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "walls-" & Guid.NewGuid().ToString("N") & If(TypeOf book Is NPOI.XSSF.UserModel.XSSFWorkbook, ".xlsx", ".xls"))
        Using f = IO.File.Create(path)
            book.Write(f)
        End Using
        Return path
    End Function

    Private Shared Function Model() As Document
        Return Open(<Model version="2019"><WallType id="4" name="常规 - 200mm" width="100"/><Level id="311" name="F1" elevation="0"/></Model>)
    End Function

    Private Shared Sub Run(doc As Document, path As String)
        Using New FileDialogDriver(path)
            Assert.That(New CreateWallClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        End Using
    End Sub

    Private Shared Function Walls(doc As Document, typeName As String) As List(Of Wall)
        Return New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Where(Function(w) w.WallType.Name = typeName).ToList()
    End Function

    Private Shared Function Ends(w As Wall) As Double()
        Dim c = CType(w.Location, LocationCurve).Curve
        Return {c.GetEndPoint(0).X / Mm, c.GetEndPoint(0).Y / Mm, c.GetEndPoint(1).X / Mm, c.GetEndPoint(1).Y / Mm}
    End Function

    <Test>
    Public Sub CreateWall_BuildsTheWallAndItsLayersFromTheWorkbook()
        Dim doc = Model()
        Run(doc, Sheet(New NPOI.XSSF.UserModel.XSSFWorkbook()))

        Dim wall = Walls(doc, "外墙板").Single()
        Assert.That(wall.WallType.Width / Mm, [Is].EqualTo(200).Within(0.001))
        Assert.That(Ends(wall), [Is].EqualTo({1000, 2000, 1000, 5000}).Within(0.001))
        Assert.That(wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(2800).Within(0.001))
        Assert.That(wall.LevelId.IntegerValue, [Is].EqualTo(311))
        Assert.That(CType(wall.Location, LocationCurve).Curve.GetEndPoint(0).Z / Mm, [Is].EqualTo(1500).Within(0.001))

        ' one against each face (its centre 125 mm either side), the finish against it (160 mm), 100 mm longer at each
        ' end for insulation, 200 mm for the finish
        Dim insulation = Walls(doc, "外墙板-保温")
        Assert.That(insulation.Select(Function(w) w.WallType.Width / Mm), [Is].EqualTo({50, 50}).Within(0.001))
        Assert.That(insulation.Select(AddressOf Ends), [Is].EquivalentTo({New Double() {875, 1900, 875, 5100}, New Double() {1125, 1900, 1125, 5100}}))
        Assert.That(insulation.Select(Function(w) w.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm), [Is].All.EqualTo(2900).Within(0.001))
        Dim finish = Walls(doc, "外墙板-饰面")
        Assert.That(finish.Select(Function(w) w.WallType.Width / Mm), [Is].EqualTo({20, 20}).Within(0.001))
        Assert.That(finish.Select(AddressOf Ends), [Is].EquivalentTo({New Double() {840, 1800, 840, 5200}, New Double() {1160, 1800, 1160, 5200}}))
    End Sub

    <Test>
    Public Sub CreateWall_AnExistingTypeOfTheNameIsTakenAsItIs()
        ' the .xls reader, and a type of the wall's name already in the model: its width stays
        Dim doc = Open(<Model version="2019"><WallType id="4" name="外墙板" width="300"/><Level id="311" name="F1" elevation="0"/></Model>)
        Run(doc, Sheet(New NPOI.HSSF.UserModel.HSSFWorkbook()))
        Dim wall = Walls(doc, "外墙板").Single()
        Assert.That(wall.WallType.Id.IntegerValue, [Is].EqualTo(4))
        Assert.That(wall.WallType.Width / Mm, [Is].EqualTo(300).Within(0.001))
        Assert.That(Walls(doc, "外墙板-保温").Count, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub CreateWall_TheWallsStandOnTheLevelOfAModelWithoutElement311()
        Dim doc = Open(<Model version="2019"><WallType id="4" name="常规 - 200mm" width="100"/><Level id="2" name="F1" elevation="0"/></Model>)
        Run(doc, Sheet(New NPOI.XSSF.UserModel.XSSFWorkbook()))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().Select(Function(w) w.LevelId.IntegerValue), [Is].EqualTo({2, 2, 2, 2, 2}))
    End Sub

    <Test>
    Public Sub CreateWall_CancelledDialogCreatesNothing()
        Dim doc = Model()
        Using New FileDialogDriver()
            Assert.That(New CreateWallClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Wall)).Count(), [Is].EqualTo(0))
    End Sub
End Class
