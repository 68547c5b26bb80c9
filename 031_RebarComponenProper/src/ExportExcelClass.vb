' Exports girder reinforcement data from Revit to an .xls workbook. ExportExcel asks for levels
' and class names through ExportExcelFrm and then for a target file. For each level and class pair
' it builds one protected sheet. It collects beam groups into beamInfoDic and their location
' graphics into dicObj, both keyed by element id string. AxisClass then derives axis areas in two
' passes, and ExportExceData writes the rows for each matching key. Every key it handles is
' removed from both dictionaries, so the second pass only sees what the first pass left. A second
' ExportExceData overload fills an ExcelInfoData dictionary instead of writing to a sheet.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports ProjectXmlAndImge
Imports RevitLib
Imports RevitLib.GetRevitElementClass
Imports Func
Imports CadLib
Imports RebarFunc
Imports RebarFunc.RebarGriderClass
Imports DataStructureLib
Imports Graphics2DLib.Graphics2D
Imports RebarComponenProper.RebarComponenProperPublicClass

<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual), JournalingAttribute(JournalingMode.NoCommandData)> _
Public Class ExportExcelClass
    Implements IExternalCommand

    ''' <summary>
    ''' Initialised from the whole document in Execute, and used only to find the axis label printed
    ''' in each beam's title row.
    ''' </summary>
    Public ObjAxis As New AxisClass
    ''' <summary>
    ''' Holds the level ids, as strings, that already have a general-parameter row. It spans every
    ''' sheet of one export, so each level id gets that row only once per run.
    ''' </summary>
    Public PubIdList As New List(Of String)

    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, _
                            ByRef message As String, _
                            elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        ObjAxis.Init(commandData.Application.ActiveUIDocument.Document)
        ' Reset on each run so that a new export writes general-parameter rows again.
        PubIdList = New List(Of String)
        ExportExcel(commandData.Application.ActiveUIDocument.Document, commandData.Application.Application)
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' Writes the beams of one axis pass into curSheet. rowsIndex is ByRef, so the caller's row
    ''' counter advances and the second pass continues below the first. Each beam gets a title row,
    ''' an optional general-parameter row and one row per span.
    ''' </summary>
    Private Sub ExportExceData(ByVal doc As Document, _
                               ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                               ByVal AxesArea() As AxesArea, _
                               ByVal cellstyleLock As NPOI.SS.UserModel.ICellStyle, _
                               ByVal cellunstyleLock As NPOI.SS.UserModel.ICellStyle, _
                               ByRef curSheet As HSSFSheet, _
                               ByRef rowsIndex As Integer, _
                               ByVal floorLevels As List(Of Level), _
                               ByRef dicObj As Dictionary(Of String, GraphicsBlock), _
                               ByRef beamInfoDic As Dictionary(Of String, BeamInfoClass))
        Dim classNameList As New List(Of String)
        If AxesArea IsNot Nothing Then
            For Each axis As AxesArea In AxesArea
                If axis.LR IsNot Nothing Then
                    For Each item As AxesLineType In axis.LR
                        classNameList.Add(item.AxesNum)
                    Next
                End If
                If axis.UD IsNot Nothing Then
                    For Each item As AxesLineType In axis.UD
                        classNameList.Add(item.AxesNum)
                    Next
                End If
            Next
        End If

        Dim cell As NPOI.HSSF.UserModel.HSSFCell
        Dim row As NPOI.HSSF.UserModel.HSSFRow

        ' The axis numbers are used directly as keys of dicObj and beamInfoDic, whose keys are
        ' element id strings. A repeated number finds its entry already removed and is skipped.
        For Each className As String In classNameList
            If dicObj.ContainsKey(className) Then
                ' dicObj is the caller's dictionary, which is later passed to the second
                ' AxisClass.Init. Removing the entry here keeps already written beams out of the
                ' second pass's axis computation.
                dicObj.Remove(className)
            End If

            If Not beamInfoDic.ContainsKey(className) Then
                Continue For
            End If
            ' reobj is a 1-based VB Collection and FKDatacol is a 0-based ArrayList. Span i of the
            ' collection pairs with FKDatacol(i - 1), so FKDatacol must hold at least fkColl.Count
            ' items.
            Dim fkColl As Collection = beamInfoDic(className).reobj
            Dim FKDatacol As ArrayList = beamInfoDic(className).FKDatacol

            ' The first collection item stands for the whole group. It supplies the title, the
            ' level lookup and the ID column of every row of this beam.
            Dim beamObj As NewGriderInfo = fkColl(1)
            row = curSheet.CreateRow(rowsIndex)
            cell = row.CreateCell(0)
            Dim aa As PointDouble() = Nothing
            ObjAxis.GetObjPs(beamObj.Obj.lineObj, aa)

            Dim axisValue As String = ObjAxis.GetAxesNum(aa)
            cell.SetCellValue(beamObj.Obj.element.Name & "-" & axisValue)
            ' The title spans columns 0 to 8, the full width of the header row.
            curSheet.AddMergedRegion(New CellRangeAddress(rowsIndex, rowsIndex, 0, 8))
            rowsIndex += 1

            Dim girderLevel As Element = Nothing
            Dim levelId As Integer = 0
            ' GetpudId fills levelId and girderLevel by reference. girderLevel.Id is read below,
            ' so it must be set whenever the level id is not yet in PubIdList.
            GetpudId(doc, beamObj.Obj.element, floorLevels, levelId, girderLevel)
            ' For example, with two beams on the same level, only the first one written gets a
            ' general-parameter row, even on a later sheet.
            If PubIdList.Contains(levelId.ToString) = False Then
                Dim properCol As New Collection
                properCol = RebarDbClass.GetNewProperCol(doc, beamObj.Obj.element, levelId, beamObj.Obj.element.Id.IntegerValue, girderLevel.Id.IntegerValue)


                row = curSheet.CreateRow(rowsIndex)
                cell = row.CreateCell(0)
                cell.SetCellValue("通用参数")
                cell = row.CreateCell(1)
                cell.SetCellValue("")
                ' Value cells use the unlocked style, so they stay editable once the sheet is
                ' protected.
                cell.CellStyle = cellunstyleLock
                cell = row.CreateCell(2)

                Dim value1 As String = ""
                ' A key missing from properCol leaves the cell as an empty string rather than
                ' failing on Item.
                If properCol.Contains("上通长筋") Then
                    value1 = properCol.Item("上通长筋")
                End If
                cell.SetCellValue(value1)                           '上通长筋
                cell.CellStyle = cellunstyleLock
                cell = row.CreateCell(3)
                cell.SetCellValue("")
                cell.CellStyle = cellunstyleLock
                cell = row.CreateCell(4)

                Dim value2 As String = ""
                If properCol.Contains("上部侧面筋") Then
                    value2 = properCol.Item("上部侧面筋")
                End If
                cell.SetCellValue(value2)                           '上部侧面筋
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(5)

                Dim value3 As String = ""
                If properCol.Contains("下部侧面筋") Then
                    value3 = properCol.Item("下部侧面筋")
                End If
                cell.SetCellValue(value3)                           '下部侧面筋
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(6)

                Dim value4 As String = ""
                If properCol.Contains("拉筋") Then
                    value4 = properCol.Item("拉筋")
                End If
                cell.SetCellValue(value4)                           '拉筋
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(7)

                Dim value5 As String = ""
                If properCol.Contains("l0") Then
                    value5 = properCol.Item("l0")
                End If
                cell.SetCellValue(value5)                           'L0
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(8)
                ' The element id goes into the locked column 8, so the user cannot edit the value
                ' that identifies the beam.
                cell.SetCellValue(beamObj.Obj.element.Id.ToString)
                cell.CellStyle = cellstyleLock

                rowsIndex += 1

                PubIdList.Add(levelId.ToString)
            End If

            Dim filterCount As Integer = fkColl.Count
            ' One row per span, in collection order, reading the span number and bar values from
            ' the matching FKDatacol entry.
            For i As Integer = 1 To filterCount

                Dim filterObj As NewGriderInfo = fkColl(i)
                Dim filterData As GirderFKModel = FKDatacol(i - 1)

                row = curSheet.CreateRow(rowsIndex)

                cell = row.CreateCell(0)
                ' The span number is converted to Double so Excel stores it as a number, not as
                ' text.
                cell.SetCellValue(CDbl(filterData.Girdernum))

                cell = row.CreateCell(1)
                cell.SetCellValue(filterData.Leftsteel)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(2)
                cell.SetCellValue(filterData.Centersteel)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(3)
                cell.SetCellValue(filterData.Rightsteel)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(4)
                cell.SetCellValue(filterData.Bottomsteel)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(5)
                cell.SetCellValue(filterData.Sidesteel)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(6)
                cell.SetCellValue(filterData.Hooppj)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(7)
                cell.SetCellValue(filterData.Tiepiece)
                cell.CellStyle = cellunstyleLock

                cell = row.CreateCell(8)
                cell.SetCellValue(beamObj.Obj.element.Id.ToString)
                cell.CellStyle = cellstyleLock

                rowsIndex += 1
            Next
            ' Dropping the written group keeps the second pass from writing the same beam again.
            beamInfoDic.Remove(className)
        Next
    End Sub

    ''' <summary>
    ''' Walks the same axis numbers as the sheet overload, but returns ExcelInfoData lists keyed by
    ''' element id. It always builds the general item, without the PubIdList check, and it also
    ''' removes handled keys from dicObj and beamInfoDic.
    ''' </summary>
    Private Sub ExportExceData(ByVal doc As Document, _
                               ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                               ByVal AxesArea() As AxesArea, _
                               ByVal floorLevels As List(Of Level), _
                               ByRef dicObj As Dictionary(Of String, GraphicsBlock), _
                               ByRef beamInfoDic As Dictionary(Of String, BeamInfoClass), _
                               ByRef ExcelInfoDataDic As Dictionary(Of ElementId, List(Of ExcelInfoData)))
        Dim classNameList As New List(Of String)
        If AxesArea IsNot Nothing Then
            For Each axis As AxesArea In AxesArea
                If axis.LR IsNot Nothing Then
                    For Each item As AxesLineType In axis.LR
                        classNameList.Add(item.AxesNum)
                    Next
                End If
                If axis.UD IsNot Nothing Then
                    For Each item As AxesLineType In axis.UD
                        classNameList.Add(item.AxesNum)
                    Next
                End If
            Next
        End If
        For Each className As String In classNameList
            Dim excelInfoDataList As New List(Of ExcelInfoData)
            If dicObj.ContainsKey(className) Then
                dicObj.Remove(className)
            End If

            If Not beamInfoDic.ContainsKey(className) Then
                Continue For
            End If
            Dim fkColl As Collection = beamInfoDic(className).reobj
            Dim FKDatacol As ArrayList = beamInfoDic(className).FKDatacol

            Dim beamObj As NewGriderInfo = fkColl(1)

            Dim properCol As New Collection
            Dim girderLevel As Element = Nothing
            Dim levelId As Integer = 0
            GetpudId(doc, beamObj.Obj.element, floorLevels, levelId, girderLevel)
            ' Here girderLevel.Id is read for every beam, so GetpudId must always set girderLevel.
            properCol = RebarDbClass.GetNewProperCol(doc, beamObj.Obj.element, levelId, beamObj.Obj.element.Id.IntegerValue, girderLevel.Id.IntegerValue)

            Dim value1 As String = ""
            If properCol.Contains("上通长筋") Then
                value1 = properCol.Item("上通长筋")
            End If
            Dim value2 As String = ""
            If properCol.Contains("上部侧面筋") Then
                value2 = properCol.Item("上部侧面筋")
            End If
            Dim value3 As String = ""
            If properCol.Contains("下部侧面筋") Then
                value3 = properCol.Item("下部侧面筋")
            End If
            Dim value4 As String = ""
            If properCol.Contains("拉筋") Then
                value4 = properCol.Item("拉筋")
            End If
            Dim value5 As String = ""
            If properCol.Contains("l0") Then
                value5 = properCol.Item("l0")
            End If
            ' Note the field mapping: the through-bar value goes to CenterValue, the upper side
            ' bars to DownValue, the lower side bars to SideValue, the tie bars to HooppjValue and
            ' l0 to LjjValue.
            Dim item0 As New ExcelInfoData
            item0.Ks = "通用参数"
            item0.CenterValue = value1
            item0.DownValue = value2
            item0.SideValue = value3
            item0.HooppjValue = value4
            item0.LjjValue = value5
            excelInfoDataList.Add(item0)

            Dim filterCount As Integer = fkColl.Count
            For i As Integer = 1 To filterCount
                Dim filterObj As NewGriderInfo = fkColl(i)
                Dim filterData As GirderFKModel = FKDatacol(i - 1)
                Dim item As New ExcelInfoData
                item.Ks = CStr(filterData.Girdernum)
                item.LeftValue = filterData.Leftsteel
                item.CenterValue = filterData.Centersteel
                item.RightValue = filterData.Rightsteel
                item.DownValue = filterData.Bottomsteel
                item.SideValue = filterData.Sidesteel
                item.HooppjValue = filterData.Hooppj
                item.LjjValue = filterData.Tiepiece
                excelInfoDataList.Add(item)
            Next

            ' If two groups share a representative element id, only the first list is kept.
            If Not ExcelInfoDataDic.ContainsKey(beamObj.Obj.element.Id) Then
                ExcelInfoDataDic.Add(beamObj.Obj.element.Id, excelInfoDataList)
            End If
            beamInfoDic.Remove(className)
        Next

    End Sub


    ''' <summary>
    ''' Order: level list, the selection form, the save dialog, then building every sheet in memory,
    ''' and finally a single write to disk.
    ''' </summary>
    Public Sub ExportExcel(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application)
        Dim floorLevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
        Dim frm As New ExportExcelFrm
        frm.doc = doc
        frm.ShowDialog()
        ' Cancelling the form ends the command before any file dialog appears or anything is
        ' written.
        If frm.DialogResult = DialogResult.Cancel Then
            Return
        End If

        Dim fileDialog As New SaveFileDialog()
        fileDialog.Filter = "excel file(*.xls)|*.xls"
        fileDialog.DefaultExt = ".xls"
        fileDialog.Title = "Save File"
        fileDialog.FileName = "//"
        If fileDialog.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        Dim fileName As String = fileDialog.FileName

        ' HSSFWorkbook produces the legacy binary .xls format, which matches the dialog filter.
        Dim book As New HSSFWorkbook()

        For Each lev As Level In frm.levelList

            For Each className As String In frm.ClassNameList

                Dim rowsIndex As Integer = 0
                ' The sheet name is the level name and class name joined with no separator, so
                ' level "L1" with class "KL" gives "L1KL".
                Dim curSheet As HSSFSheet = book.CreateSheet(lev.Name & className)
                Dim row As HSSFRow = curSheet.CreateRow(rowsIndex)

                ' Two styles are created for each sheet. The locked one protects headers and IDs,
                ' and the unlocked one leaves data cells editable after ProtectSheet.
                Dim cellstyleLock As ICellStyle = book.CreateCellStyle
                cellstyleLock.IsLocked = True
                Dim cellunstyleLock As ICellStyle = book.CreateCellStyle
                cellunstyleLock.IsLocked = False
                curSheet.ProtectSheet("112")

                Dim cell As HSSFCell = row.CreateCell(0)
                cell.SetCellValue("连梁编号/序号")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(1)
                cell.SetCellValue("左部筋")
                cell = row.CreateCell(2)
                cell.SetCellValue("跨中筋")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(3)
                cell.SetCellValue("右部筋")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(4)
                cell.SetCellValue("底部筋")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(5)
                cell.SetCellValue("侧面钢筋")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(6)
                cell.SetCellValue("箍筋/拉筋")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(7)
                cell.SetCellValue("铰接")
                cell.CellStyle = cellstyleLock
                cell = row.CreateCell(8)
                cell.SetCellValue("ID")
                cell.CellStyle = cellstyleLock
                rowsIndex = rowsIndex + 1
                ' Element ids of the chosen class on this level; each one is grouped with its
                ' related elements below.
                Dim lineIDList As List(Of ElementId) = GetElementIdByClassName(doc, className, lev)
                Dim ExcelInfoDataDic As New Dictionary(Of ElementId, List(Of ExcelInfoData))
                Dim dicObj As New Dictionary(Of String, GraphicsBlock)
                Dim existList As New List(Of ElementId)
                Dim beamInfoDic As New Dictionary(Of String, BeamInfoClass)
                For Each id As ElementId In lineIDList
                    ' Ids already covered by an earlier beam's group (collected through
                    ' GetObjEleList) are skipped, so each group is processed once.
                    If existList.Contains(id) Then
                        Continue For
                    End If
                    Dim beamEle As Element = doc.GetElement(id)
                    Dim reobj As New Collection
                    Dim FKDatacol As ArrayList = Nothing
                    ' GetGriderKsNumber fills reobj with span objects and FKDatacol with matching
                    ' span data. reobj(1) must exist, because it is read next.
                    GetGriderKsNumber(beamEle, reobj, FKDatacol, doc, app)
                    Dim beamObj As NewGriderInfo = reobj(1)
                    If Not dicObj.ContainsKey(beamObj.Obj.element.Id.ToString) Then
                        Dim lineObj As GraphicsBlock = GetLocationGraphy(doc, PubModule.m_app, beamObj.Obj.element)
                        dicObj.Add(beamObj.Obj.element.Id.ToString, lineObj)
                    End If
                    '获取相同的的ID集合，然后再进行合并
                    Dim seIDList As New List(Of ElementId)
                    GetObjEleList(reobj, seIDList)
                    existList.AddRange(seIDList)
                    ' A group whose representative id was already recorded keeps its first entry.
                    If beamInfoDic.ContainsKey(beamObj.Obj.element.Id.ToString) Then
                        Continue For
                    End If
                    Dim bemInfo As New BeamInfoClass
                    bemInfo.FKDatacol = FKDatacol
                    bemInfo.reobj = reobj
                    beamInfoDic.Add(beamObj.Obj.element.Id.ToString, bemInfo)
                Next
                ' First axis pass with True. The second Init with False sees only the dicObj
                ' entries the first ExportExceData call did not remove, and its rows follow the
                ' first pass's rows because rowsIndex is shared.
                Dim objAxis As New AxisClass
                objAxis.Init(doc, dicObj, True)
                Dim AxesArea() As AxesArea = objAxis.AxesArea


                ExportExceData(doc, app, AxesArea, cellstyleLock, cellunstyleLock, curSheet, rowsIndex, floorLevels, dicObj, beamInfoDic)
                objAxis = New AxisClass
                objAxis.Init(doc, dicObj, False)
                AxesArea = objAxis.AxesArea
                ExportExceData(doc, app, AxesArea, cellstyleLock, cellunstyleLock, curSheet, rowsIndex, floorLevels, dicObj, beamInfoDic)
            Next
        Next
        Dim fileStram1 As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file of the same name.
            fileStram1 = New FileStream(fileName, FileMode.Create)

            book.Write(fileStram1)
            fileStram1.Close()
            fileStram1.Dispose()
            ' Setting the stream to Nothing after a successful write lets the Finally block skip a
            ' second Close.
            fileStram1 = Nothing
            MsgBox("导出成功！", MsgBoxStyle.OkOnly, "提示")
        Catch ex As IOException
            ' An IOException, for example when the file is held open elsewhere, shows a message
            ' asking the user to close the file. Nothing is written, and the built workbook is
            ' discarded.
            MsgBox("文件被打开占用，请先关闭文件！", MsgBoxStyle.Information, "失败")
        Finally
            ' Closes the stream when the write failed after it was opened, so the file handle is
            ' released.
            If fileStram1 IsNot Nothing Then
                fileStram1.Close()
            End If
        End Try
    End Sub

End Class
