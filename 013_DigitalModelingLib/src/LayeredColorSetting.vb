' A dialog for editing a list of named fill colors, starting from a copy of the owning
' LayeredPileFoundationFrm's list. The grid is bound to ColorSettingData on load, and every add,
' delete or import changes that list and then refreshes the grid. Import and export use an Excel
' layout with a name column and a color column holding "R,G,B" text, so an exported file can be
' read back in. Only the OK button writes the edited list back to the form.
Imports System
Imports NPOI.HSSF.UserModel
Imports System.IO
Imports System.Collections.Generic
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Util
Imports System.Text.RegularExpressions
Imports ComponentFunctionLib
Imports NPOI.XSSF.UserModel
Imports BaseControlLib
Imports BaseControlLib.Progress

Public Class LayeredColorSetting
    ''' <summary>
    ''' Working list shown in the grid. The constructor copies the form's items into this new list,
    ''' so closing without OK leaves the form's list unchanged.
    ''' </summary>
    Public ColorSettingData As New List(Of DataClass)
    Private Form As LayeredPileFoundationFrm = Nothing
    ''' <summary>
    ''' Each inner list holds the header texts accepted for one column. Their order sets the meaning
    ''' of the indices found in ReadExcel: the first is the name column and the second is the color
    ''' column.
    ''' </summary>
    Public HeadList As New List(Of List(Of String))

    Public Sub New(pForm As LayeredPileFoundationFrm)
        Form = pForm
        For Each item In Form.ColorSettingData
            ColorSettingData.Add(item)
        Next

        InitializeComponent()

        HeadList.Add({"名称"}.ToList)
        HeadList.Add({"颜色"}.ToList)


    End Sub

    ''' <summary>
    ''' Builds the name check from the grid's current DataSource. After load, that DataSource is
    ''' ColorSettingData itself.
    ''' </summary>
    Private Sub AddBtn_Click(sender As Object, e As EventArgs) Handles AddBtn.Click

        Dim data = New List(Of DataClass)
        If Not gcColorSetting.DataSource Is Nothing Then
            data.AddRange(gcColorSetting.DataSource)
        End If

        Dim pile As New DataClass
        Dim Name = "渐变"
        Dim NumberIndex = 0
        ' Finds the first unused numbered name. For example, with "渐变1" and "渐变2" present, the
        ' loop stops at 3 and the new name is "渐变3".
        Do
            NumberIndex += 1
            If Not (data.Count <> 0 AndAlso data.Exists(Function(x) x.Name = Name & NumberIndex)) Then
                Exit Do
            End If
        Loop
        pile.Name = Name & NumberIndex


        Dim ran As New Random
        ' Each channel is drawn from 0 to 254, because the upper bound of Random.Next is
        ' exclusive.
        Dim R = ran.Next(0, 255)
        Dim G = ran.Next(0, 255)
        Dim B = ran.Next(0, 255)

        pile.Fillcolor = Color.FromArgb(R, G, B)


        ColorSettingData.Add(pile)
        gvwColorSetting.RefreshData()
        ' The new item was appended last, so this focuses its row.
        gvwColorSetting.FocusedRowHandle = (ColorSettingData.Count) - 1
    End Sub

    Private Sub DelBtn_Click(sender As Object, e As EventArgs) Handles DelBtn.Click
        Dim Index = gvwColorSetting.FocusedRowHandle
        Dim pile As DataClass = gvwColorSetting.GetRow(gvwColorSetting.FocusedRowHandle)
        ColorSettingData.Remove(pile)
        gvwColorSetting.RefreshData()
        ' Moves focus to the row above the deleted one. When the first row is deleted, focus is
        ' left to the grid.
        If Index >= 1 Then gvwColorSetting.FocusedRowHandle = (Index - 1)
    End Sub

    Private Sub BtnImport_Click(sender As Object, e As EventArgs) Handles BtnImport.Click
        If Me.ReadExcel Then
            MessageBox.Show("导入成功", "提示")
        End If
        gvwColorSetting.RefreshData()
    End Sub

    ''' <summary>
    ''' Returns True only when a file was chosen and parsed without an exception. The list is
    ''' cleared before parsing, so an import replaces the list rather than appending to it.
    ''' </summary>
    Public Function ReadExcel() As Boolean
        ' Takes the first run of three comma-separated integers in the color cell.
        Dim Reg As New Regex("\d+,\d+,\d+")
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        ofd.Title = "选择文件"
        ofd.Filter = "Excel文件(*.xls,*.xlsx)|*.xls;*.xlsx"
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim fs As FileStream
            Try
                ' Any failure to open the file is reported as the file already being open.
                fs = New FileStream(ofd.FileName, FileMode.Open, FileAccess.Read)
            Catch ex As Exception
                MsgBox("该文件已被打开！", 64, "提示")
                Return False
            End Try
            SingleProgress.Start()
            SingleProgress.SetProgressTipInfo("正在读取数据！请等待！")
            Me.ColorSettingData.Clear()
            Try

                Dim workSheet As ISheet = Nothing
                Dim workBook As IWorkbook = Nothing
                ' A file name ending in "x" is treated as .xlsx; anything else is read as .xls.
                If Microsoft.VisualBasic.Right(fs.Name, 1) = "x" Then
                    Dim xssWorkBook As XSSFWorkbook = New XSSFWorkbook(fs)
                    workSheet = xssWorkBook.GetSheetAt(0)
                    workBook = xssWorkBook
                Else
                    Dim hssfWorkBook As HSSFWorkbook = New HSSFWorkbook(fs)
                    workSheet = hssfWorkBook.GetSheetAt(0)
                    workBook = hssfWorkBook
                End If

                Dim HeadRow = workSheet.GetRow(0)
                Dim intCellCount As List(Of Integer) = New List(Of Integer)
                ' For each header group, records the first column in row 0 whose text is in that
                ' group. With headers "颜色","名称", intCellCount becomes {1,0}. If a header is
                ' missing, intCellCount(1) throws below, and the catch reports a format error.
                For Each item In HeadList
                    For i As Integer = 0 To HeadRow.LastCellNum - 1
                        Dim cellStr = HeadRow.GetCell(i).ToString()
                        If item.Contains(cellStr) Then

                            intCellCount.Add(i)
                            Exit For
                        End If
                    Next
                Next

                Dim count As Integer = 0
                For rowIndex As Integer = 1 To workSheet.LastRowNum


                    count += 1
                    ' Progress is rows visited over LastRowNum. With LastRowNum 4, the second data
                    ' row gives 50.
                    SingleProgress.SetProgress("正在读取数据！请等待！", ((count) / (workSheet.LastRowNum)) * 100)
                    Dim RowdataRow = workSheet.GetRow(rowIndex)
                    If RowdataRow Is Nothing Then
                        Continue For
                    End If
                    Dim pileName As String = NPOIClass.getCellValue(RowdataRow.GetCell(intCellCount(0)), workBook)
                    Dim ColorStr As String = NPOIClass.getCellValue(RowdataRow.GetCell(intCellCount(1)), workBook)


                    ' Rows with an empty name or an empty color are skipped without notice.
                    If String.IsNullOrEmpty(pileName) OrElse String.IsNullOrEmpty(ColorStr) Then
                        Continue For
                    End If

                    ' Semicolons become commas, so "12;34;56" is accepted. Text around the numbers
                    ' is ignored, because only the match is split.
                    Dim colorstrs = ColorStr.Replace(";", ",").Trim
                    If (Reg.IsMatch(colorstrs)) Then
                        Dim Matches As Match = Reg.Match(colorstrs)
                        Dim strs = Matches.Value.Split(",")
                        ' The string parts are converted to integers when passed. A part above 255
                        ' makes FromArgb throw, which ends the import through the catch below.
                        Dim pile As New DataClass(pileName.Replace(";", "").Trim, Color.FromArgb(strs(0), strs(1), strs(2)))
                        Me.ColorSettingData.Add(pile)

                    Else

                    End If

                Next

            Catch ex As Exception
                MsgBox("格式不正确！", 64, "提示")
                SingleProgress.Close()
                Return False
            Finally
                ' Runs on both success and failure, before Close is called on either path.
                SingleProgress.SetProgress("正在读取数据！请等待！", 100)
            End Try
            SingleProgress.Close()
            Return True
        End If
        Return False
    End Function

    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click
        If LayeredColorSetting.ExportExcel(ColorSettingData) Then
            MessageBox.Show("导出成功", "提示")
        End If
    End Sub
    ''' <summary>
    ''' Shared so it can export any list. It writes row 0 as headers and one row per item with the
    ''' name in column 0 and "R,G,B" in column 1, which is the format ReadExcel parses.
    ''' </summary>
    Public Shared Function ExportExcel(ProperData As List(Of DataClass)) As Boolean
        Dim sfd As New System.Windows.Forms.SaveFileDialog
        With sfd
            .Title = "另存文件"
            .FileName = "分层土配色方案.xls"
            .Filter = "Excel文件(*.xls)|*.xls"
        End With
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            SingleProgress.Start()
            SingleProgress.SetProgressTipInfo("正在读取数据！请等待！")
            '创建工作薄
            Dim f1 As New HSSFWorkbook
            Dim myPalette As HSSFPalette = f1.GetCustomPalette()
            '创建工作表
            Dim sheet As ISheet = f1.CreateSheet("Sheet1")
            Dim row As IRow = sheet.CreateRow(0)
            Dim icell0 As ICell = row.CreateCell(0)
            Dim icell1 As ICell = row.CreateCell(1)
            icell1.SetCellValue("颜色")
            icell0.SetCellValue("名称")
            Dim currentRow As Integer = 1

            For rowIndex As Integer = 0 To ProperData.Count - 1
                SingleProgress.SetProgress("正在读取数据！请等待！", rowIndex / ProperData.Count * 100)
                Dim rowi As IRow = sheet.CreateRow(currentRow)

                Dim icell0i As ICell = rowi.CreateCell(0)
                Dim icell1i As ICell = rowi.CreateCell(1)
                Dim prodata = ProperData(rowIndex)
                icell1i.SetCellValue(prodata.Fillcolor.R & "," & prodata.Fillcolor.G & "," & prodata.Fillcolor.B)
                icell0i.SetCellValue(prodata.Name)
                Dim style As ICellStyle = f1.CreateCellStyle()
                ' The .xls palette holds a limited set of colors, so the cell fill is only the
                ' nearest palette entry. The exact color survives only in the text.
                Dim similarColor As HSSFColor = myPalette.FindSimilarColor(prodata.Fillcolor.R, prodata.Fillcolor.G, prodata.Fillcolor.B)
                style.FillForegroundColor = similarColor.Indexed
                style.FillPattern = FillPattern.SolidForeground

                icell0i.CellStyle = style
                icell1i.CellStyle = style


                currentRow += 1
            Next

            Try
                ' File.Create overwrites an existing file. A write failure is reported as the file
                ' being open elsewhere.
                Using stm = IO.File.Create(sfd.FileName)
                    f1.Write(stm)
                End Using
            Catch ex As Exception
                MsgBox("请先关闭打开的文件！", 64, "提示")
                SingleProgress.Close()
                Return False
            End Try
            SingleProgress.Close()
            Return True
        End If
        Return False
    End Function

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Hands this dialog's list instance to the form, replacing the form's list.
        Form.ColorSettingData = ColorSettingData
        Me.Close()

    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
    End Sub

    Private Sub LayeredColorSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Binding the list itself is what lets the add, delete and import handlers show their
        ' changes with only RefreshData.
        gcColorSetting.DataSource = ColorSettingData
        gvwColorSetting.ClearSorting()
        gvwColorSetting.RefreshData()
    End Sub

    Private Sub LayeredColorSetting_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub
End Class
