' Fills a grid with pile-cap rows read from a spreadsheet (a fixed path on load, or a chosen file
' on import) and a second grid with default pile parameters. It also lists generic-model families
' and then their types in two combo boxes. The apply button hands the document, the chosen type
' name and the grid to the handler and raises an external event, so Revit runs the handler later.
' doc must be set before the form loads, because loading already queries it.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Public Class SubstructureForm
    Public doc As Document
    ''' <summary>
    ''' Maps each family id to the ids of its symbols; filled on load and read when the family
    ''' selection changes.
    ''' </summary>
    Public famDica As New Dictionary(Of ElementId, List(Of ElementId))
    Public m_Handler As StructureCreate = New StructureCreate()
    ''' <summary>
    ''' Created when the form is built, so that must happen inside a Revit API context; Raise only
    ''' queues the handler.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    Private Sub Bridge_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim File As String = "C:\Users\Administrator\Desktop\桩号数据表.xlsx"
        Dim workbook As IWorkbook = Nothing
        ' If the default file is absent, workbook stays Nothing, GetExcelData returns at once and
        ' the grid stays empty.
        If (System.IO.File.Exists(File)) Then
            workbook = WorkbookFactory.Create(File)
        End If
        GetExcelData(workbook)

        Dim para As New List(Of ParaClass)
        para.Add(New ParaClass("桩基直径", 1600))
        para.Add(New ParaClass("桩基长度", 5000))
        para.Add(New ParaClass("桩顶高度", 45200))
        para.Add(New ParaClass("桩基深入承台长度", 100))
        GridControl2.DataSource = para

        GetComboboxData()
    End Sub
    Private Sub GetComboboxData()
        Dim lst As List(Of Element) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericModel).OfClass(GetType(FamilySymbol)).ToList
        If lst.Count = 0 Then
            Exit Sub
        End If
        For Each elem As Element In lst
            Dim famId As ElementId = CType(elem, FamilySymbol).Family.Id
            ' Groups symbols by family, e.g. two types of one family give one key holding two ids.
            If Not famDica.ContainsKey(famId) Then
                famDica.Add(famId, New List(Of ElementId))
            End If
            famDica(famId).Add(elem.Id)
        Next
        For Each key As ElementId In famDica.Keys
            Dim fa As String = doc.GetElement(key).Name
            Me.cbox2.Properties.Items.Add(fa)
        Next
        cbox2.SelectedIndex = 0
        cbox2.Text = cbox2.Properties.Items(0)
    End Sub

    Private Sub GetExcelData(workbook As IWorkbook)
        If workbook Is Nothing Then
            Exit Sub
        End If
        Dim pipeCaps As List(Of PipeCapClass) = New List(Of PipeCapClass)()
        Dim sheet As ISheet = workbook.GetSheetAt(0)
        Dim rowcount As Integer = sheet.LastRowNum
        ' Starts at index 1 to skip the header row; LastRowNum is zero-based, so the last row is
        ' included.
        For i As Integer = 1 To rowcount
            Dim row As IRow = sheet.GetRow(i)
            ' A row is skipped if it is missing or any of its first seven cells is absent.
            If row Is Nothing OrElse Enumerable.Range(0, 7).Any(Function(c) row.GetCell(c) Is Nothing) Then Continue For
            Dim pipeCap As PipeCapClass = New PipeCapClass()
            pipeCap._familytype = row(0).StringCellValue
            pipeCap.PipeName = row(1).StringCellValue
            ' A text cell is converted with CType, so text that is not a number throws and stops
            ' the whole read.
            If row(2).CellType = CellType.Numeric Then pipeCap.Xcoord = row(2).NumericCellValue Else pipeCap.Xcoord = CType(row(2).StringCellValue, Double)
            pipeCap.Ycoord = row(3).NumericCellValue
            pipeCap.Zcoord = row(4).NumericCellValue
            If row(5).CellType = CellType.Numeric Then pipeCap.Azimuth = row(5).NumericCellValue Else pipeCap.Azimuth = row(5).StringCellValue
            If row(6).CellType = CellType.Numeric Then pipeCap._paraInfo = row(6).NumericCellValue Else pipeCap._paraInfo = row(6).StringCellValue
            pipeCaps.Add(pipeCap)
        Next
        ' Replaces the grid's previous rows, so an import overwrites what was loaded on start.
        GridControl1.DataSource = pipeCaps
    End Sub

    Private Sub applyBtn_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub importExcel_Click_1(sender As Object, e As EventArgs) Handles importExcel.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Filter = "Excel(*.xlsx)|*.xlsx|Excel(*.xls)|*.xls"
        If ofd.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        '创建流
        Dim fs As FileStream
        Try
            fs = New FileStream(ofd.FileName, FileMode.Open, FileAccess.Read)
        Catch e2 As Exception
            MsgBox("该文件被另一程序打开", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End Try

        Try
            Dim workbook As IWorkbook = WorkbookFactory.Create(fs)
            GetExcelData(workbook)
        Finally
            fs.Dispose()
        End Try
    End Sub


    Private Sub applyBtn_Click_1(sender As Object, e As EventArgs) Handles applyBtn.Click
        ' The handler's fields are set before Raise because its work runs only after this click
        ' returns.
        m_Handler.doc = doc
        m_Handler.zsymbol = Me.cbox3.Text
        m_Handler.controldata = GridControl1
        m_ExEvent.Raise()
    End Sub

    Private Sub cbox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox2.SelectedIndexChanged
        Dim filText As String = Me.cbox2.Text
        Me.cbox3.Properties.Items.Clear()
        For Each key As ElementId In famDica.Keys
            Dim fa As String = doc.GetElement(key).Name
            ' Matching is by name, so every family with the selected name adds its types.
            If Not filText.Equals(fa) Then
                Continue For
            Else
                For Each key_2 As ElementId In famDica(key)
                    Dim fatypeName As String = doc.GetElement(key_2).Name
                    Me.cbox3.Properties.Items.Add(fatypeName)
                    ' Reset on each add, so the selection ends on the first type.
                    Me.cbox3.SelectedIndex = 0
                Next
            End If
        Next
    End Sub

End Class
