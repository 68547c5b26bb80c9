Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports DigitalModelingLib

''' <summary>
''' 013's 桩分层算量 window (LayeredPileFoundationFrm, which LayeredPileFoundationExecute opens): closing it keeps the
''' piles' soil layers and the colour settings beside the project (桩.xls, 颜色.xls), and the next window reads them back.
''' The window's Init can't run here (its handler's GUIDs come from hidden strings), so the reading is called as Init
''' calls it.
''' </summary>
<TestFixture>
Public Class LayeredPileTests
    <Test>
    Public Sub LayersAndColoursKeptOnClosing_AreReadBackByTheNextWindow()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "piles-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim file As String = IO.Path.Combine(folder, "model.xml")
        Call <Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>.Save(file)
        Dim doc As Document = New Application("2019").OpenDocumentFile(file)
        Call New FuncIxreVik.Init().Init(folder & "\", doc)

        Using first As New LayeredPileFoundationFrm()
            first.PoleData.Add(New GdcDataClass("ZH1", 12.5, 3, "粉质黏土", "2",
                                                New List(Of GdcDataClass.InfData) From {New GdcDataClass.InfData("A区", "分区")}))
            first.PoleData.Add(New GdcDataClass("ZH1", 12.5, 8.25, "中风化岩", "5"))
            first.ColorSettingData.Add(New DataClass("粉质黏土2", System.Drawing.Color.FromArgb(200, 120, 40)))
            first.Show()
            first.Close()
        End Using

        Using second As New LayeredPileFoundationFrm()
            second.ReadData()
            second.ReadColorData()
            Assert.That(second.PoleData.Select(Function(p) String.Join("|", p.Id, p.Thickness, p.BottomDepth, p.NameOfRockSoil, p.LayerNumber)),
                        [Is].EqualTo({"ZH1|12.5|3|粉质黏土|2", "ZH1|12.5|8.25|中风化岩|5"}))
            ' the sheet's other columns ride along with every pile (headers from the first pile)
            Assert.That(second.PoleData(0).prow.Select(Function(c) c.HeadStr & "=" & c.CellValue), [Is].EqualTo({"分区=A区"}))
            Assert.That(second.ColorSettingData.Select(Function(c) c.Name & "=" & c.Fillcolor.R & "," & c.Fillcolor.G & "," & c.Fillcolor.B),
                        [Is].EqualTo({"粉质黏土2=200,120,40"}))
        End Using
    End Sub

    ''' <summary>导出 to a .xlsx file (the dialog offers it) and 导入 of that file give the piles back.</summary>
    <Test>
    Public Sub PilesExportedAsXlsx_AreImportedBack()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "piles-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using form As New LayeredPileFoundationFrm(), boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(file, file)
            form.PoleData.Add(New GdcDataClass("ZH1", 12.5, 3, "粉质黏土", "2"))
            Assert.That(form.ExportExcel(form.ColorSettingData), [Is].True)
            form.PoleData.Clear()
            Assert.That(form.ReadExcel(), [Is].True)
            Assert.That(boxes.Texts, [Is].Empty)
            Assert.That(form.PoleData.Select(Function(p) String.Join("|", p.Id, p.Thickness, p.BottomDepth, p.NameOfRockSoil, p.LayerNumber)),
                        [Is].EqualTo({"ZH1|12.5|3|粉质黏土|2"}))
        End Using
    End Sub

    ''' <summary>The colour window's 导入 reads every row of a sheet that has a blank row between its rows.</summary>
    <Test>
    Public Sub ColoursImportedFromASheetWithABlankRow_AreAllRead()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "colours-" & Guid.NewGuid().ToString("N") & ".xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim sheet = book.CreateSheet("Sheet1")
        For Each r In {({0, "名称", "颜色"}), ({1, "粉质黏土2", "200,120,40"}), ({3, "中风化岩5", "10,20,30"})}
            Dim row = sheet.CreateRow(CInt(r(0)))
            row.CreateCell(0).SetCellValue(CStr(r(1)))
            row.CreateCell(1).SetCellValue(CStr(r(2)))
        Next
        Using stream = IO.File.Create(file)
            book.Write(stream)
        End Using

        Using owner As New LayeredPileFoundationFrm(), setting As New LayeredColorSetting(owner),
              boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(file)
            Assert.That(setting.ReadExcel(), [Is].True)
            Assert.That(boxes.Texts, [Is].Empty)
            Assert.That(setting.ColorSettingData.Select(Function(c) c.Name & "=" & c.Fillcolor.R & "," & c.Fillcolor.G & "," & c.Fillcolor.B),
                        [Is].EqualTo({"粉质黏土2=200,120,40", "中风化岩5=10,20,30"}))
        End Using
    End Sub
End Class
