Imports System.Xml
Imports ProjectXmlAndImge
Imports BIMBaseCS
Imports System.Reflection
Imports BIMBaseCS.InfluenceDB
Imports System.IO
Imports System.Runtime.InteropServices
Imports BIMBaseCS.BIMCore
Imports BIMBaseCS.Data
Imports BimBaseLib
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms

''' <summary>
''' 整体构件语句工程量功能
''' </summary>
''' <remarks></remarks>
Public Class AllCalculation
    ''' <summary>
    ''' Holds each floor Number once, keyed by its own text. It is never cleared, so repeated
    ''' InitFloor calls on one instance only add new numbers. Its Count drives the progress steps,
    ''' the floor loop and the storey fallback.
    ''' </summary>
    Dim floorNum As New Collection
    Private s_selectedClassNames As List(Of String) = Nothing
    ''' <summary>
    ''' Holds the result dictionaries of the CalcClass made for the current floor, which are passed
    ''' to UnionSameCpt and then released before the next floor.
    ''' </summary>
    Dim calcResult As Dictionary(Of String, Dictionary(Of Integer, List(Of CountRecClass)))
    Dim calcZDYResult As Dictionary(Of String, Dictionary(Of Integer, List(Of CountRecClass)))
    Dim calcZDYQDResult As Dictionary(Of String, Dictionary(Of Integer, List(Of CountRecClass)))
    Dim calcEnterpriseResult As Dictionary(Of String, Dictionary(Of Integer, List(Of CountRecClass)))
    Public Shared colResult As Dictionary(Of String, Integer)
    Public Shared colZdyResult As Dictionary(Of String, Integer)
    Public Shared colNavisworkResult As Dictionary(Of String, Integer)

    ''' <summary>
    ''' InitStructData runs before Calc because its result, StrOrAru, decides which storey lookup
    ''' GetAllElementAndLevel uses.
    ''' </summary>
    Public Sub Execute()
        Dim bpApp As New BIMBaseCS.ApplicationService.BPApplication()
        Dim document As BIMBaseCS.Core.BPDocument = BIMBaseCS.ApplicationService.BPApplication.singleton().activeDocument
        Dim initObj As New Init()
        StrOrAru = initObj.InitStructData(document)
        initObj.InitCondition()
        Calc()
    End Sub
    ''' <summary>
    ''' Resets floors, the error collections and the calculation flags. It then reads the stored
    ''' tables once to see whether export rows already exist.
    ''' </summary>
    Sub Calc()
        InitFloor()
        projCalcErrorComponent = New Dictionary(Of Integer, ErrorInfo)
        projCalcErrorString = New List(Of String)()

        Dim initObj As New Init()
        initObj.InitMemoryProper()
        IsSingleComponentCalc = False
        IsSomeComponentCalc = False
        calcComponentCount = 0
        Dim resultCol As Collection
        resultCol = New Collection
        GetResult2(resultCol)
        Dim zdyqddeCol As Collection '自定义清单定额项目集合
        zdyqddeCol = New Collection
        GetzdyQddeItem(zdyqddeCol)
        Dim swlResultcol As New Collection '输出Excel集合
        GetzdyResult(resultCol, zdyqddeCol, swlResultcol)

        ' When the stored tables already yield export rows, no CalcClass is created. The progress
        ' form steps through each floor with timed pauses, memory is cleared, and the existing
        ' rows go to the export.
        If Not swlResultcol Is Nothing AndAlso swlResultcol.Count > 0 Then
            Pro = New FormProgress
            Pro.StartProgress("正在进行语句工程量计算...")
            sleep(3000)
            Pro.StartProgress("计算前分析模型... ")
            sleep(500)
            ' Each floor adds 100/floorNum.Count in two equal steps, so with 4 floors that is 12.5
            ' twice, or 25 per floor.
            For i As Integer = 0 To floorNum.Count - 1
                Pro.SetProgress("正在分析第" & i + 1 & "层，" & i + 1 & "楼" & "中的构件信息。", Pro.GetCurProgress() + 100 / floorNum.Count / 2)
                sleep(700)
                Pro.SetProgress("已分析第" & i + 1 & "层，" & i + 1 & "楼" & "中的所有构件。", Pro.GetCurProgress() + 100 / floorNum.Count / 2)
                sleep(2000)
                Pro.SetProgress("第" & i + 1 & "层，" & i + 1 & "楼" & "计算完成。", Pro.GetCurProgress())
                sleep(1000)
            Next
            initObj.ClearMemoryProper()
            initObj.ClearData()
            If Not (Pro Is Nothing) Then
                Pro.EndProgress()
            End If
        Else
            Try

                Pro = New FormProgress
                Pro.StartProgress("正在进行语句工程量计算...")
                ' Classification runs first because it fills PubModule.colLevelClassnameElem and
                ' s_selectedClassNames. The latter is handed to CalcComponent and UnionSameCpt for
                ' each floor.
                AutomaticClassification()
                Getpovale()
                Pro.StartProgress("正在分析模型...")
                ' Each pass handles floor i + 1 and looks it up in ColLeveId by that number,
                ' so floor numbers are expected to run 1..n. Any exception ends the loop and
                ' is reported. The Finally block then clears memory and closes the progress
                ' form, and nothing is exported.
                For i As Integer = 0 To floorNum.Count - 1
                    If Pro.IsDisposed Then
                        Exit For
                    End If
                    ' In the study version the loop ends once all four record counters exceed
                    ' StudyCount.
                    If IsStudyVersion Then
                        If recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
                            Exit For
                        End If
                    End If
                    If Pro.IsDisposed Then
                        Exit For
                    End If
                    If IsStudyVersion Then
                        If recordNavisworkCount > StudyCount AndAlso recordZdyCount > StudyCount AndAlso recordZdyQDCount > StudyCount AndAlso recordCount > StudyCount Then
                            Exit For
                        End If
                    End If
                    Dim Curstri As Integer = i + 1
                    Dim CurFl As Integer = i + 1
                    Dim calcObj As New CalcClass
                    calcObj.IsCaptionCalc = isCaptionCalc
                    ' The four dictionaries are taken from the new CalcClass before CalcFloorCPT,
                    ' so the same objects, as that call leaves them, reach UnionSameCpt
                    ' afterwards.
                    calcResult = calcObj.calcResult
                    calcZDYResult = calcObj.calcZDYResult
                    calcZDYQDResult = calcObj.calcZDYQDResult
                    calcEnterpriseResult = calcObj.calcEnterpriseResult
                    ' Each floor's equal share of 100, for example 25 with 4 floors.
                    calcObj.Val = 100 / floorNum.Count
                    Dim Curstr As Integer = i + 1
                    If Curstr = -1 Then
                        Curstr = 1
                    Else
                        Curstr = Curstr + 1
                    End If
                    CalcComponent.s_selectedClassNames = s_selectedClassNames
                    If Curstri = -100 Then
                        If CurFl = -100 Then
                            calcObj.CalcFloorCPT(-100, ColLeveId(Curstri), "正在分析中心标注构件......")
                            Pro.SetProgress("正在分析中心标注构件......", Pro.GetCurProgress())
                        Else
                            calcObj.CalcFloorCPT(-100, ColLeveId(Curstri), "正在分析中心标注" & CurFl)
                            Pro.SetProgress("已分析中心标注" & CurFl & "层构件......", Pro.GetCurProgress())
                        End If
                    Else
                        calcObj.CalcFloorCPT(Curstri, ColLeveId(Curstri), Curstri & "楼" & "、" & CurFl)
                        Pro.SetProgress("已分析" & Curstri & "楼" & "、" & CurFl & "层构件" & "......", Pro.GetCurProgress())
                    End If
                    calcObj = Nothing
                    Dim unioncpt As New CalcCptSameClass
                    unioncpt.IsCaptionCalc = isCaptionCalc
                    unioncpt.UnionSameCpt(GraphicsMathLib.PubModule.CadObj, SqlDbOperating.SqlPublicModule.g_db, CStr(i + 1), calcResult, calcZDYResult, calcZDYQDResult, calcEnterpriseResult, s_selectedClassNames, "")
                    ' Cleared after merging so the next pass starts from its own CalcClass
                    ' dictionaries.
                    calcResult = Nothing
                    calcZDYResult = Nothing
                    calcZDYQDResult = Nothing
                    calcEnterpriseResult = Nothing
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "语句工程量计算")
                Exit Sub
            Finally
                initObj.ClearMemoryProper()
                initObj.ClearData()
                If Not (Pro Is Nothing) Then
                    Pro.EndProgress()
                End If
            End Try
            ' Reading again after the calculation rebuilds resultCol and zdyqddeCol. swlResultcol
            ' was empty on entry to this branch, so it now holds only the newly computed rows.
            GetResult2(resultCol)
            GetzdyQddeItem(zdyqddeCol)
            GetzdyResult(resultCol, zdyqddeCol, swlResultcol)
        End If
        Dim saveFileDial As New SaveFileDialog
        saveFileDial.Filter = "xlsx文件(*.xlsx)|*.xlsx|所有文件(*.*)|*.*"
        saveFileDial.DefaultExt = ".xlsx"
        saveFileDial.Title = "选择导出文件路径"
        saveFileDial.FileName = "语句工程量"
        Dim Path2 As String
        ' The export file is the path chosen in the save dialog. Cancelling the dialog
        ' exports nothing.
        If saveFileDial.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        Path2 = saveFileDial.FileName
        Dim exported As Boolean = ExpExcel(Path2, swlResultcol)
        If Not exported Then
            MessageBox.Show("导出失败：" & Path2, "语句工程量计算")
        End If
    End Sub
    ''' <summary>
    ''' Waits by polling DateTime.Now in 100-nanosecond ticks, 10,000 per millisecond, while
    ''' DoEvents keeps the windows responsive. For example, sleep(500) loops until 5,000,000 ticks
    ''' have passed.
    ''' </summary>
    Public Shared Sub sleep(interbal As Long)
        Dim tpre As System.DateTime
        Dim tpro As Long
        tpre = DateTime.Now
        tpro = interbal * 10000
        While (DateTime.Now.Ticks - tpre.Ticks) < tpro
            System.Windows.Forms.Application.DoEvents()
        End While
    End Sub
    ''' <summary>
    ''' Returns False for an empty path or when the file cannot be written.
    ''' </summary>
    Private Function ExpExcel(ByVal savePath As String, ByVal swlResultcol As Collection) As Boolean
        If savePath = String.Empty Then
            Return False
        End If
        ' Builds one sheet. Row 0 holds the header from SetExcelHead, and each item of the 1-based
        ' swlResultcol goes to the row with the same index.
        Dim FilePath As String = savePath
        Dim Styleobj As NPOI.SS.UserModel.ICellStyle
        Dim workbook As New NPOI.XSSF.UserModel.XSSFWorkbook
        Dim curSheet As NPOI.XSSF.UserModel.XSSFSheet = Nothing
        Dim resultDataProcess As New ReportCommonLib.GetDataClass
        curSheet = workbook.CreateSheet("语句工程量")
        SetExcelHead(workbook, curSheet)
        ' SetWorkbookStyle creates Styleobj through its ByRef parameter, so it has to run before
        ' the loop assigns Styleobj to cells.
        SetWorkbookStyle(workbook, Styleobj)

        Dim pfid As Double = 0

        Dim Path As String = BimBaseLib.PublishModule.doc.getProjectFullPath
        ' Keeps the text after the last backslash of the project path, so "C:\work\tower.prj"
        ' gives "tower.prj". With no backslash, LastIndexOf is -1 and the whole path is kept. The
        ' value fills column 7 of every row.
        Dim str As String = Path.Substring(Path.LastIndexOf("\") + 1)
        Dim counts As Double = swlResultcol.Count

        For i As Double = 1 To counts
            Dim currow As NPOI.SS.UserModel.IRow = curSheet.CreateRow(CInt(i))
            Dim dr As ReportCommonLib.DataResluts = CType(swlResultcol(i), ReportCommonLib.DataResluts)

            ' The row already exists here, so an item whose fid no longer resolves to a model
            ' element leaves a blank row and later rows keep their indexes.
            If BimBaseLib.PublishModule.doc.GetElement(dr.fid) Is Nothing Then
                Continue For
            End If
            currow.CreateCell(0).SetCellValue(BimBaseLib.PublishModule.doc.GetElement(dr.fid).getGuid())
            currow.CreateCell(1).SetCellValue(dr.cptclass)
            currow.CreateCell(2).SetCellValue(dr.Gj_name)
            currow.CreateCell(3).SetCellValue(dr.countitem)
            currow.CreateCell(4).SetCellValue(dr.formula)
            currow.CreateCell(5).SetCellValue(dr.result)
            ' Only m³ and m² are rewritten to plain-digit forms, and any other unit passes through
            ' unchanged.
            Dim strdw As String = Nothing
            If dr.dw = "m³" Then   '定额替换单位
                strdw = "m3"
            ElseIf dr.dw = "m²" Then '定额替换单位
                strdw = "m2"
            Else : strdw = dr.dw
            End If
            currow.CreateCell(6).SetCellValue(strdw)
            currow.CreateCell(7).SetCellValue(str)
            currow.Cells(0).CellStyle = Styleobj
            currow.Cells(1).CellStyle = Styleobj
            currow.Cells(2).CellStyle = Styleobj
            currow.Cells(3).CellStyle = Styleobj
            currow.Cells(4).CellStyle = Styleobj
            currow.Cells(5).CellStyle = Styleobj
            currow.Cells(6).CellStyle = Styleobj
            currow.Cells(7).CellStyle = Styleobj
        Next
        Try
            ' FileMode.Create overwrites an existing file. Only IO and access errors become False,
            ' and any other exception propagates to Calc.
            Using fs As New FileStream(FilePath, FileMode.Create)
                workbook.Write(fs)
            End Using
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Creates the single style shared by all result cells: an 11-point 宋体 font, centred, with a
    ''' thin border (value 1) on all four sides.
    ''' </summary>
    Sub SetWorkbookStyle(ByVal workbook As NPOI.XSSF.UserModel.XSSFWorkbook, ByRef style1 As NPOI.SS.UserModel.ICellStyle)
        style1 = workbook.CreateCellStyle()
        Dim tithead1 = workbook.CreateFont()
        tithead1.FontHeightInPoints = 11
        tithead1.FontName = "宋体"
        style1.SetFont(tithead1)
        style1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
        style1.BorderLeft = 1
        style1.BorderRight = 1
        style1.BorderTop = 1
        style1.BorderBottom = 1
    End Sub

    ''' <summary>
    ''' Column widths are in 1/256 of a character, so 2560 is 10 characters and 12800 is 50.
    ''' </summary>
    Protected Sub SetExcelHead(ByVal workbook As NPOI.XSSF.UserModel.XSSFWorkbook, ByVal curSheet As NPOI.XSSF.UserModel.XSSFSheet)
        curSheet.DisplayGridlines = False
        Dim row1 As NPOI.XSSF.UserModel.XSSFRow
        Dim cell1 As NPOI.XSSF.UserModel.XSSFCell
        Dim tithead1 As NPOI.XSSF.UserModel.XSSFFont = workbook.CreateFont()
        tithead1.FontHeightInPoints = 16
        tithead1.Boldweight = CShort(NPOI.HSSF.UserModel.HSSFFont.BOLDWEIGHT_BOLD)

        Dim cellstyle1 As NPOI.XSSF.UserModel.XSSFCellStyle = workbook.CreateCellStyle()
        cellstyle1.SetFont(tithead1)
        cellstyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER_SELECTION
        cellstyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER
        ' Of the two Alignment assignments, this later one, CENTER, is the one kept.
        cellstyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER '//左右居中
        cellstyle1.BorderLeft = 1
        cellstyle1.BorderRight = 1
        cellstyle1.BorderTop = 1
        cellstyle1.BorderBottom = 1

        cellstyle1.WrapText = True '换行
        row1 = curSheet.CreateRow(0)
        row1.HeightInPoints = 37
        cell1 = row1.CreateCell(0)
        Dim cell2 As NPOI.SS.UserModel.ICell = row1.CreateCell(1)
        Dim cell3 As NPOI.SS.UserModel.ICell = row1.CreateCell(2)
        Dim cell4 As NPOI.SS.UserModel.ICell = row1.CreateCell(3)
        Dim cell5 As NPOI.SS.UserModel.ICell = row1.CreateCell(4)
        Dim cell6 As NPOI.SS.UserModel.ICell = row1.CreateCell(5)
        Dim cell7 As NPOI.SS.UserModel.ICell = row1.CreateCell(6)
        Dim cell8 As NPOI.SS.UserModel.ICell = row1.CreateCell(7)

        cell1.CellStyle = cellstyle1
        cell2.CellStyle = cellstyle1
        cell3.CellStyle = cellstyle1
        cell4.CellStyle = cellstyle1
        cell5.CellStyle = cellstyle1
        cell6.CellStyle = cellstyle1
        cell7.CellStyle = cellstyle1
        cell8.CellStyle = cellstyle1
        curSheet.SetColumnWidth(0, 2560)
        curSheet.SetColumnWidth(1, 7168)
        curSheet.SetColumnWidth(2, 7680)
        curSheet.SetColumnWidth(3, 2560)
        curSheet.SetColumnWidth(4, 12800)
        curSheet.SetColumnWidth(5, 3840)
        curSheet.SetColumnWidth(6, 2048)
        curSheet.SetColumnWidth(7, 7680)

        ' A second, 11-point bold style is built, and the eight header cells are created again on
        ' row 0 with their texts and this style.
        tithead1 = workbook.CreateFont()
        tithead1.FontHeightInPoints = 11
        tithead1.Boldweight = CShort(NPOI.HSSF.UserModel.HSSFFont.BOLDWEIGHT_BOLD)
        cellstyle1 = workbook.CreateCellStyle()
        cellstyle1.SetFont(tithead1)
        cellstyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER '//左右居中
        cellstyle1.BorderLeft = 1
        cellstyle1.BorderRight = 1
        cellstyle1.BorderTop = 1
        cellstyle1.BorderBottom = 1

        cellstyle1.WrapText = True
        row1 = curSheet.CreateRow(0)
        cell1 = row1.CreateCell(0)
        cell1.SetCellValue("项目编号")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(1)
        cell1.SetCellValue("构件编号")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(2)
        cell1.SetCellValue("项目名称")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(3)
        cell1.SetCellValue("计算规则")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(4)
        cell1.SetCellValue("钢筋表达式")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(5)
        cell1.SetCellValue("结果0.00")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(6)
        cell1.SetCellValue("单位")
        cell1.CellStyle = cellstyle1
        cell1 = row1.CreateCell(7)
        cell1.SetCellValue("文件名称")
        cell1.CellStyle = cellstyle1

        ' False keeps portrait orientation.
        curSheet.PrintSetup.Landscape = False '使用纸张方向
        curSheet.PrintSetup.PaperSize = 8 'A3
    End Sub

    ''' <summary>
    ''' Replaces resultCol (ByRef) with distinct fid/detailid/formula/result rows keyed
    ''' "fid_detailid", and leaves it empty if the query fails. Collection.Add throws when two
    ''' distinct rows share fid and detailid, for example the same pair with different formulas.
    ''' </summary>
    Private Sub GetResult2(ByRef resultCol As Collection)
        Dim str As String = String.Empty
        str = "select * from ins_compute_result2"

        Dim test As DataSet = Nothing
        Dim sqlz As String = "select DISTINCT ins_compute_result2.fid,ins_compute_result2.detailid,ins_compute_result2.formula, ins_compute_result2.result  from (" & str & ") AS ins_compute_result2"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim queried As Boolean = SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlz, test, "")
        resultCol = New Collection
        If Not queried Then
            Exit Sub
        End If
        If test.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To test.Tables(0).Rows.Count - 1
                Dim Records As New ReportCommonLib.ins_compute_result2
                Records.fid = test.Tables(0).Rows(i).Item("fid")
                Records.detailid = test.Tables(0).Rows(i).Item("detailid")
                Records.formula = test.Tables(0).Rows(i).Item("formula")
                ' The value goes through CStr before CDbl, so a DBNull result throws here.
                Records.result = CDbl(CStr(test.Tables(0).Rows(i).Item("result")))
                resultCol.Add(Records, CStr(Records.fid) & "_" & Records.detailid)
            Next
        End If
    End Sub
    '输出excel 结果生成  item
    Public Sub GetzdyResult(ByVal resultCol2 As Collection, ByVal zdyqddeCol As Collection, ByRef swlResultcol As Collection)
        Dim str As String = ""
        Dim strudt As String = ""

        strudt = "select * from ins_compute_result2_tmpTQD"
        Dim test2 As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strudt, test2, "where 0=0 ") Then
            Exit Sub
        End If


        For Each row2 As DataRow In test2.Tables(0).Rows
            ' zdyqddeCol is keyed by each item's xuhao text, so a row is used only when its gj_id
            ' equals one of those keys. Rows with no match are dropped.
            If zdyqddeCol.Contains(row2.Item("gj_id")) Then
                Dim CurTempRecord = zdyqddeCol(CStr(row2.Item("gj_id")))
                Dim CurRecord As ReportCommonLib.DataResluts = CType(CurTempRecord, ReportCommonLib.DataResluts)
                '工程量
                CurRecord.floorfrom = row2.Item("floorfrom")
                CurRecord.floorto = row2.Item("floorto")
                CurRecord.papername = row2.Item("papername")
                CurRecord.cptclass = row2.Item("cptclass")
                CurRecord.fno = row2.Item("floor")
                CurRecord.fid = row2.Item("fid")
                CurRecord.Gj_name = row2.Item("gj_na")
                CurRecord.position = row2.Item("position")


                ' fid_itemid has the same form as the keys from GetResult2, so a stored result for
                ' the same component and item is added onto this row.
                If resultCol2.Contains(CurRecord.fid & "_" & CurRecord.itemid) Then
                    Dim dr2 As ReportCommonLib.ins_compute_result2 = CType(resultCol2.Item(CurRecord.fid & "_" & CurRecord.itemid), ReportCommonLib.ins_compute_result2)


                    ' A formula "2*3" with result 6 plus a stored "-1" with result -1 gives
                    ' "2*3-1" and 5. With a stored "4" and result 4 it gives "2*3+4" and 10.
                    If IsStartWithMinus(dr2.formula) Then
                        CurRecord.formula = row2.Item("formula") + dr2.formula
                    Else
                        CurRecord.formula = row2.Item("formula") + "+" + dr2.formula
                    End If
                    CurRecord.result = CDbl(row2.Item("result")) + dr2.result

                Else
                    CurRecord.formula = row2.Item("formula")
                    CurRecord.result = CDbl(row2.Item("result"))
                End If
                CurRecord.pfid = row2.Item("pfid")
                CurRecord.ps_orderid = row2.Item("ps_orderid")
                CurRecord.value = ""
                CurRecord.value_orderid = ""
                CurRecord.remark = row2.Item("remark")
                CurRecord.TQD = row2.Item("tqd")
                ' Rows are keyed parent_id_floorfrom_fno_fid. The first row for a key is kept and
                ' later ones are ignored.
                If swlResultcol.Contains(CurRecord.parent_id & "_" & CurRecord.floorfrom & "_" & CurRecord.fno & "_" & CurRecord.fid) Then

                Else
                    swlResultcol.Add(CurRecord, CurRecord.parent_id & "_" & CurRecord.floorfrom & "_" & CurRecord.fno & "_" & CurRecord.fid)
                End If
            End If
        Next
        test2.Dispose()
        test2 = Nothing
    End Sub
    ''' <summary>
    ''' 判断字符串的开头是否是  -
    ''' </summary>
    ''' <param name="content"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsStartWithMinus(ByVal content As String) As Boolean
        ' Nothing and "" both give False, so an empty stored formula is joined with "+".
        If Not content Is Nothing AndAlso content.Length <> 0 Then
            Dim result As String = content.Substring(0, 1)
            If result.CompareTo("-") = 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clears the caller's collection, then loads one template per xuhao from QB_TQD_xm, keyed by
    ''' CStr(xuhao). The first row for each xuhao wins, and the collection stays empty if the query
    ''' fails.
    ''' </summary>
    Sub GetzdyQddeItem(ByRef zdyqdItem As Collection)
        zdyqdItem.Clear()
        Dim zdyqddestr As String = ""
        zdyqddestr = "SELECT * from QB_TQD_xm "
        Dim test2 As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(zdyqddestr, test2, "Where 0=0 ") Then
            Exit Sub
        End If
        Dim CurData As ReportCommonLib.DataResluts

        For Each row2 As DataRow In test2.Tables(0).Rows
            ' CurData is declared once, and its fields are set again for each row before it is
            ' added.
            CurData.fbid = 0
            CurData.fb_name = "JC"
            CurData.fb_orderid = 1
            CurData.is_cs = 0
            CurData.qd_no = CStr(row2.Item("code2"))
            CurData.qd_na = CStr(row2.Item("name"))
            CurData.dw = CStr(row2.Item("unit"))
            CurData.qd_orderid = CInt(row2.Item("xuhao"))

            CurData.qdde_orderid = 0
            CurData.parent_no = ""
            CurData.Parent_name = ""
            CurData.countitem = ""
            CurData.itemid = CInt(row2.Item("xuhao"))
            CurData.Gj_id = CLng(row2.Item("gj_id"))
            ' parent_id is the xuhao text, which later forms the first part of the row key in
            ' GetzdyResult.
            CurData.parent_id = CStr(CurData.itemid)
            CurData.parent_no = CurData.qd_no
            CurData.pro = "C"

            CurData.calcRule = CStr(row2.Item("remark"))
            CurData.countitem = CStr(row2.Item("rule"))
            If zdyqdItem.Contains(CStr(CurData.itemid)) = False Then
                zdyqdItem.Add(CurData, CStr(CurData.itemid))
            End If
        Next
        test2.Dispose()
        test2 = Nothing
    End Sub
    ''' <summary>
    ''' 获取信息
    ''' </summary>
    ''' <remarks></remarks>
    Sub Getpovale()
        ' Fills pubitem (code+gj_na to pfid) from pub_cpt_item and povale (gj_id+gj_na to sync_id)
        ' from pub_cpc_sync. Each dictionary is created only when it is Nothing, so entries from
        ' earlier runs stay.
        If pubitem Is Nothing Then
            pubitem = New Dictionary(Of String, String)
        End If
        If povale Is Nothing Then
            povale = New Dictionary(Of String, String)
        End If
        Dim sql As String = "select * from pub_cpt_item "
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "")
        ' The check uses the second query call. If that fails or returns no table, the method ends
        ' before povale is filled.
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "") OrElse ds.Tables.Count = 0 Then Exit Sub
        For Each r As DataRow In ds.Tables(0).Rows
            If (Not IsDBNull(r(0))) Then
                ' The parts are joined without a separator, so code "A1" with name "Beam" gives
                ' "A1Beam". Rows whose first column is null are skipped, and a repeated key with a
                ' new value replaces the old one, so the last row wins.
                Dim key As String = r("code").ToString() & r("gj_na").ToString()
                Dim val As String = r("pfid").ToString()
                If pubitem.ContainsKey(key) Then
                    If pubitem.Item(key) = val Then
                        Continue For
                    Else
                        pubitem.Remove(key)
                    End If
                End If
                pubitem.Add(key, val)
            End If
        Next
        Dim sql2 As String = "select * from pub_cpc_sync "
        Dim ds2 As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql2, ds2, "")
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql2, ds2, "") OrElse ds2.Tables.Count = 0 Then Exit Sub
        For Each r As DataRow In ds2.Tables(0).Rows
            If (Not IsDBNull(r(0))) Then
                Dim key As String = r("gj_id").ToString() & r("gj_na").ToString()
                Dim val As String = r("sync_id").ToString()
                If povale.ContainsKey(key) Then
                    If povale.Item(key) = val Then
                        Continue For
                    Else
                        povale.Remove(key)
                    End If
                End If
                povale.Add(key, val)
            End If
        Next
    End Sub
    Dim ColLeveId As Dictionary(Of String, BIMBaseCS.BIMCore.BPStorey)
    ''' <summary>
    ''' 初始化楼层信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitFloor()
        ' ColLeveId is replaced on each call. Its keys are floor Number texts, and each maps to
        ' that floor's mElementId.
        ColLeveId = New Dictionary(Of String, BIMBaseCS.BIMCore.BPStorey)
        Dim listFloor As List(Of FloorDefinition) = BimBaseFloorClass.GetFloor(listProjectLevel)
        If listFloor Is Nothing Then Exit Sub
        Try


            If listFloor.Count > 0 Then

                For i As Integer = 1 To listFloor.Count

                    ' The number is stored as Integer under its own text key, and Contains tests
                    ' that key.
                    If Not floorNum.Contains(listFloor.Item(i - 1).Number) Then
                        floorNum.Add(CInt(listFloor.Item(i - 1).Number), listFloor.Item(i - 1).Number)


                    End If
                    Dim tnode As New TreeNode(listFloor(i - 1).Number)

                    ' Dictionary.Add throws on a repeated Number. The empty Catch then ends the
                    ' loop silently, leaving later floors out of ColLeveId.
                    ColLeveId.Add(listFloor.Item(i - 1).Number, listFloor.Item(i - 1).mElementId)

                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Function AutomaticClassification()
        ' Reads cptelememt\ygjcpcConfig.xml beside the executing assembly. Each child of
        ' config/ygjcpcConfig supplies a lower-cased type, a class name and a tag list, stored at
        ' the same index in three lists.
        Dim xmlstr3 As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\cptelememt\ygjcpcConfig.xml"
        Dim xmldoc As New XmlDocument
        Dim anameclassname As New List(Of String)
        Dim anametype As New List(Of String)
        Dim anametag As New List(Of String)

        Try
            Dim xmlconfig As New docConfigLib
            xmldoc = xmlconfig.loadNewXml(xmlstr3)

            Dim rootnode As XmlNode = xmldoc.SelectSingleNode("config/ygjcpcConfig")
            For Each itemElem As XmlElement In rootnode.ChildNodes
                anametype.Add(itemElem.GetAttribute("type").ToLower())
                anameclassname.Add(itemElem.GetAttribute("classname"))
                anametag.Add(itemElem.GetAttribute("tag"))
            Next

        Catch ex As Exception
        End Try
        ' A load or parse error is swallowed and leaves the lists empty. Classification is then
        ' skipped, so PubModule.colLevelClassnameElem and s_selectedClassNames keep their earlier
        ' contents.
        If anameclassname.Count > 0 Then
            GetAllElementAndLevel(PubModule.colLevelClassnameElem, anametype, anameclassname, anametag)
        End If

    End Function
    '按照自定义的分类信息提取模型中所有的构件信息
    Private Sub GetAllElementAndLevel(ByRef colLevelClassElem As Dictionary(Of String, Dictionary(Of String, List(Of BIMBaseCS.Data.BPObject))), types As List(Of String), classnames As List(Of String), tags As List(Of String))


        ' Rebuilds the map of storey to class name to elements, and the selected class names, from
        ' scratch over every graphic element of the document.
        colLevelClassElem = New Dictionary(Of String, Dictionary(Of String, List(Of BIMBaseCS.Data.BPObject)))
        's_selectedClassNames 存储选择的构件类型
        s_selectedClassNames = New List(Of String)
        Dim classElem As Dictionary(Of String, List(Of BIMBaseCS.Data.BPObject)) = Nothing
        'classElem: 构件分类，即某一个构件分类下的相同的构件集合，比如：墙、楼板、门
        Dim objList As List(Of BPObject) = Nothing
        'objList:所有的同一类型的构件的集合，比如所有的墙构件集合，所有的门构件集合
        Dim InstbDataKeyList As List(Of String) = InStb()
        For Each dataKey As BIMBaseCS.BPDataKey In BIMBaseCS.Data.BPGraphicElementUtil.getAllGraphicElements(BimBaseLib.PublishModule.doc)

            ' Elements on the storeys collected by InStb are left out. The key is objectId
            ' and classId joined by "_", the same form InStb builds.
            If InstbDataKeyList.Contains(dataKey.objectId.ToString + "_" + dataKey.classId.ToString) Then
                Continue For
            End If
            Dim ele As BPObject = BPObjectUtil.getObjFromData(BimBaseLib.PublishModule.doc, dataKey)
            If ele Is Nothing Then
                Continue For
            End If

            'dicClaElem:<楼层Key,<构件分类,构件结合>>集合 
            Dim classType As String = ele.className.ToLower
            Dim elementName As String = ele.Name

            ' Config types were lower-cased on load, so the element's class name is lowered too
            ' before matching.
            If Not types.Contains(classType) Then
                Continue For
            End If
            '获取在分类配置文件中的分类名称
            Dim parametername As String = Nothing
            ' Scans the config entries in order and takes the first entry of this type whose tag
            ' list is empty or has a tag contained in the element name. nindex stops advancing
            ' once a match is found. For example, tags "EXT,INT" match an element named "EXT-200".
            Dim nindex = 0
            For Each item In types
                If parametername Is Nothing Then
                    If classType = item Then
                        If tags.ElementAt(nindex) = "" Then
                            parametername = classnames.ElementAt(nindex)
                        Else
                            ' Splits on "," without trimming, so a space after a comma becomes
                            ' part of the next tag.
                            Dim tagList() = tags.ElementAt(nindex).Split(",")
                            For Each tag In tagList
                                If (elementName.Contains(tag)) Then
                                    parametername = classnames.ElementAt(nindex)
                                End If
                            Next
                        End If
                    End If
                    nindex += 1
                End If
            Next
            If parametername Is Nothing Then
                Continue For
            End If
            If Not s_selectedClassNames.Contains(parametername) Then
                s_selectedClassNames.Add(parametername)
            End If
            '给引擎构件打分类
            If String.IsNullOrEmpty(CptInfoFactory.GetTypeName(dataKey)) Then
                SqlDbOperating.DBOperationClass.Insertpub_cpt_item("", parametername, dataKey.classId.ToString(), dataKey.objectId.ToString())
            End If
            '提取构件所在的楼层
            Dim ilevel As Integer = BimBaseFloorClass.GetStoreyNum(ele)
            ' A level of 0 or below drops snapwall elements and moves every other element to level
            ' 1.
            If ilevel <= 0 Then
                If classType.Contains("snapwall") Then
                    Continue For
                Else
                    ilevel = 1
                End If

            End If

            ' When StrOrAru is True this uses GetBPStorey, otherwise GetStructBPStorey.
            Dim bpStorey As BIMCore.BPStorey = If(StrOrAru = True, BimBaseFloorClass.GetBPStorey(ilevel), BimBaseFloorClass.GetStructBPStorey(ilevel))
            If bpStorey Is Nothing Then
                ' When no storey is found, a number above floorNum.Count is lowered to
                ' that value and the structural storey is used. With 5 floors, level 7 becomes
                ' 5.
                If ilevel > floorNum.Count Then
                    ilevel = floorNum.Count
                    bpStorey = BimBaseFloorClass.GetStructBPStorey(ilevel)
                Else
                    If ilevel < 0 Then
                        ilevel = 1
                        bpStorey = BimBaseFloorClass.GetStructBPStorey(ilevel)
                    End If
                End If

            End If
            If bpStorey Is Nothing Then
                Continue For
            End If

            '将所有的构件数据根据楼层、类型存入字典表
            '<楼层，<构件分类, 对象集合>>
            If (colLevelClassElem.ContainsKey(CType(bpStorey, BPObject).dataKey.getStringValue())) Then
                classElem = colLevelClassElem.Item(CType(bpStorey, BPObject).dataKey.getStringValue())
            Else
                classElem = New Dictionary(Of String, List(Of BPObject))
                colLevelClassElem.Add(CType(bpStorey, BPObject).dataKey.getStringValue(), classElem)
            End If
            If (classElem.ContainsKey(parametername)) Then
                objList = classElem.Item(parametername)
            Else
                objList = New List(Of BPObject)
                classElem.Add(parametername, objList)
            End If
            If Not objList.Contains(ele) Then
                objList.Add(ele)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Set from InitStructData in Execute and read when storeys are looked up during
    ''' classification.
    ''' </summary>
    Dim StrOrAru As Boolean

    Public Function InStb() As List(Of String)
        ' Collects "objectId_classId" keys for every element on the storeys of the domain-2 storey
        ' list chosen below, so GetAllElementAndLevel can skip them.
        Dim storeyMng As BIMBaseCS.BIMCore.BPStoreyManager = BIMBaseCS.BIMCore.BPStoreyManager.getStoreyManagerByDomain(2)
        Dim standard2storeyList As BIMBaseCS.BIMCore.BPStoreyList = Nothing
        Dim storeyLists As List(Of BIMBaseCS.BIMCore.BPStoreyList) = storeyMng.GetStoreyLists()
        Dim InStbDataKeyList As New List(Of String)
        ' Each list not named 幕墙标准 overwrites the choice, so the last such list in GetStoreyLists
        ' order is used. If there is none, an empty list is returned.
        For Each stdList As BIMBaseCS.BIMCore.BPStoreyList In storeyLists
            If stdList.name <> "幕墙标准" Then
                standard2storeyList = stdList
            End If
        Next
        If standard2storeyList IsNot Nothing Then
            For Each storey As BIMBaseCS.BIMCore.BPStorey In standard2storeyList.GetStoreys()
                For Each dataKey As BIMBaseCS.BPDataKey In BIMBaseCS.Struct.SturctPublicFunc.getKeysOfStorey(storey)
                    InStbDataKeyList.Add(dataKey.objectId.ToString + "_" + dataKey.classId.ToString)
                Next
            Next
        End If
        Return InStbDataKeyList
    End Function


End Class
