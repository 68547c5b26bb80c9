' Loads pile layer records from spreadsheets, shows them in a grid, and sends the selected piles
' to a Revit external event handler that builds pile geometry or refreshes colors. Init must run
' first: it creates the handler and its event, fills the match-name combo box from text parameters
' of pile elements, and reloads the pile and color tables saved beside the Revit document.
' PoleData is the grid's data source, ColorSettingData holds name-to-color pairs, and PoleDataDic
' passes the selected rows, grouped by Id, to the handler. When the form closes, both tables are
' written back to the document folder.
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports System.IO
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports BaseControlLib.Progress
Imports BaseControlLib.Lists
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.XSSF.UserModel
Imports System.ComponentModel
Imports DigitalModelingLib.GdcDataClass

Public Class LayeredPileFoundationFrm
    ''' <summary>
    ''' The handler receives this form through pForm and reads TypeName to decide which action to
    ''' run when m_ExEvent is raised.
    ''' </summary>
    Public m_Handler As LayeredPileFoundation
    Public m_ExEvent As Autodesk.Revit.UI.ExternalEvent
    ''' <summary>
    ''' Name-to-color pairs loaded by ReadColorData and saved by SaveColorData; btnStart refuses to
    ''' run while this list is empty.
    ''' </summary>
    Public ColorSettingData As New List(Of DataClass)
    ''' <summary>
    ''' Bound to the grid, one entry per spreadsheet row; btnStart and the selection handler treat a
    ''' grid row handle as an index into this list.
    ''' </summary>
    Public PoleData As New List(Of GdcDataClass)
    ''' <summary>
    ''' Each inner list holds the accepted header texts for one required column, in the order id,
    ''' length, bottom depth, rock/soil name, layer number. The readers map them to column indexes
    ''' in this order, and the exporters use the first text of each as the header.
    ''' </summary>
    Public HeadList As New List(Of List(Of String))({New List(Of String)({"管径", "D"}), New List(Of String)({"桩长", "H"}), New List(Of String)({"桩底标高", "BottomDepth"}), New List(Of String)({"岩土名称"}), New List(Of String)({"分层号"})})
    ''' <summary>
    ''' Maps each distinct text parameter name found on pile elements to its parameter id; the first
    ''' occurrence of a name wins.
    ''' </summary>
    Public MatchNameDic As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Selected pile rows grouped by Id, each group sorted by BottomDepth in btnStart, for the
    ''' handler to consume.
    ''' </summary>
    Public PoleDataDic As New Dictionary(Of String, List(Of GdcDataClass))
    ''' <summary>
    ''' The handler and event are created before anything else so that any button can raise them.
    ''' ReadData must fill PoleData before the grid is bound to it.
    ''' </summary>
    Public Sub Init()
        m_Handler = New LayeredPileFoundation()
        m_Handler.pForm = Me
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)
        '获取实例参数,匹配下拉框
        Dim elems = GetElementClass.getEleList("桩")
        ' indexSelect counts the names added so far, so it equals the new key's position in
        ' MatchNameDic and therefore in the combo box. i keeps the position of "管径" so that it is
        ' preselected; it stays 0 if that name is absent.
        Dim indexSelect = -1
        Dim i As Integer = 0
        For Each pid In elems
            ' Errors are swallowed per element, so one unreadable element does not stop the scan
            ' of the rest.
            Try
                For Each para As Parameter In PubModule.doc.GetElement(pid).Parameters
                    If Not para.Definition Is Nothing Then
                        If RevitVersionClass.IsParameterType(para, "1") = True Then '是否是文字参数
                            If Not MatchNameDic.ContainsKey(para.Definition.Name) Then
                                indexSelect += 1
                                If para.Definition.Name = "管径" Then
                                    i = indexSelect
                                End If
                                MatchNameDic.Add(para.Definition.Name, para.Id.IntegerValue)
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        Next
        ' With no parameters found, "管径" becomes the only item, which keeps SelectedIndex 0 valid.
        If MatchNameDic.Count = 0 Then
            CbMatchName.Items.Add("管径")
        End If
        CbMatchName.Items.AddRange(MatchNameDic.Keys.ToArray)
        CbMatchName.SelectedIndex = i
        ReadData()
        gcColorSetting.DataSource = PoleData
        ' Clearing the sort keeps grid row order equal to PoleData order, which btnStart and
        ' SelectionChanged rely on.
        gvwColorSetting.ClearSorting()
        gvwColorSetting.RefreshData()
        ReadColorData()
    End Sub

    ''' <summary>
    ''' If GeometryClass.IsFromOpen returns True for the new form, it is discarded; otherwise it is
    ''' shown owned by the Revit main window.
    ''' </summary>
    Private Sub btnColorSetting_Click(sender As Object, e As EventArgs) Handles btnColorSetting.Click
        Dim form As New LayeredColorSetting(Me)
        If GeometryClass.IsFromOpen(form) Then
            form.Dispose()
        Else
            Dim MainWinHandle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            form.Show(Control.FromHandle(MainWinHandle))
        End If
    End Sub

    ''' <summary>
    ''' Either copies the pile in place (zero translation) or edits the given element, then sets its
    ''' elevation offset and its "长度" parameter. SetValueString parses the numbers as display-unit
    ''' text. Like any Revit model change, this must run inside a transaction, e.g. from the
    ''' handler.
    ''' </summary>
    Public Function CopyPole(elem As Element, Optional lenght# = 0, Optional Offset# = 0, Optional isCopy As Boolean = True) As Element
        If isCopy Then
            Dim newid = ElementTransformUtils.CopyElement(PubModule.doc, elem.Id, New XYZ())
            Dim newele = PubModule.doc.GetElement(newid(0))
            newele.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).SetValueString(Offset)
            Dim p = RevitVersionClass.GetElemParameter(newele, "长度")
            If Not p Is Nothing Then
                newele.Parameter(CType(p.Id.IntegerValue, BuiltInParameter)).SetValueString(lenght)
            End If
            Return newele
        Else
            elem.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).SetValueString(Offset)
            Dim p = RevitVersionClass.GetElemParameter(elem, "长度")
            If Not p Is Nothing Then
                elem.Parameter(CType(p.Id.IntegerValue, BuiltInParameter)).SetValueString(lenght)
            End If
            Return elem
        End If
    End Function
    ''' <summary>
    ''' Starts from the element's current overrides in the active view, so other override settings
    ''' are kept. Only the projection fill color, and the pattern when one is given, are replaced.
    ''' </summary>
    Public Sub SetPoleColor(ele As Element, color As System.Drawing.Color, fillPattenele As Element)
        Dim OverrideGraphicSettings As OverrideGraphicSettings = PubModule.doc.ActiveView.GetElementOverrides(ele.Id)
        RevitVersionClass.SetProjectionFillColor(OverrideGraphicSettings, New Autodesk.Revit.DB.Color(color.R, color.G, color.B))
        If Not fillPattenele Is Nothing Then
            RevitVersionClass.SetProjectionFillPatternId(OverrideGraphicSettings, fillPattenele.Id)
        End If
        PubModule.doc.ActiveView.SetElementOverrides(ele.Id, OverrideGraphicSettings)
    End Sub

    ''' <summary>
    ''' Returns the first fill pattern whose name contains "实体填充". When none matches, the loop ends
    ''' and VB returns Nothing, so SetPoleColor then leaves the pattern unchanged.
    ''' </summary>
    Public Function GetFillEle() As Element
        'FilledRegionType
        Dim FillPatternEles As List(Of Element) = New Autodesk.Revit.DB.FilteredElementCollector(PubModule.doc).OfClass(GetType(FillPatternElement)).ToElements
        For Each FillPatternEle In FillPatternEles
            If TypeOf FillPatternEle IsNot FillPatternElement Then Continue For
            Dim grids = DirectCast(FillPatternEle, FillPatternElement).GetFillPattern.GetFillGrids
            If FillPatternEle.Name.Contains("实体填充") Then
                Return FillPatternEle
            End If
        Next
    End Function

    ''' <summary>
    ''' Collects the selected grid rows into PoleDataDic keyed by Id, sorts each group by bottom
    ''' depth, and then queues the geometry action on the handler.
    ''' </summary>
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Dim selectRows = gvwColorSetting.GetSelectedRows
        If selectRows Is Nothing OrElse selectRows.Count = 0 Then
            MsgBox("请先选择需要生成几何的桩数据", MsgBoxStyle.Information, "提示")
            Return
        End If
        If ColorSettingData Is Nothing OrElse ColorSettingData.Count = 0 Then '如果还没有设置颜色
            MsgBox("请先设置颜色，在进行分层", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim i = 0
        ' i follows the position in the data source and is matched against the selected row
        ' handles. For example, selected handles {0, 2} pick PoleData(0) and PoleData(2).
        For Each pole As GdcDataClass In gcColorSetting.DataSource
            If selectRows.Contains(i) Then
                If PoleDataDic.ContainsKey(pole.Id) Then
                    PoleDataDic(pole.Id).Add(pole)
                Else
                    PoleDataDic.Add(pole.Id, New List(Of GdcDataClass)({pole}))
                End If
            End If
            i += 1
        Next
        For Each pleInfo In PoleDataDic '排序 根据桩底高度
            ' The list is refilled in place because replacing a dictionary value while enumerating
            ' it would invalidate the enumerator. For example, bottom depths 12.5, 3.2 become 3.2,
            ' 12.5.
            Dim polelist = pleInfo.Value.OrderBy(Function(x) x.BottomDepth).ToList
            pleInfo.Value.Clear()
            pleInfo.Value.AddRange(polelist)
        Next
        ' Raise only queues the request; the handler reads TypeName later, when Revit runs the
        ' event.
        m_Handler.TypeName = "生成几何"
        m_ExEvent.Raise()
    End Sub

    Private Sub LayeredPileFoundationFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        If ReadExcel() Then
            MessageBox.Show("数据导入完成！", "提示")
        End If
        ' The grid is refreshed even when the import fails, because ReadExcel clears PoleData
        ' before parsing.
        gvwColorSetting.RefreshData()
    End Sub
    ''' <summary>
    ''' 读取材料配置表
    ''' </summary>
    Public Function ReadExcel() As Boolean
        ' Opens a user-chosen workbook, replaces PoleData with its rows from the first sheet, and
        ' returns True only when parsing finishes. A dialog cancel or an unopenable file returns
        ' False.
        Dim n As New OpenFileDialog()
        n.Title = "请选择Excel文件"
        n.Filter = "Excel文件(*.xls)|*.xls|Excel文件(*.xlsx)|*.xlsx"
        If n.ShowDialog() = DialogResult.OK Then
            Dim file As FileStream
            Try
                file = New FileStream(n.FileName, FileMode.Open, FileAccess.Read) 'FileStream读取excel文档
            Catch ex As Exception
                MsgBox("请关闭目标Excel或选择其他文档", MsgBoxStyle.Information, "提示")
                Return False
            End Try
            SingleProgress.Start()
            SingleProgress.SetProgressTipInfo("导入数据中。。。")
            PoleData.Clear()
            Try '解析excel
                Dim sheet As ISheet = Nothing
                Dim wk As IWorkbook = Nothing
                ' A file name ending in "x" (.xlsx) is read with XSSF; anything else is read as
                ' .xls with HSSF.
                If (Strings.Right(file.Name, 1) = "x") Then
                    Dim xssfworkbook As New XSSFWorkbook(file) '2007版本使用 
                    sheet = xssfworkbook.GetSheetAt(0)
                    wk = xssfworkbook
                Else
                    Dim xssfworkbook As New HSSFWorkbook(file) '2003版本使用 
                    sheet = xssfworkbook.GetSheetAt(0)
                    wk = xssfworkbook
                End If
                Dim FirstRow = sheet.GetRow(0)
                Dim NumList As New List(Of Integer)
                ' For each HeadList entry, takes the first column whose header text is one of its
                ' aliases. For example, headers D, H, BottomDepth, 岩土名称, 分层号 give NumList
                ' {0,1,2,3,4}. If a required header is missing, NumList is shorter and indexing it
                ' below throws into the catch, so the import reports failure.
                For Each HeadItem In HeadList
                    For i As Integer = 0 To FirstRow.LastCellNum - 1 Step 1
                        Dim strcomValur As String = FirstRow.GetCell(i).ToString
                        If HeadItem.Contains(strcomValur) Then
                            NumList.Add(i)
                            Exit For
                        End If
                    Next
                Next
                Dim num = 0
                ' Data starts on row 1, below the header. Progress is num / LastRowNum * 100, so
                ' it reaches 100 on the last row.
                For i As Integer = 1 To sheet.LastRowNum Step 1
                    num += 1
                    SingleProgress.SetProgress("导入数据中。。。", num / sheet.LastRowNum * 100)
                    Dim row As IRow = sheet.GetRow(i)
                    If row Is Nothing Then
                        Continue For
                    End If
                    Dim cellid As ICell = row.GetCell(NumList(0))
                    Dim celllenght As ICell = row.GetCell(NumList(1))
                    Dim cellBottomDepth As ICell = row.GetCell(NumList(2))
                    Dim cellNameOfRockSoil As ICell = row.GetCell(NumList(3))
                    Dim cellLayerNumber = row.GetCell(NumList(4))

                    Dim id As String = ""
                    If cellid IsNot Nothing Then
                        id = NPOIClass.getCellValue(cellid, wk)
                    End If
                    Dim lenght As String = ""
                    If celllenght IsNot Nothing Then
                        lenght = NPOIClass.getCellValue(celllenght, wk)
                    End If
                    Dim bottomDepth As String = ""
                    If cellBottomDepth IsNot Nothing Then
                        bottomDepth = NPOIClass.getCellValue(cellBottomDepth, wk)
                    End If
                    Dim NameOfRockSoil As String = ""
                    If cellNameOfRockSoil IsNot Nothing Then
                        NameOfRockSoil = NPOIClass.getCellValue(cellNameOfRockSoil, wk)
                    End If

                    Dim cnumber As String = ""
                    If cellLayerNumber IsNot Nothing Then
                        cnumber = NPOIClass.getCellValue(cellLayerNumber, wk)
                    End If

                    ' Rows lacking any of the five required values are skipped silently.
                    If String.IsNullOrEmpty(id) OrElse String.IsNullOrEmpty(lenght) OrElse String.IsNullOrEmpty(bottomDepth) OrElse String.IsNullOrEmpty(NameOfRockSoil) OrElse String.IsNullOrEmpty(cnumber) Then
                        Continue For
                    End If
                    ' Length and bottom depth go through CDbl and are rounded to two decimals,
                    ' e.g. "7.126" becomes 7.13. " 3% " becomes layer number "3". Text that is not
                    ' numeric throws, which aborts the import and keeps the rows already added.
                    Dim info As GdcDataClass = New GdcDataClass(id, Math.Round(CDbl(lenght), 2), Math.Round(CDbl(bottomDepth), 2), NameOfRockSoil, cnumber.Replace("%", "").Trim, SaveRow(row, FirstRow, NumList, wk))
                    PoleData.Add(info)
                Next
            Catch ex As Exception
                MsgBox("请关闭目标Excel或选择其他文档", MsgBoxStyle.Information, "提示")
                SingleProgress.Close()
                Return False
            Finally
                SingleProgress.SetProgress("导入数据中。。。", 100)
            End Try
            SingleProgress.Close()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Collects every column not among the mapped five, pairing the header text with this row's
    ''' value so that SaveData can write them back. Columns with empty header text are dropped, and
    ''' a missing data cell yields "". Columns are only scanned up to the data row's own
    ''' LastCellNum. Any missing argument returns Nothing.
    ''' </summary>
    Public Function SaveRow(Optional ByVal prow As IRow = Nothing, Optional ByVal frow As IRow = Nothing, Optional ByVal NumList As List(Of Integer) = Nothing, Optional ByVal ibook As IWorkbook = Nothing) As List(Of GdcDataClass.InfData)
        Dim InfDataList As New List(Of GdcDataClass.InfData)
        If frow Is Nothing OrElse prow Is Nothing OrElse NumList Is Nothing Then
            Return Nothing
        End If
        If ibook Is Nothing Then
            Return Nothing
        End If
        For i As Integer = 0 To prow.LastCellNum - 1 Step 1
            If NumList.Contains(i) Then
                Continue For
            End If
            Dim cell As ICell = frow.GetCell(i)
            Dim CellStr As String = ""
            If cell Is Nothing Then
                Continue For
            Else
                CellStr = NPOIClass.getCellValue(cell, ibook)
            End If
            If CellStr = "" Then
                Continue For
            Else
                Dim Pcell As ICell = prow.GetCell(i)
                Dim CellValue As String = ""
                If Pcell IsNot Nothing Then
                    CellValue = NPOIClass.getCellValue(Pcell, ibook)
                End If
                InfDataList.Add(New GdcDataClass.InfData(CellValue, CellStr))
            End If
        Next
        Return InfDataList
    End Function
    ''' <summary>
    ''' Reloads the pile table from "桩.xls" in the document's folder, always as .xls, using the same
    ''' header mapping and row rules as ReadExcel. Any failure, including a missing file, silently
    ''' leaves PoleData with whatever was read so far.
    ''' </summary>
    Public Sub ReadData()
        Dim fs As FileStream
        Try
            fs = New FileStream(Path.GetDirectoryName(PubModule.doc.PathName) & "\桩.xls", FileMode.Open, FileAccess.Read) 'FileStream读取excel文档
        Catch ex As Exception
            Return
        End Try
        If fs Is Nothing Then
            Return
        End If
        Try
            Dim NPOIsheet As ISheet = Nothing
            Dim workbook = New HSSFWorkbook(fs)
            NPOIsheet = workbook.GetSheetAt(0)
            Dim FirstRow = NPOIsheet.GetRow(0)
            Dim NumList As New List(Of Integer)
            For Each HeadItem In HeadList
                For i As Integer = 0 To FirstRow.LastCellNum Step 1
                    Dim strcomValur As String = FirstRow.GetCell(i).ToString
                    If HeadItem.Contains(strcomValur) Then
                        NumList.Add(i)
                        Exit For
                    End If
                Next
            Next

            For i As Integer = 1 To NPOIsheet.LastRowNum Step 1
                Dim row As IRow = NPOIsheet.GetRow(i)
                If row Is Nothing Then
                    Continue For
                End If
                Dim cellid As ICell = row.GetCell(NumList(0))
                Dim celllenght As ICell = row.GetCell(NumList(1))
                Dim cellBottomDepth As ICell = row.GetCell(NumList(2))
                Dim cellNameOfRockSoil As ICell = row.GetCell(NumList(3))
                Dim cellLayerNumber = row.GetCell(NumList(4))

                Dim id As String = ""
                If cellid IsNot Nothing Then
                    id = NPOIClass.getCellValue(cellid, workbook)
                End If
                Dim lenght As String = ""
                If celllenght IsNot Nothing Then
                    lenght = NPOIClass.getCellValue(celllenght, workbook)
                End If
                Dim bottomDepth As String = ""
                If cellBottomDepth IsNot Nothing Then
                    bottomDepth = NPOIClass.getCellValue(cellBottomDepth, workbook)
                End If
                Dim NameOfRockSoil As String = ""
                If cellNameOfRockSoil IsNot Nothing Then
                    NameOfRockSoil = NPOIClass.getCellValue(cellNameOfRockSoil, workbook)
                End If

                Dim cnumber As String = ""
                If cellLayerNumber IsNot Nothing Then
                    cnumber = NPOIClass.getCellValue(cellLayerNumber, workbook)
                End If
                If String.IsNullOrEmpty(id) OrElse String.IsNullOrEmpty(lenght) OrElse String.IsNullOrEmpty(bottomDepth) OrElse String.IsNullOrEmpty(NameOfRockSoil) OrElse String.IsNullOrEmpty(cnumber) Then
                    Continue For
                End If
                Dim info As New GdcDataClass(id, Math.Round(CDbl(lenght), 2), Math.Round(CDbl(bottomDepth), 2), NameOfRockSoil, cnumber.Replace("%", "").Trim, SaveRow(row, FirstRow, NumList, workbook))
                PoleData.Add(info)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads "颜色.xls" from the document's folder: column 0 holds the name and column 1 holds
    ''' "R,G,B". A full-width comma is normalized first, e.g. "255，0，0" becomes "255,0,0" and
    ''' Color(255,0,0). The header row fails the pattern and is skipped.
    ''' </summary>
    Public Sub ReadColorData()
        ' Requires exactly three digit groups. A value over 255 still matches, but FromArgb then
        ' throws and ends the read, keeping the colors added so far.
        Dim reg As Regex = New Regex("^\d+,\d+,\d+$")
        Dim fs As FileStream
        Try
            fs = New FileStream(Path.GetDirectoryName(PubModule.doc.PathName) & "\颜色.xls", FileMode.Open, FileAccess.Read) 'FileStream读取excel文档
        Catch ex As Exception
            Return
        End Try
        If fs Is Nothing Then
            Return
        End If
        Try
            Dim NPOIsheet As ISheet = Nothing
            Dim workbook = New HSSFWorkbook(fs)
            NPOIsheet = workbook.GetSheetAt(0)
            For i As Integer = 0 To NPOIsheet.LastRowNum Step 1
                Dim row As IRow = NPOIsheet.GetRow(i)
                If String.IsNullOrEmpty(row.GetCell(0).ToString) OrElse String.IsNullOrEmpty(row.GetCell(1).ToString) Then
                    Continue For
                Else
                    Dim str As String = row.GetCell(1).ToString.Replace("，", ",").Trim
                    If reg.IsMatch(str) Then
                        Dim match As Match = reg.Match(str)
                        Dim spstr = match.Value.Split(",")
                        Dim info As New DataClass(row.GetCell(0).ToString, System.Drawing.Color.FromArgb(CInt(spstr(0)), CInt(spstr(1)), CInt(spstr(2))))
                        ColorSettingData.Add(info)
                    Else
                        '解析失败
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click
        If ExportExcel(ColorSettingData) Then
            MessageBox.Show("导出完成！", "提示")
        End If
    End Sub
    ''' <summary>
    ''' 导出数据
    ''' </summary>
    ''' <param name="ProperData"></param>
    ''' <returns></returns>
    Public Function ExportExcel(ProperData As List(Of DataClass)) As Boolean
        Dim file As New SaveFileDialog
        file.Title = "数据导出"
        file.FileName = "桩文件"
        file.Filter = "Excel文件(*.xls)|*.xls|Excel文件(*.xlsx)|*.xlsx"
        If file.ShowDialog() = DialogResult.OK Then
            SingleProgress.Start()
            SingleProgress.SetProgressTipInfo("导入数据中。。。")
            Dim NPOIbook As IWorkbook = If(Strings.Right(file.FileName, 1) = "x", CType(New XSSFWorkbook(), IWorkbook), New HSSFWorkbook())
            Dim NPOIsheet = NPOIbook.CreateSheet("Sheet1")
            Dim HeadnameList As List(Of String) = HeadList.Select(Function(x) x.First).ToList
            SetRow(NPOIsheet, 0, HeadnameList)
            Dim nun = 1
            For i As Integer = 0 To PoleData.Count - 1
                SingleProgress.SetProgress("导入数据中。。。", i / PoleData.Count * 100)
                Dim poleinfo As GdcDataClass = PoleData(i)
                SetRow(NPOIsheet, nun, New List(Of String) From {poleinfo.Id, poleinfo.Thickness, poleinfo.BottomDepth, poleinfo.NameOfRockSoil, poleinfo.LayerNumber})
                nun += 1
            Next
            Try
                Using fs = System.IO.File.Create(file.FileName)
                    NPOIbook.Write(fs) 'write    
                End Using
            Catch ex As Exception
                MsgBox("请关闭目标Excel或选择其他文档", MsgBoxStyle.Information, "提示")
                SingleProgress.Close()
                Return False
            End Try
            SingleProgress.SetProgress("导出数据中。。。", 100)
            SingleProgress.Close()
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes PoleData to "桩.xls" in the document's folder: the five core columns followed by the
    ''' extra columns. The extra headers are taken from the first record only, so every record is
    ''' expected to carry the same extra columns, in the same order, from one import. Write errors
    ''' are ignored.
    ''' </summary>
    Public Sub SaveData()
        Dim NPOIbook = New HSSFWorkbook()
        Dim NPOIsheet = NPOIbook.CreateSheet("Sheet1")
        Dim HeadnameList As List(Of String) = HeadList.Select(Function(x) x.First).ToList
        If PoleData.Count > 0 Then
            If PoleData.First.prow IsNot Nothing Then
                HeadnameList.AddRange(PoleData.First.prow.Select(Function(x) x.HeadStr).ToList)
            End If
        End If
        SetRow(NPOIsheet, 0, HeadnameList)
        Dim nun = 1
        For i As Integer = 0 To PoleData.Count - 1
            Dim poleinfo As GdcDataClass = PoleData(i)
            Dim strlist As New List(Of String) From {poleinfo.Id, poleinfo.Thickness, poleinfo.BottomDepth, poleinfo.NameOfRockSoil, poleinfo.LayerNumber}
            If poleinfo.prow IsNot Nothing Then
                strlist.AddRange(poleinfo.prow.Select(Function(x) x.CellValue).ToList)
            End If
            SetRow(NPOIsheet, nun, strlist)
            nun += 1
        Next
        Try
            Using fs = System.IO.File.OpenWrite(Path.GetDirectoryName(PubModule.doc.PathName) & "\桩.xls")
                NPOIbook.Write(fs) 'write    
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores each color as "R,G,B" text, the format ReadColorData parses back. The cell fill uses
    ''' the nearest palette color because .xls styles reference indexed palette entries; one style
    ''' is created per row.
    ''' </summary>
    Public Sub SaveColorData()
        Dim NPOIbook = New HSSFWorkbook()
        Dim oPalette = NPOIbook.GetCustomPalette
        Dim NPOIsheet = NPOIbook.CreateSheet("Sheet1")
        Dim row = NPOIsheet.CreateRow(0)
        SetRow(NPOIsheet, 0, New List(Of String)({"名称", "颜色"}))
        Dim nun = 1
        For i As Integer = 0 To ColorSettingData.Count - 1
            Dim row1 As IRow = NPOIsheet.CreateRow(nun)
            Dim cell1 As ICell = row1.CreateCell(0)
            Dim cell2 As ICell = row1.CreateCell(1)
            Dim info As DataClass = ColorSettingData(i)
            cell2.SetCellValue(info.Fillcolor.R & "," & info.Fillcolor.G & "," & info.Fillcolor.B)
            cell1.SetCellValue(info.Name)
            Dim cellstyle1 As ICellStyle = NPOIbook.CreateCellStyle
            Dim Myhssfcolor As HSSFColor = oPalette.FindSimilarColor(info.Fillcolor.R, info.Fillcolor.G, info.Fillcolor.B)
            cellstyle1.FillForegroundColor = Myhssfcolor.Indexed
            cellstyle1.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
            cell1.CellStyle = cellstyle1
            cell2.CellStyle = cellstyle1
            nun += 1
        Next
        Try
            Using fs = System.IO.File.OpenWrite(Path.GetDirectoryName(PubModule.doc.PathName) & "\颜色.xls")
                NPOIbook.Write(fs) 'write    
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the row anew and writes every value as text, so numbers come out as string cells.
    ''' </summary>
    Public Sub SetRow(table As ISheet, rowIndex As Integer, strList As List(Of String))
        Dim row = table.CreateRow(rowIndex)
        For i As Integer = 0 To strList.Count - 1 Step 1
            Dim cell1 = row.CreateCell(i)
            cell1.SetCellValue(strList(i))
        Next
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click '全选
        gvwColorSetting.SelectAll()
    End Sub

    ''' <summary>
    ''' Deselects row by row, covering every row handle from 0 to RowCount - 1.
    ''' </summary>
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        For i As Integer = 0 To gvwColorSetting.RowCount - 1 Step 1
            gvwColorSetting.UnselectRow(i)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors a selection change to all other rows with the same Id, so the layers of one pile are
    ''' selected or cleared together. A negative ControllerRow is ignored, so bulk changes such as
    ''' select-all are not mirrored.
    ''' </summary>
    Private Sub gvwColorSetting_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles gvwColorSetting.SelectionChanged
        Dim Controllerrow As Integer = e.ControllerRow
        If Controllerrow < 0 Then
            Return
        End If
        Dim Controllerrowid = DirectCast(gcColorSetting.DataSource, List(Of GdcDataClass))(Controllerrow).Id
        Dim selectRows = gvwColorSetting.GetSelectedRows
        Dim isselet = True
        ' The rows sharing the Id follow the controller row's new state: selected if it is now in
        ' the selection, otherwise cleared.
        If selectRows.Contains(Controllerrow) Then
            isselet = True
        Else
            isselet = False
        End If
        Dim Index As Integer = 0
        For Each pol As GdcDataClass In gcColorSetting.DataSource
            If Index = Controllerrow Then
                '控制行跳过
                Index += 1
                Continue For
            Else
                If pol.Id = Controllerrowid Then
                    If isselet Then
                        gvwColorSetting.SelectRow(Index) '选择
                    Else
                        gvwColorSetting.UnselectRow(Index) '取消选择
                    End If
                End If
                Index += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Queues the color refresh; the handler does the work when Revit runs the event.
    ''' </summary>
    Private Sub btnUpdateColor_Click(sender As Object, e As EventArgs) Handles btnUpdateColor.Click
        m_Handler.TypeName = "更新颜色"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Both tables are saved on every close, so the next Init reloads the current grid and color
    ''' data.
    ''' </summary>
    Private Sub LayeredPileFoundationFrm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing '关闭后保存数据
        SaveData()
        SaveColorData()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        PoleData.Clear()
        gvwColorSetting.RefreshData()
    End Sub

    ''' <summary>
    ''' The search form gets the grid view so that it can act on its rows directly.
    ''' </summary>
    Private Sub BtnFind_Click(sender As Object, e As EventArgs) Handles BtnFind.Click
        Dim findfrm As New SearchPoleName
        findfrm.gridViewControl = gvwColorSetting
        findfrm.Show(Control.FromHandle(Me.Handle))
    End Sub
End Class
