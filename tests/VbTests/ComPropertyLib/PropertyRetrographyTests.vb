Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.XSSF.UserModel
Imports NUnit.Framework

''' <summary>
''' 017's 属性反写 (PropertyRetrographyCmd, no licence check) on a model of the Revit stand-in: 导入 reads a sheet as
''' the window's 导出 writes it (row 0 the parameter ids, row 1 their names, then one element a row, its id first) and
''' writes each value into the element's parameter of that name and id, in one transaction.
''' </summary>
<TestFixture>
Public Class PropertyRetrographyTests
    Private _doc As Document
    Private _data As ExternalCommandData
    Private _form As ComPropertyLib.PropertyRetrographyFrm
    Private _files As New List(Of String)

    <SetUp>
    Public Sub OpenModel()
        ' the window's groups of categories are the shipped PropertyConfig\属性反写.xml beside the add-in
        Dim file As String = Temp(".xml")
        Call <Model version="2019">
                 <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/>
                 <WallType id="4" name="200" width="200"/>
                 <Wall id="5" type="4" baseLevel="2" topLevel="3" baseOffset="0" topOffset="0"><Line from="0,0,0" to="6000,0,0"/>
                     <Param name="施工单位" type="Text" value="甲"/><Param name="段号" type="Integer" value="1"/></Wall>
                 <Wall id="6" type="4" baseLevel="2" topLevel="3" baseOffset="0" topOffset="0"><Line from="0,0,0" to="0,6000,0"/>
                     <Param name="施工单位" type="Text" value="甲"/><Param name="段号" type="Integer" value="1"/></Wall>
             </Model>.Save(file)
        Dim app As New Application("2019")
        Dim ui As New UIApplication(app)
        _doc = app.OpenDocumentFile(file)
        _data = New ExternalCommandData(ui)
        ' the add-in's start registers its stored properties (the data set the window keeps its settings in)
        RevitModels.ShippedPropertyClasses(_doc)
    End Sub

    <TearDown>
    Public Sub CloseAll()
        If _form IsNot Nothing AndAlso Not _form.IsDisposed Then _form.Close()
        For Each f In _files
            If IO.File.Exists(f) Then IO.File.Delete(f)
        Next
    End Sub

    Private Function Temp(ext As String) As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "retro-" & Guid.NewGuid().ToString("N") & ext)
        _files.Add(file)
        Return file
    End Function

    Private Function Param(id As Integer, name As String) As Parameter
        Return _doc.GetElement(New ElementId(id)).LookupParameter(name)
    End Function

    ''' <summary>A sheet as 导出 lays it out: ids, names, then rows of element id and values.</summary>
    Private Function Sheet(ids As Object(), names As String(), ParamArray rows As Object()()) As String
        Dim file As String = Temp(".xlsx")
        Dim book As New XSSFWorkbook()
        Dim sh = book.CreateSheet("属性")
        Dim all As New List(Of Object()) From {ids, names}
        all.AddRange(rows)
        For r = 0 To all.Count - 1
            Dim row = sh.CreateRow(r)
            For c = 0 To all(r).Length - 1
                If all(r)(c) Is Nothing Then Continue For
                If TypeOf all(r)(c) Is Integer Then
                    row.CreateCell(c).SetCellValue(CDbl(all(r)(c)))
                Else
                    row.CreateCell(c).SetCellValue(CStr(all(r)(c)))
                End If
            Next
        Next
        Using fs As New IO.FileStream(file, IO.FileMode.Create)
            book.Write(fs)
        End Using
        Return file
    End Function

    ''' <summary>Starts the command and presses 导入, answering the file dialog with the sheet (Nothing: cancel).</summary>
    Private Function Import(sheetFile As String) As List(Of String)
        Using dialogs As New FileDialogDriver(If(sheetFile Is Nothing, New String() {}, {sheetFile}))
            Using boxes As New MessageBoxWatcher()
                Assert.That(New ComPropertyLib.PropertyRetrographyCmd().Execute(_data, "", Nothing), [Is].EqualTo(Result.Succeeded))
                Assert.That(boxes.Texts, [Is].Empty)
                _form = OpenFormsNow().OfType(Of ComPropertyLib.PropertyRetrographyFrm)().Single()
                DirectCast(_form.Controls.Find("btnImport", True).Single(), Windows.Forms.Button).PerformClick()
                Assert.That(dialogs.Shown, [Is].EqualTo({"OpenFileDialog"}))
                Return boxes.Texts
            End Using
        End Using
    End Function

    <Test>
    Public Sub ImportWritesTheSheetsValuesIntoTheElements()
        Dim unit = Param(5, "施工单位").Id.IntegerValue, part = Param(5, "段号").Id.IntegerValue
        Dim file = Sheet({Nothing, unit, part}, {"ID", "施工单位", "段号"}, {5, "乙", "7"}, {6, "丙", "3"})
        Assert.That(Import(file), [Is].EqualTo({"导入成功"}))
        Assert.That(Param(5, "施工单位").AsString(), [Is].EqualTo("乙"))
        Assert.That(Param(5, "段号").AsInteger(), [Is].EqualTo(7))
        Assert.That(Param(6, "施工单位").AsString(), [Is].EqualTo("丙"))
        Assert.That(Param(6, "段号").AsInteger(), [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub OnlyColumnsWhoseIdAndNameBothFitAreWrittenAndMissingFieldsAndUnknownRowsAreSkipped()
        Dim unit = Param(5, "施工单位").Id.IntegerValue, part = Param(5, "段号").Id.IntegerValue
        ' 段号's column carries another parameter's id; row of 6 says 缺少字段; 99 is no element
        Dim file = Sheet({Nothing, unit, unit}, {"ID", "施工单位", "段号"}, {5, "乙", "7"}, {6, "缺少字段", "8"}, {99, "丁", "9"})
        Assert.That(Import(file), [Is].EqualTo({"导入成功"}))
        Assert.That(Param(5, "施工单位").AsString(), [Is].EqualTo("乙"))
        Assert.That(Param(5, "段号").AsInteger(), [Is].EqualTo(1))
        Assert.That(Param(6, "施工单位").AsString(), [Is].EqualTo("甲"))
        Assert.That(Param(6, "段号").AsInteger(), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub AnIdThatIsNoNumberStopsTheImportWithItsErrorAndKeepsNoRow()
        Dim unit = Param(5, "施工单位").Id.IntegerValue, part = Param(5, "段号").Id.IntegerValue
        ' the second row's id is text: the first row's values are undone and no success is reported
        Dim file = Sheet({Nothing, unit, part}, {"ID", "施工单位", "段号"}, {5, "乙", "7"}, {"六", "丙", "3"})
        Dim texts = Import(file)
        Assert.That(texts, Has.Count.EqualTo(1))
        Assert.That(texts, Has.No.Member("导入成功"))
        Assert.That(Param(5, "施工单位").AsString(), [Is].EqualTo("甲"))
        Assert.That(Param(5, "段号").AsInteger(), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub CancelledDialogChangesNothing()
        Assert.That(Import(Nothing), [Is].Empty)
        Assert.That(Param(5, "施工单位").AsString(), [Is].EqualTo("甲"))
    End Sub
End Class
