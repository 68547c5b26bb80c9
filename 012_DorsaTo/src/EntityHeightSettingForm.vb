' Lists clear-height analysis results in a DevExpress grid, summarises them in a label, and
' exports them to an .xls workbook through NPOI. The grid's data source is the shared state:
' ReSetTable or OpenReprot binds a list, DataSourceChanged recounts it, and closing the form
' copies the rows back into ClearHightSet.ClearHeightDatas. A double-click passes this form to the
' external Revit handler. ChangeModel, the IModelChangeUpdata member, then crops a 3D view to the
' focused row's region and selects that row's element.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid.Views.Grid
Imports FuncIxreVik
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class EntityHeightSettingForm
    Implements IModelChangeUpdata
    Public Property doc As Document
    Public Property uidoc As UIDocument
    Public Property soild As Solid
    Public Property IsRegionAnalysis As Boolean
    Public ClearHightSet As ClearHightSetting
    Private Sub EntityHeightSettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gvHeightAnalysis.ExpandAllGroups()
    End Sub


    ''' <summary>
    ''' Binding a new list raises gvHeightAnalysis_DataSourceChanged, which refreshes the summary
    ''' label.
    ''' </summary>
    Public Sub ReSetTable(ByRef lisRegionData As List(Of ClearHeightData))
        gcHeightAnalysis.DataSource = lisRegionData
    End Sub
    '展开树形图
    Private Sub btnExpandAll_Click(sender As Object, e As EventArgs) Handles btnExpandAll.Click
        gvHeightAnalysis.ExpandAllGroups()
    End Sub
    '收缩树形图
    Private Sub btnCo_Click(sender As Object, e As EventArgs) Handles btnCo.Click
        gvHeightAnalysis.CollapseAllGroups()
    End Sub
    Private Sub gcHeightAnalysis_DoubleClick(sender As Object, e As EventArgs) Handles gcHeightAnalysis.DoubleClick
        ' Registers this form with the handler and raises its event with an empty argument; the
        ' view work for the focused row is in ChangeModel.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise("")

    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
    '导出
    Private Sub btnExcelOutput_Click(sender As Object, e As EventArgs) Handles btnExcelOutput.Click
        Try

            Dim saveFile As New SaveFileDialog()
            Dim QueryFilePath = Path.GetDirectoryName(doc.PathName) + "\" + Path.GetFileNameWithoutExtension(doc.PathName) + ".xls"

            saveFile.InitialDirectory = System.IO.Path.GetDirectoryName(doc.PathName)
            saveFile.Title = "净高分析报告"
            saveFile.Filter = "Excle表格文件(*.xls)|*.xls"
            saveFile.FileName = "净高分析报告" + ".xls"
            ' Cancelling the dialog writes nothing.
            If (saveFile.ShowDialog <> DialogResult.OK) Then
                Exit Sub
            End If
            If File.Exists(saveFile.FileName) Then
                If MessageBox.Show(Me, String.Format("已存在文件""{0}""，是否覆盖？", saveFile.FileName), "Excel导出", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                    Exit Sub
                End If
            End If
            '构建excel
            Dim book As New HSSFWorkbook
            Dim sheet As ISheet = book.CreateSheet("净高分析报告")


            ' Row 0 takes every grid column caption in collection order, but the data cells below
            ' use fixed positions 0 to 7, so headers line up only if the columns keep this order.
            Dim Titlerow As IRow = sheet.CreateRow(0)

            For k As Integer = 0 To gvHeightAnalysis.Columns.Count - 1
                Titlerow.CreateCell(k).SetCellValue(gvHeightAnalysis.Columns(k).Caption)
            Next
            Dim I As Integer
            I = 1
            ' Reads the bound list rather than the view, so the grid's sorting, filtering and
            ' grouping are not reflected; data starts at row 1, under the header.
            For Each DataRowData As ClearHeightData In gcHeightAnalysis.DataSource
                Dim row As IRow = sheet.CreateRow(I)
                row.CreateCell(0).SetCellValue(DataRowData.Name.ToString())
                row.CreateCell(1).SetCellValue(DataRowData.ID.ToString())
                row.CreateCell(2).SetCellValue(DataRowData.ComponentType.ToString)
                row.CreateCell(3).SetCellValue(DataRowData.ElementFrom)
                row.CreateCell(4).SetCellValue(DataRowData.ClearHeight.ToString())
                row.CreateCell(5).SetCellValue(DataRowData.ClearHeightExpectation.ToString())
                row.CreateCell(6).SetCellValue(DataRowData.AdjusemengtValue.ToString())
                row.CreateCell(7).SetCellValue(DataRowData.RegionName)

                I += 1
            Next


            '写入
            Dim ms = New MemoryStream()
            ' The whole workbook is serialised in memory and then written in one call;
            ' FileMode.Create truncates an existing file.
            book.Write(ms)
            Using fs As FileStream = New FileStream(saveFile.FileName, FileMode.Create, FileAccess.Write)
                Dim data = ms.ToArray()
                fs.Write(data, 0, data.Length)
                fs.Flush()
                data = Nothing
            End Using
            If MessageBox.Show(Me, "已成功导出Excel到""" & saveFile.FileName & """是否打开？", "导出Excel", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Process.Start(saveFile.FileName)
            End If


        Catch ex As Exception
            ' Any failure during dialog, build or write is only reported here.
            MessageBox.Show(Me, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EntityHeightSettingForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveReport()
    End Sub
    Public Sub SaveReport()
        ' With nothing bound there is nothing to save.
        If gcHeightAnalysis.DataSource Is Nothing Then
            Return
        End If
        ' When the grid is bound to the very list held by ClearHightSet, clearing it below would
        ' empty the source being copied, so the copy is skipped.
        If gcHeightAnalysis.DataSource Is ClearHightSet.ClearHeightDatas Then
            Return
        End If
        ' Clear then re-add leaves the shared list with the same items in the same order as the
        ' grid.
        ClearHightSet.ClearHeightDatas.Clear()
        For Each itemData As ClearHeightData In gcHeightAnalysis.DataSource
            ClearHightSet.ClearHeightDatas.Add(itemData)
        Next
    End Sub
    Public Sub OpenReprot()
        ' A missing or empty saved list leaves the grid as it is.
        If ClearHightSet Is Nothing OrElse ClearHightSet.ClearHeightDatas.Count = 0 Then
            Return
        End If
        ' Binds the shared list itself, so a later SaveReport sees the same reference and returns
        ' early.
        gcHeightAnalysis.DataSource = ClearHightSet.ClearHeightDatas
    End Sub
    Private Sub gvHeightAnalysis_DataSourceChanged(sender As Object, e As EventArgs) Handles gvHeightAnalysis.DataSourceChanged
        ' Example: five rows from regions A, A, B, C, C with two marked as linked give 3 regions,
        ' 5 components, 3 local and 2 linked.
        Dim LinkCount As Integer = 0
        Dim hashRegionName As New HashSet(Of String)
        Dim hashPhonName As New HashSet(Of String)
        Dim listClearData As List(Of ClearHeightData) = gcHeightAnalysis.DataSource
        '统计不满足要求的区域数目
        For Each clearData In listClearData
            hashRegionName.Add(clearData.RegionName)
            If clearData.ElementFrom = "链接模型" Then
                LinkCount += 1
            End If
        Next
        ' Both branches differ only in calling the groups regions or rooms.
        If IsRegionAnalysis Then
            lbTips.Text = "当前分析区域有" & hashRegionName.Count & "个,其中不满足要求的构件有" & listClearData.Count & "个，本地模型有" & listClearData.Count - LinkCount & "个,链接模型有" & LinkCount & "个。"
        Else
            lbTips.Text = "当前分析房间有" & hashRegionName.Count & "个,其中不满足要求的构件有" & listClearData.Count & "个，本地模型有" & listClearData.Count - LinkCount & "个,链接模型有" & LinkCount & "个。"
        End If

    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        Try


            ' Works on the focused grid row only; with no focus the method does nothing.
            Dim clearHeightData As ClearHeightData = gvHeightAnalysis.GetFocusedRow
            If clearHeightData Is Nothing Then
                Return
            End If
            Dim viewCollection = New FilteredElementCollector(CurDoc).OfClass(GetType(View3D))
            Dim targetView As View3D = Nothing
            ' Takes the first 3D view whose type element resolves.
            For Each item As View3D In viewCollection
                Dim type = CurDoc.GetElement(item.GetTypeId())
                If type Is Nothing Then
                    Continue For
                End If
                targetView = item
                Exit For
            Next
            ' Turns on the view's section-box parameter, found by its display name; a failure
            ' rolls back and the method goes on.
            Dim parameter As Parameter = targetView.GetParameters("剖面框")(0)
            Dim tran As Transaction
            tran = New Transaction(CurDoc, "eventhing")
            Try
                tran.Start()
                parameter.Set(1)
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
            End Try
            ' This makes the view active outside any transaction, because the active view cannot
            ' change while one is open.
            If targetView.Id <> CurUIDoc.ActiveView.Id Then
                CurUIDoc.ActiveView = targetView
            End If
            ' The region's min and max corners are stored in local coordinates, so each is mapped
            ' to model space as x·BasisX + y·BasisY + z·BasisZ + Origin. With identity bases and
            ' origin (10,0,0), min (1,2,3) becomes (11,2,3).
            Dim trans1 = clearHeightData.regionSoild.GetTransform()
            Dim loopBoundingBox As BoundingBoxXYZ = targetView.CropBox
            Dim xx = clearHeightData.regionSoild.min.X
            Dim yy = clearHeightData.regionSoild.min.Y
            Dim zz = clearHeightData.regionSoild.min.Z
            Dim viewbasisX As XYZ = trans1.BasisX
            Dim viewY As XYZ = trans1.BasisY
            Dim viewZ As XYZ = trans1.BasisZ
            Dim vieworigin As XYZ = trans1.Origin
            Dim xxx = xx * viewbasisX.X + yy * viewY.X + zz * viewZ.X + vieworigin.X
            Dim yyy = xx * viewbasisX.Y + yy * viewY.Y + zz * viewZ.Y + vieworigin.Y
            Dim zzz = xx * viewbasisX.Z + yy * viewY.Z + zz * viewZ.Z + vieworigin.Z
            Dim lOri = trans1.Inverse.OfPoint(New XYZ(1, 1, 1))

            Dim pMin As New XYZ(xxx, yyy, zzz)
            '最高点
            xx = clearHeightData.regionSoild.Max.X
            yy = clearHeightData.regionSoild.Max.Y
            zz = clearHeightData.regionSoild.Max.Z
            Dim xxx2 = xx * viewbasisX.X + yy * viewY.X + zz * viewZ.X + vieworigin.X
            Dim yyy2 = xx * viewbasisX.Y + yy * viewY.Y + zz * viewZ.Y + vieworigin.Y
            Dim zzz2 = xx * viewbasisX.Z + yy * viewY.Z + zz * viewZ.Z + vieworigin.Z
            ' Raises the top by 3.28083989501312, which is one metre in Revit's internal feet, so
            ' the box extends above the region.
            Dim Pmax As New XYZ(xxx2, yyy2, zzz2 + 3.28083989501312)
            Dim MaxBox As New BoundingBoxXYZ()
            MaxBox.Min = pMin
            MaxBox.Max = Pmax

            Dim tran2 As Transaction
            tran2 = New Transaction(CurDoc, "eventhing")
            Try
                tran2.Start()
                ' Section box and selection share one transaction, so if the ID parse or element
                ' lookup fails, the box change is rolled back too.
                targetView.SetSectionBox(MaxBox)
                Dim listElementId = New List(Of ElementId)
                Dim ElementId = New ElementId(Integer.Parse(clearHeightData.ID))
                Dim element As Element = CurDoc.GetElement(ElementId)
                listElementId.Add(element.Id)
                CurUIDoc.Selection.SetElementIds(listElementId)
                tran2.Commit()
            Catch ex As Exception
                tran2.RollBack()
            End Try
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' One grid row; the export writes its fields in the order Name, ID, ComponentType,
    ''' ElementFrom, ClearHeight, ClearHeightExpectation, AdjusemengtValue, RegionName.
    ''' </summary>
    Public Class ClearHeightData
        Public Property Name As String
        Public Property ID As Double
        Public Property ClearHeight As Double
        Public Property ClearHeightExpectation As Double
        Public Property AdjusemengtValue As Double
        Public Property RegionName As String
        Public Property ElementFrom As String
        Public Property ComponentType As String
        Public Property regionSoild As New SolidPlan
    End Class
    ''' <summary>
    ''' Holds a region's min and max corners in local coordinates, together with the bases and
    ''' origin that place them in the model.
    ''' </summary>
    Public Class SolidPlan
        Public Max As New XYZ
        Public Property min As New XYZ
        Public Property TranX As New XYZ
        Public Property TranY As New XYZ
        Public Property TranZ As New XYZ
        Public Property TranOri As New XYZ

        ''' <summary>
        ''' Starts from identity and replaces origin and all three bases with the stored vectors,
        ''' without checking that they are orthonormal.
        ''' </summary>
        Public Function GetTransform() As Transform
            Dim loopTran As Transform = Transform.Identity
            loopTran.Origin = TranOri
            loopTran.BasisX = TranX
            loopTran.BasisY = TranY
            loopTran.BasisZ = TranZ
            Return loopTran
        End Function
    End Class

End Class
