Imports NPOI.HSSF.UserModel
Imports NUnit.Framework
Imports PlaneDrawLib

''' <summary>
''' 055's 出图设置 (ModifyExportSet, opened from 导出图纸's ExportSheet): the export setting's architecture, structure
''' and annotation layer rules are written to an Excel workbook through print links, one sheet per tab, each under a
''' note row. (ExportSheet itself hosts Revit's WPF preview and doesn't start on Mono.)
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DrawingExportTests
    Private Shared Function Rule(style As String, number As Integer, layer As String) As List(Of DefinitionClass)
        Return New List(Of DefinitionClass) From {New DefinitionClass With {.Style = style, .Number = number, .ComponentStyle = style, .AnnotationStyle = style, .LineHatchName = layer, .Major = "建筑"}}
    End Function

    <Test>
    Public Sub ExportSettingWindow_WritesEachTabOfTheSettingToASheetOfItsOwn()
        ' the window reads the default rules from the shipped PropertyConfig\DwgLayerSet.xml beside the library (none in it)
        Dim book = IO.Path.Combine(IO.Path.GetTempPath(), "export-setting-" & Guid.NewGuid().ToString("N") & ".xls")
        ' as ExportSheet opens it: the settings it read from the project, the chosen one named
        Dim form As New ModifyExportSet With {
            .AllSetting = New Dictionary(Of String, SettingClass) From {
                {"出图", New SettingClass(Rule("墙", 1, "A-WALL"), Rule("结构柱", 2, "S-COLU"), Nothing, Rule("文字注释", 3, "TEXT"), New List(Of DefinitionClass), 0, "AutoCAD 2010 DWG")}},
            .selectedNode = "出图"}
        Try
            form.Show()
            Using boxes As New MessageBoxWatcher(DialogResult.No), dialogs As New FileDialogDriver(book)
                CType(form.Controls.Find("ExportBtn", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"导出成功！是否打开文件"}))
            End Using
        Finally
            form.Close()
        End Try
        Using stream = IO.File.OpenRead(book)
            Dim wb As New HSSFWorkbook(stream)
            Assert.That(Enumerable.Range(0, wb.NumberOfSheets).Select(Function(i) wb.GetSheetName(i)), [Is].EqualTo({"建筑", "结构", "注释"}))
            For Each t In {({0, "墙", "A-WALL"}), ({1, "结构柱", "S-COLU"}), ({2, "文字注释", "TEXT"})}
                Dim sheet = wb.GetSheetAt(CInt(t(0)))
                ' the note on top, then the grid: its captions and the tab's rule
                Assert.That(sheet.GetRow(0).GetCell(0).StringCellValue, [Does].StartWith("1.配置文件调整修改注意书写格式"))
                Dim texts = Enumerable.Range(1, sheet.LastRowNum).Select(Function(r) sheet.GetRow(r)).Where(Function(r) r IsNot Nothing).
                    SelectMany(Function(r) r.Cells.Select(Function(c) c.ToString())).ToList()
                Assert.That(texts, [Has].Member(CStr(t(1))))
                Assert.That(texts, [Has].Member(CStr(t(2))))
            Next
        End Using
    End Sub

    <Test>
    Public Sub RenamingASettingToATakenName_IsRefusedAndKeepsBoth()
        Dim form As New ModifyExportSet With {
            .AllSetting = New Dictionary(Of String, SettingClass) From {
                {"甲", New SettingClass(Rule("墙", 1, "A-WALL"), Rule("结构柱", 2, "S-COLU"), Nothing, Rule("文字注释", 3, "TEXT"), New List(Of DefinitionClass), 0, "AutoCAD 2010 DWG")},
                {"乙", New SettingClass(Rule("墙", 1, "A-WALL"), Rule("结构柱", 2, "S-COLU"), Nothing, Rule("文字注释", 3, "TEXT"), New List(Of DefinitionClass), 0, "AutoCAD 2010 DWG")}},
            .selectedNode = "乙"}
        Try
            form.Show()
            Using boxes As New MessageBoxWatcher(), window As New ModalFormDriver(Of RenamePro)(
                Sub(f)
                    f.Controls.Find("NewName_Re", True).Single().Text = "甲"
                    CType(f.Controls.Find("Rebtn_Re", True).Single(), Button).PerformClick()
                End Sub)
                CType(form.Controls.Find("RenamePro", True).Single(), Button).PerformClick()
                Assert.That(window.Seen, [Is].True)
                Assert.That(boxes.Texts, [Has].One.StartWith("所提供的名称已被使用"))
            End Using
            Assert.That(form.AllSetting.Keys, [Is].EquivalentTo({"甲", "乙"}))
        Finally
            form.Close()
        End Try
    End Sub
End Class
