Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Newtonsoft.Json.Linq
Imports NPOI.SS.UserModel
Imports NUnit.Framework
Imports OnLineFamily

''' <summary>
''' 039's family data export, from its ribbon commands on a small model in the Revit stand-in: the Excel export
''' (OutFamilyDataExcelCommd, OutFamilyDataFrm) lists every family type of the model with its parameters and writes
''' them to the file chosen; the JSON export (OutFamilyDataJsonCommd, OutFamilyDataJsonFrm) writes the parameters of a
''' family file's first type to "&lt;family&gt;.json" in the folder chosen, loading the family only for that.
''' </summary>
<TestFixture>
Public Class FamilyExportTests
    Private work As String

    <SetUp>
    Public Sub MakeFolder()
        work = Path.Combine(Path.GetTempPath(), "onlinefamily-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
    End Sub

    <TearDown>
    Public Sub RemoveFolder()
        Directory.Delete(work, True)
    End Sub

    ''' <summary>A door family with two types and a column family with one, as a model file holds them.</summary>
    Friend Shared Function Families() As XElement()
        Return {<Family id="10" name="单扇门" category="OST_Doors">
                    <Symbol id="11" name="900x2100">
                        <Param name="宽度" type="Length" value="900"/>
                        <Param name="型号" type="Text" value="M0921"/>
                    </Symbol>
                    <Symbol id="12" name="1000x2100">
                        <Param name="宽度" type="Length" value="1000"/>
                        <Param name="型号" type="Text" value="M1021"/>
                    </Symbol>
                </Family>,
                <Family id="20" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="21" name="500x500">
                        <Param name="b" type="Length" value="500"/>
                    </Symbol>
                </Family>}
    End Function

    ''' <summary>Opens the model in a new host session; the command data is that session's.</summary>
    Friend Shared Function Open(dir As String, ParamArray content() As XElement) As ExternalCommandData
        Dim file = Path.Combine(dir, "model-" & Guid.NewGuid().ToString("N") & ".xml")
        Call <Model version="2019"><Level id="1" name="F1" elevation="0"/><%= content %></Model>.Save(file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        app.OpenDocumentFile(file)
        Return New ExternalCommandData(ui)
    End Function

    ''' <summary>Writes a family file (the stand-in's family file: a model file holding one family).</summary>
    Friend Shared Function FamilyFile(dir As String, family As XElement) As String
        Dim file = Path.Combine(dir, family.@name & ".rfa")
        Call <Model version="2019"><%= family %></Model>.Save(file)
        Return file
    End Function

    Private Shared Function Rows(file As String) As List(Of String)
        Using stream = IO.File.OpenRead(file)
            Dim sheet = WorkbookFactory.Create(stream).GetSheet("族数据")
            Return Enumerable.Range(0, sheet.LastRowNum + 1).
                Select(Function(i) String.Join("|", sheet.GetRow(i).Cells.Select(Function(c) c.StringCellValue))).ToList()
        End Using
    End Function

    <Test>
    Public Sub ExcelExportWritesEveryFamilyTypeWithItsParameters()
        Dim data = Open(work, Families())
        Dim target = Path.Combine(work, "族数据.xlsx")
        Dim gridRows As Integer
        Dim result As Result
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
              form As New ModalFormDriver(Of OutFamilyDataFrm)(Sub(f)
                                                                   gridRows = f.GridView1.DataRowCount
                                                                   f.btnExport.PerformClick()
                                                               End Sub)
            result = New OutFamilyDataExcelCommd().Execute(data, "", New ElementSet())
            Assert.That(form.Failure, [Is].Null)
            Assert.That(form.Seen, [Is].True)
            Assert.That(dialogs.Shown, [Is].EqualTo({"SaveFileDialog"}))
            Assert.That(boxes.Texts, [Is].EqualTo({"导出成功！"}))
        End Using

        Assert.That(result, [Is].EqualTo(Result.Succeeded))
        Assert.That(gridRows, [Is].EqualTo(5))
        ' a 2007 workbook (zip), one row per parameter under the captions, by category, family and type
        Assert.That(IO.File.ReadAllBytes(target).Take(2), [Is].EqualTo({&H50, &H4B}))
        Assert.That(Rows(target), [Is].EqualTo({
            "族类别|族名称|族类型|参数分组|参数名称|参数值",
            "Doors|单扇门|1000x2100||宽度|1000 mm",
            "Doors|单扇门|1000x2100||型号|M1021",
            "Doors|单扇门|900x2100||宽度|900 mm",
            "Doors|单扇门|900x2100||型号|M0921",
            "StructuralColumns|矩形柱|500x500||b|500 mm"}))
    End Sub

    <Test>
    Public Sub ExcelExportToAnXlsNameWritesTheOlderFormat()
        Dim data = Open(work, Families()(1))
        Dim target = Path.Combine(work, "族数据.xls")
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
              form As New ModalFormDriver(Of OutFamilyDataFrm)(Sub(f) f.btnExport.PerformClick())
            Call New OutFamilyDataExcelCommd().Execute(data, "", New ElementSet())
            Assert.That(boxes.Texts, [Is].EqualTo({"导出成功！"}))
        End Using

        ' an Excel 97-2003 workbook (OLE compound file)
        Assert.That(IO.File.ReadAllBytes(target).Take(4), [Is].EqualTo({&HD0, &HCF, &H11, &HE0}))
        Assert.That(Rows(target).Last(), [Is].EqualTo("StructuralColumns|矩形柱|500x500||b|500 mm"))
    End Sub

    <Test>
    Public Sub ExcelExportOfAModelWithoutFamiliesAsksForNoFile()
        Dim data = Open(work)
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(Path.Combine(work, "x.xlsx")),
              form As New ModalFormDriver(Of OutFamilyDataFrm)(Sub(f) f.btnExport.PerformClick())
            Call New OutFamilyDataExcelCommd().Execute(data, "", New ElementSet())
            Assert.That(boxes.Texts, [Is].EqualTo({"模型中没有族数据！"}))
            Assert.That(dialogs.Shown, [Is].Empty)
        End Using
        Assert.That(Directory.GetFiles(work, "*.xls*"), [Is].Empty)
    End Sub

    Private Shared Function ExportJson(data As ExternalCommandData, familyFile As String, folder As String, Optional beforeExport As Action = Nothing) As List(Of String)
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(familyFile, folder),
              form As New ModalFormDriver(Of OutFamilyDataJsonFrm)(Sub(f)
                                                                       f.btnImport.PerformClick()
                                                                       If beforeExport IsNot Nothing Then beforeExport()
                                                                       f.btnExprot.PerformClick()
                                                                   End Sub)
            Dim result = New OutFamilyDataJsonCommd().Execute(data, "", New ElementSet())
            Assert.That(form.Failure, [Is].Null)
            Assert.That(result, [Is].EqualTo(Result.Succeeded))
            Assert.That(dialogs.Shown, [Is].EqualTo({"OpenFileDialog", "FolderBrowserDialog"}))
            Return boxes.Texts
        End Using
    End Function

    Private Shared Function Parameters(jsonFile As String) As List(Of String)
        Return JArray.Parse(IO.File.ReadAllText(jsonFile)).
            Select(Function(p) p.Value(Of String)("AttributeName") & "=" & p.Value(Of String)("AttributeValue")).ToList()
    End Function

    <Test>
    Public Sub JsonExportWritesTheFirstTypesParametersAndLeavesTheModelAsItWas()
        Dim data = Open(work)
        Dim doc = data.Application.ActiveUIDocument.Document
        Dim family = FamilyFile(work, Families()(0))
        Dim folder = Directory.CreateDirectory(Path.Combine(work, "out")).FullName

        Assert.That(ExportJson(data, family, folder), [Is].EqualTo({"全部导出成功！"}))

        Assert.That(Parameters(Path.Combine(folder, "单扇门.json")), [Is].EqualTo({"宽度=900 mm", "型号=M0921"}))
        ' the family was loaded only to be read
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Family)).GetElementCount(), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub JsonExportTakesAFamilyAlreadyInTheModelFromTheModel()
        Dim data = Open(work, Families())
        ' the file's door type is wider than the model's
        Dim inFile = Families()(0)
        inFile.<Symbol>.First().<Param>.First().@value = "1200"
        Dim family = FamilyFile(work, inFile)

        Assert.That(ExportJson(data, family, work), [Is].EqualTo({"全部导出成功！"}))
        Assert.That(Parameters(Path.Combine(work, "单扇门.json")).First(), [Is].EqualTo("宽度=900 mm"))
    End Sub

    <Test>
    Public Sub JsonExportOfAFamilyFileGoneBeforeTheExportNamesItAsFailed()
        Dim data = Open(work)
        Dim family = FamilyFile(work, Families()(1))

        Dim texts = ExportJson(data, family, work, Sub() IO.File.Delete(family))

        Assert.That(texts, [Is].EqualTo({"模型中没有该族:矩形柱.rfa", "以下文件导出失败:" & vbCrLf & family}))
        Assert.That(Directory.GetFiles(work, "*.json"), [Is].Empty)
    End Sub
End Class
