' Copies duct segment records from the .mdb database chosen on the form into either a SQLite table
' or an .xlsx workbook, with each path started by a button. Both paths log in through DbClass and
' run the same query, which turns each record's parent code set and eight attribute codes into
' text through repeated joins on a code table. Import must call InitDB first to open the SQLite
' connection held in conn, and LoadResult then uses that connection to clear and refill the target
' table. Export builds the workbook with NPOI, adds a header row to each sheet through
' SetDetailExcelHead, and saves it to a file picked in a save dialog.
#Region "Imports"
Imports System.Data.OleDb
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Data.SQLite
Imports RevitPublicClass
Imports Autodesk.Revit.DB.Electrical

Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
Imports SqlDB
Imports ReportCommonLib
#End Region


Public Class BAMForm

    ''' <summary>
    ''' Shared between InitDB and LoadResult: InitDB opens conn, and LoadResult builds a fresh
    ''' command on it, so conn must be open before any import runs.
    ''' </summary>
    Dim dbcmd As SQLiteCommand
    Dim conn As SQLiteConnection
    ''' <summary>
    ''' Replaced with a new DbClass on every import or export click, each logged in to whatever path
    ''' MdbPathTextBox holds at that moment.
    ''' </summary>
    Dim db As DbClass

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ImportButton.Click

        ' If the SQLite path is empty or cannot be opened, the import stops here, before the .mdb
        ' database is touched and before the target table is cleared.
        If Not InitDB(SqlitePathTextBox.Text, "") Then Exit Sub
        '打开MD连接
        db = New DbClass
        db.DbLogin(MdbPathTextBox.Text, "")
        LoadResult()

    End Sub


    ''' <summary>
    ''' Reads the joined records from the .mdb database and replaces the whole contents of the
    ''' SQLite table 分段数据 with them, row by row.
    ''' </summary>
    Private Sub LoadResult()

        Dim irow = 0
        Dim dc As DataSet = Nothing
        ' qm keeps only T_QUOM rows that pass the status, creator and classification filters; each
        ' lookup alias is the same DuctSegment subset of CodeManager.CG_CODE with one code set ID
        ' excluded. CF is matched on the parent code set and gives the set name, while b through i
        ' are matched on V_AttributeItem1 through 8 and give long descriptions. Because these are
        ' LEFT JOINs, a record without a matching code still appears, with NULL in that column.
        ' The sort runs on i and then h ascending, and only f is descending.
        Dim sqlstr1 As String = "SELECT CF.CF_CODESetName AS 基本趟,b.CF_LongDesc as 趟位置,c.CF_LongDesc AS 尺寸说明,d.CF_LongDesc AS 风管系统,e.CF_LongDesc AS 保温材质" &
                            ",f.CF_LongDesc AS 保温厚度,g.CF_LongDesc AS 连通下层,h.CF_LongDesc AS 施工指导,i.CF_LongDesc AS 备注 " &
                            "FROM (SELECT * FROM T_QUOM AS a WHERE a.I_Status <> '1' AND a.V_CreatePerson<> 'tbl_Defdevice' AND a.I_DeviceClassification='1' ) AS qm " &
                            "LEFT JOIN (SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS CF ON qm.V_ParentCodeSetID= CF.V_CodeSetID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS b ON qm.V_AttributeItem1 = b.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS c ON qm.V_AttributeItem2 = c.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS d ON qm.V_AttributeItem3 = d.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS e ON qm.V_AttributeItem4 = e.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS f ON qm.V_AttributeItem5 = f.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS g ON qm.V_AttributeItem6 = g.V_CodeID  " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS h ON qm.V_AttributeItem7 = h.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS i ON qm.V_AttributeItem8 = i.V_CodeID " &
                            "Order By i.CF_LongDesc,h.CF_LongDesc,f.CF_LongDesc desc"

        db.SqlParameters.Clear()
        ' dc starts as Nothing and is tested straight after, so the data set comes back through
        ' this argument; it stays Nothing when no result is returned.
        db.QueryInterfacePara(sqlstr1, dc, "")
        If dc Is Nothing Then
            Exit Sub
        End If
        ' An empty result exits before the DELETE, so the SQLite table keeps its earlier rows
        ' instead of being emptied.
        If dc.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim dr As SQLiteDataReader = Nothing
        Dim collVal As New Collection

        dbcmd = New SQLiteCommand
        dbcmd.Connection = conn

        ' Every existing row is removed first, so each import fully replaces the table rather than
        ' adding to it.
        Dim sql = "Delete From 分段数据"
        dbcmd.CommandText = sql
        dbcmd.ExecuteNonQuery()
        ' Each INSERT runs as a separate statement, so if one fails partway through, the rows
        ' inserted before it stay after the delete.
        For i = 0 To dc.Tables(0).Rows.Count - 1


            ' Values are mapped by position, not by name: query column 2, aliased 尺寸说明, goes into
            ' 说明. Each value has its single quotes doubled so text such as O'Neil stays inside its
            ' literal, and a NULL from the joins becomes an empty string through ToString.
            sql = "Insert Into 分段数据(基本趟,趟位置,说明,风管系统,保温材质,保温厚度,连通下层,施工指导,备注) VALUES(" &
                       "'" &
                       dc.Tables(0).Rows(i)(0).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(1).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(2).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(3).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(4).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(5).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(6).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(7).ToString.Replace("'", "''") & "'," &
                       "'" &
                       dc.Tables(0).Rows(i)(8).ToString.Replace("'", "''") & "'" &
                       ")"

            dbcmd.CommandText = sql
            dbcmd.ExecuteNonQuery()

        Next
        MsgBox("加载完成")
    End Sub

    ''' <summary>
    ''' Returns False for an empty path or for any exception while opening, without showing a
    ''' message; the password is passed through the connection string builder.
    ''' </summary>
    Public Function InitDB(ByVal mdbSource As String, ByVal password As String) As Boolean

        If mdbSource = "" Then Return False
        Try

            ' Disposes the connection from an earlier import so repeated clicks do not leave it
            ' open.
            If conn IsNot Nothing Then conn.Dispose()
            conn = New SQLiteConnection
            Dim cnnStrBld As New SQLiteConnectionStringBuilder
            With cnnStrBld
                .DataSource = mdbSource
                .Password = password
            End With
            conn.ConnectionString = cnnStrBld.ToString
            conn.Open()


            dbcmd = New SQLiteCommand
            dbcmd.Connection = conn
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick an .mdb file, starting in a folder under the application directory that
    ''' is created if it is missing; cancelling leaves the current path unchanged.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim openFileDialog As New OpenFileDialog
        Dim vDir As String = Application.StartupPath
        vDir &= "\RefrenceFiles\标价法数据库"

        If Not System.IO.Directory.Exists(vDir) Then
            System.IO.Directory.CreateDirectory(vDir)
        End If
        openFileDialog.InitialDirectory = vDir
        openFileDialog.Filter = "mdb文件(*.mdb)|*.mdb"
        openFileDialog.DefaultExt = ".mdb"
        openFileDialog.Title = "标价法数据库"
        If openFileDialog.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        MdbPathTextBox.Text = openFileDialog.FileName
    End Sub
    ''' <summary>
    ''' Export does not use the SQLite connection; it reads straight from the .mdb database.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        db = New DbClass
        db.DbLogin(MdbPathTextBox.Text, "")
        ExpExcel()

    End Sub
    ''' <summary>
    ''' Called for the first sheet and again for each overflow sheet, so every sheet gets column
    ''' widths, a bold bordered header row at row 0, and portrait print setup.
    ''' </summary>
    Protected Sub SetDetailExcelHead(ByVal workbook As XSSFWorkbook, ByVal curSheet As XSSFSheet, ByVal headStr As String)

        '不显示网格线
        curSheet.DisplayGridlines = False

        Dim headerRow As XSSFRow
        Dim cell As XSSFCell

        Dim font As XSSFFont = workbook.CreateFont()

        font.FontHeightInPoints = 16 '字号 
        font.Boldweight = 700 '字体加粗 

        Dim format As XSSFCellStyle = workbook.CreateCellStyle()
        format.SetFont(font)
        format.Alignment = HorizontalAlignment.CenterSelection    '标题采用合并居中方式 
        format.VerticalAlignment = VerticalAlignment.CENTER
        format.WrapText = True

        '设置列宽
        curSheet.SetColumnWidth(0, 1024 * 5)
        curSheet.SetColumnWidth(1, 1024 * 5)
        curSheet.SetColumnWidth(2, 1024 * 5)
        curSheet.SetColumnWidth(3, 1024 * 5)
        curSheet.SetColumnWidth(4, 1024 / 2 * 5)
        curSheet.SetColumnWidth(5, 1024 * 45 / 4)
        curSheet.SetColumnWidth(6, 1024 * 5)
        curSheet.SetColumnWidth(7, 1024 * 5)
        curSheet.SetColumnWidth(8, 1024 * 5)

        ' This second font and style are the ones applied to the header cells below.
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = 700
        format = workbook.CreateCellStyle()
        format.SetFont(font)
        format.Alignment = HorizontalAlignment.CENTER    '居中
        format.BorderBottom = BorderStyle.THIN
        format.BorderRight = BorderStyle.THIN
        format.BorderTop = BorderStyle.THIN
        format.BorderLeft = BorderStyle.THIN
        format.WrapText = True


        ' The header text follows the nine query columns in the same order the data loop writes
        ' them.
        headerRow = curSheet.CreateRow(0) '创建一新行 
        cell = headerRow.CreateCell(0)
        cell.SetCellValue("基本趟")
        cell.CellStyle = format

        cell = headerRow.CreateCell(1)
        cell.SetCellValue("趟位置")
        cell.CellStyle = format

        cell = headerRow.CreateCell(2)
        cell.SetCellValue("说明")
        cell.CellStyle = format

        cell = headerRow.CreateCell(3)
        cell.SetCellValue("风管系统")
        cell.CellStyle = format

        cell = headerRow.CreateCell(4)
        cell.SetCellValue("保温材质")
        cell.CellStyle = format
        cell = headerRow.CreateCell(5)
        cell.SetCellValue("保温厚度")
        cell.CellStyle = format

        cell = headerRow.CreateCell(6)
        cell.SetCellValue("连通下层")
        cell.CellStyle = format

        cell = headerRow.CreateCell(7)
        cell.SetCellValue("施工指导")
        cell.CellStyle = format

        cell = headerRow.CreateCell(8)
        cell.SetCellValue("备注")
        cell.CellStyle = format

        curSheet.PrintSetup.Landscape = False  '纸张方向 
        curSheet.PrintSetup.PaperSize = 8      '纸张大小 

    End Sub

    ''' <summary>
    ''' Asks for the output path before querying, so cancelling does no database work. Unlike the
    ''' import, a query that returns zero rows still produces a file with only the header row.
    ''' </summary>
    Private Sub ExpExcel()
        Dim outFileDialog As New SaveFileDialog
        outFileDialog.Filter = "excel文件(*.xlsx)|*.xlsx"
        outFileDialog.DefaultExt = ".xlsx"
        outFileDialog.Title = "输出EXCEL"
        outFileDialog.FileName = "分段数据"
        If outFileDialog.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim FilePath As String = outFileDialog.FileName

        Dim workbook As XSSFWorkbook
        Dim curSheet As XSSFSheet

        workbook = New XSSFWorkbook               '创建工作簿 
        curSheet = workbook.CreateSheet("sheet1")  '创建工作表(页签) 
        ' Numbers the overflow sheets: the first extra sheet is sheet2, the next sheet3, and so
        ' on.
        Dim NotNum = 2

        SetDetailExcelHead(workbook, curSheet, "分段数据")

        Dim sqlstr1 As String = "SELECT CF.CF_CODESetName AS 基本趟,b.CF_LongDesc as 趟位置,c.CF_LongDesc AS 尺寸说明,d.CF_LongDesc AS 风管系统,e.CF_LongDesc AS 保温材质" &
                            ",f.CF_LongDesc AS 保温厚度,g.CF_LongDesc AS 连通下层,h.CF_LongDesc AS 施工指导,i.CF_LongDesc AS 备注 " &
                            "FROM (SELECT * FROM T_QUOM AS a WHERE a.I_Status <> '1' AND a.V_CreatePerson<> 'tbl_Defdevice' AND a.I_DeviceClassification='1' ) AS qm " &
                            "LEFT JOIN (SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS CF ON qm.V_ParentCodeSetID= CF.V_CodeSetID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS b ON qm.V_AttributeItem1 = b.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS c ON qm.V_AttributeItem2 = c.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS d ON qm.V_AttributeItem3 = d.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS e ON qm.V_AttributeItem4 = e.V_CodeID " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS f ON qm.V_AttributeItem5 = f.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS g ON qm.V_AttributeItem6 = g.V_CodeID  " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS h ON qm.V_AttributeItem7 = h.V_CodeID   " &
                            "LEFT JOIN ( SELECT * FROM CodeManager.CG_CODE AS aa WHERE aa.V_Classification = 'DuctSegment' AND aa.V_ParentCodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001' AND aa.V_CodeSetID<>'F13C0431-0B52-457B-91FB-A84AED03E001') AS i ON qm.V_AttributeItem8 = i.V_CodeID " &
                            "Order By i.CF_LongDesc,h.CF_LongDesc,f.CF_LongDesc desc"


        db.SqlParameters.Clear()
        Dim vDatSetDuct As DataSet = Nothing
        db.QueryInterfacePara(sqlstr1, vDatSetDuct, "")
        ' A missing data set ends the export silently, with no file written and no message.
        If vDatSetDuct Is Nothing Then Exit Sub


        ' Data starts at row 1 because SetDetailExcelHead uses row 0 for the header.
        Dim vrow As Integer = 1
        For j = 0 To vDatSetDuct.Tables(0).Rows.Count - 1


            '取数据
            Dim headerRow As XSSFRow
            ' The row index is used and then advanced, so after a row is written vrow always
            ' points to the next free row.
            headerRow = curSheet.CreateRow(vrow)
            vrow += 1
            Dim cell As XSSFCell

            cell = headerRow.CreateCell(0)
            ' Every column is converted to a string before it is passed to SetCellValue.
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(0).ToString)


            cell = headerRow.CreateCell(1)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(1).ToString)


            cell = headerRow.CreateCell(2)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(2).ToString)

            cell = headerRow.CreateCell(3)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(3).ToString)

            cell = headerRow.CreateCell(4)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(4).ToString)
            cell = headerRow.CreateCell(5)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(5).ToString)
            cell = headerRow.CreateCell(6)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(6).ToString)

            cell = headerRow.CreateCell(7)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(7).ToString)

            cell = headerRow.CreateCell(8)
            cell.SetCellValue(vDatSetDuct.Tables(0).Rows(j)(8).ToString)


            ' Rows go to indexes 1 through 65538; once the row at 65538 is written, vrow becomes
            ' 65539, and the next record starts at row 1 of a new sheet with its own header.
            If vrow > 65538 Then
                curSheet = workbook.CreateSheet("sheet" & CStr(NotNum))
                SetDetailExcelHead(workbook, curSheet, "分段数据")
                NotNum += 1
                vrow = 1
            End If
        Next
        Try
            ' FileMode.Create overwrites an existing file of the same name.
            Using files As IO.FileStream = New IO.FileStream(FilePath, IO.FileMode.Create)
                workbook.Write(files)
            End Using

        Catch ex As IO.IOException
            MsgBox("文件被占用，写入失败！", MsgBoxStyle.Information, "提示")
            Return
        End Try

        workbook = Nothing
        curSheet = Nothing
        Call MsgBox("保存完成")
    End Sub

    Private Sub BAMForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
