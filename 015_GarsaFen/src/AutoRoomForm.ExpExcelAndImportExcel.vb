' Handles the decoration-scheme side of the room form: tree selection, Excel export and Excel
' import. Selecting a tree node records the scheme class in m_selectZsClassName and refreshes the
' type grid through UpdateTypeGrid and ReadOtherProperty. GetZsData builds a table from the
' index-aligned, semicolon-separated lists stored on a "房间设置" text note type. It starts and
' commits its own transaction on doc, and ExpExcel writes that table to an .xls sheet. ImportExcel
' parses each sheet of a chosen workbook, hands the rows to AddNewZsData, and lists the rejected
' entries in an error form.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Electrical
Imports ComponentFunctionLib
Imports System.IO
Imports System.Linq
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports RevitExtension
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib
Imports RevitGeometryLib
Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first two levels under the root are cleared back to white before the clicked node
    ''' is highlighted; any deeper nodes keep their colour.
    ''' </summary>
    Private Sub TreeViewRoomZS_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewRoomZS.AfterSelect
        Dim ZSname As String
        For Each Item As TreeNode In Me.TreeViewRoomZS.Nodes(0).Nodes
            Item.BackColor = System.Drawing.Color.White
            If Item.Nodes.Count <> 0 Then
                For Each Item2 As TreeNode In Item.Nodes
                    Item2.BackColor = System.Drawing.Color.White
                Next
            End If
        Next

        ZSname = ""
        ' Clicking the root only clears the selected class name; the grid is not refreshed and the
        ' root is not highlighted, because the highlight is set inside the Else branch.
        If e.Node.Level = 0 Then
            Me.m_selectZsClassName = ""
        Else
            If e.Node.Level = 1 Then

                '点击一层节点的时候，显示第一个二层的参数
                Me.m_selectZsClassName = e.Node.Text

                ' A class node with no children passes an empty scheme name to UpdateTypeGrid.
                If e.Node.FirstNode IsNot Nothing Then
                    ZSname = e.Node.FirstNode.Text
                End If

                UpdateTypeGrid(Me.m_selectZsClassName, ZSname)

                ' ReadOtherProperty runs after the grid is refreshed, so it sees the newly
                ' selected class.
                ReadOtherProperty()


            ElseIf e.Node.Level = 2 Then


                ' For a scheme node, the class comes from the parent's text and the scheme from
                ' the node's own text.
                Me.m_selectZsClassName = e.Node.Parent.Text
                ZSname = e.Node.Text
                UpdateTypeGrid(Me.m_selectZsClassName, ZSname)
                ReadOtherProperty()
            End If

            e.Node.BackColor = System.Drawing.Color.DodgerBlue
        End If

    End Sub

    Public Sub ExpExcel(sender As Object, e As System.EventArgs)
        Dim datatable As New DataTable

        ' The table is built before the save dialog opens, so the "房间设置" lookup and its
        ' transaction also run when the user cancels.
        datatable = GetZsData()

        Dim cell As NPOI.HSSF.UserModel.HSSFCell
        Dim SaveFileDialog1 As New SaveFileDialog()


        Dim exportName As String = "装饰表"

        SaveFileDialog1.Filter = exportName & "(*.xls)|*.xls"
        SaveFileDialog1.DefaultExt = "xls"
        SaveFileDialog1.Title = "导出Excel"
        SaveFileDialog1.FileName = exportName
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim excelFilePath As String = SaveFileDialog1.FileName

        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()

        Dim sheet As NPOI.HSSF.UserModel.HSSFSheet = book.CreateSheet(exportName)

        '添加单元格，构建表头
        Dim row1 As NPOI.HSSF.UserModel.HSSFRow

        Dim ColumsInfo As New List(Of String)

        ' Row 0 is the header, taken from each column's Caption, which equals the name passed to
        ' Columns.Add in GetZsData.
        row1 = sheet.CreateRow(0)

        For i As Integer = 0 To datatable.Columns.Count - 1
            Dim column As String = datatable.Columns(i).Caption


            cell = row1.CreateCell(i)
            cell.SetCellValue(column)

        Next

        Dim rowCount As Integer = datatable.Rows.Count

        ' Sheet row j holds table row j-1, so 3 rooms fill sheet rows 1 to 3 under the header.
        ' Every value is written as a string, so heights appear as text cells.
        For j As Integer = 1 To rowCount
            row1 = sheet.CreateRow(j)
            For k As Integer = 0 To datatable.Columns.Count - 1
                Dim value As String = datatable.Rows(j - 1)(k).ToString
                cell = row1.CreateCell(k)
                cell.SetCellValue(value)

            Next

        Next


        ' An IOException while creating or writing the file is reported as the file being open
        ' elsewhere, and the export stops.
        Try

            Dim fs As New FileStream(excelFilePath, FileMode.Create)
            book.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As IOException
            MsgBox("此文件已打开，请关闭后在导出", vbOKOnly + vbInformation, "导出EXECl文件")

            Return

        End Try

    End Sub

    ''' <summary>
    ''' 获取信息
    ''' </summary>
    ''' <returns></returns>
    Private Function GetZsData() As DataTable

        ' The transaction lets the settings type be created when it does not exist yet. It is
        ' committed before any data is read.
        Dim tran2 As New Transaction(doc, "create")
        tran2.Start()
        '有就先查找
        Dim roomSetDics As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(doc, "房间设置")
        Dim textRoom As TextNoteType = Nothing
        ' With no "房间设置" type, a new text note type named "RoomSet" is created and the "房间设置"
        ' entity is attached to it. Otherwise the first match is used.
        If roomSetDics.Count = 0 Then
            textRoom = GeometryClass.NewTextNoteType(doc, "RoomSet", -1, 0, False, 0.004938)

            Dim roomCol = RevitDBOClass.GetEntity("房间设置", doc, Nothing, "")
            RevitDBOClass.AddProperty(textRoom, roomCol)
        Else
            textRoom = roomSetDics(0)
        End If
        tran2.Commit()

        Dim datatable As New DataTable
        datatable.Columns.Add("房间名")

        datatable.Columns.Add("楼地面")

        datatable.Columns.Add("踢脚线")
        datatable.Columns.Add("踢脚线高度(mm)")

        datatable.Columns.Add("天棚")
        datatable.Columns.Add("吊顶高度(mm)")

        datatable.Columns.Add("内墙面")
        datatable.Columns.Add("内墙面依附材质")

        datatable.Columns.Add("墙裙")
        datatable.Columns.Add("墙裙依附材质")
        datatable.Columns.Add("墙裙高度(mm)")
        Dim roomNameCollection As New Collection
        ' Each property is a ";"-separated list aligned by index with the room names, so entry i
        ' of every list belongs to roomNames(i). "0" means nothing is assigned; any other entry is
        ' an element id.
        Dim roomName As String = RevitDBOClass.GetPropertyValue(textRoom, "房间名", doc)
        Dim tianpengName As String = RevitDBOClass.GetPropertyValue(textRoom, "天棚", doc)
        Dim loudimianName As String = RevitDBOClass.GetPropertyValue(textRoom, "楼地面", doc)
        Dim tijiaoxianName As String = RevitDBOClass.GetPropertyValue(textRoom, "踢脚线", doc)
        Dim neiQiangName As String = RevitDBOClass.GetPropertyValue(textRoom, "内墙面", doc)
        Dim qiangQunName As String = RevitDBOClass.GetPropertyValue(textRoom, "墙裙", doc)

        ' An empty roomName splits into a single empty entry, which the loop then skips.
        Dim roomNames As String() = roomName.Split(";")
        If roomNames.Count = 0 Then
            Return datatable
        End If

        Dim tianPengErrors As String() = tianpengName.Split(";")
        Dim loudimianErrors As String() = loudimianName.Split(";")
        Dim tijiaoxianErrors As String() = tijiaoxianName.Split(";")
        Dim neiQiangErrors As String() = neiQiangName.Split(";")
        Dim qiangQunErrors As String() = qiangQunName.Split(";")

        For i As Integer = 0 To roomNames.Count - 1
            ' Rooms that are blank or not in m_roomTypes are skipped, but i still advances, so the
            ' other lists stay aligned with roomNames.
            If roomNames(i) = "" OrElse m_roomTypes.Contains(roomNames(i)) = False Then
                Continue For
            End If
            Dim dataRow As DataRow = datatable.NewRow
            dataRow("房间名") = roomNames(i)

            ' Example: roomName "A;B" with floor list "0;12345" gives a blank floor for A and the
            ' name of element 12345 for B. An id that resolves to no element leaves the cell
            ' DBNull, which exports as an empty string.
            If loudimianErrors(i) = "0" Then
                dataRow("楼地面") = ""
            Else
                Dim ele As Element = doc.GetElement(New ElementId(CInt(loudimianErrors(i))))
                If ele IsNot Nothing Then
                    dataRow("楼地面") = ele.Name
                End If
            End If

            If tianPengErrors(i) = "0" Then
                dataRow("天棚") = ""

                dataRow("吊顶高度(mm)") = ""

            Else
                Dim ele As Element = doc.GetElement(New ElementId(CInt(tianPengErrors(i))))
                If ele IsNot Nothing Then
                    dataRow("天棚") = ele.Name
                    ' The ceiling height comes from the ceiling element's "天棚吊顶高度" parameter, and
                    ' the baseboard height comes from that element's "无连接高度" parameter.
                    dataRow("吊顶高度(mm)") = RevitDBOClass.GetPropertyValue(ele, "天棚吊顶高度", doc)
                End If

            End If

            If tijiaoxianErrors(i) = "0" Then
                dataRow("踢脚线") = ""

                dataRow("踢脚线高度(mm)") = ""

            Else
                Dim ele As Element = doc.GetElement(New ElementId(CInt(tijiaoxianErrors(i))))
                If ele IsNot Nothing Then
                    dataRow("踢脚线") = ele.Name
                    dataRow("踢脚线高度(mm)") = RevitDBOClass.GetPropertyValue(ele, "无连接高度", doc)
                End If

            End If

            If neiQiangErrors(i) = "0" Then
                dataRow("内墙面") = ""
                dataRow("内墙面依附材质") = ""

            Else
                ' An interior-wall entry may hold several ","-separated ids. Their names and
                ' attached materials are joined with ";" in the same order, so "11,22" yields
                ' "N11;N22". If the first id resolves to nothing, the j = 0 branch is skipped and
                ' the result starts with ";".
                Dim neiQiangIds As String() = neiQiangErrors(i).Split(",")
                Dim neiQiang As String = ""
                Dim neiQiangType As String = ""

                For j As Integer = 0 To neiQiangIds.Count - 1
                    Dim ele As Element = doc.GetElement(New ElementId(CInt(neiQiangIds(j))))
                    If ele IsNot Nothing Then
                        If j = 0 Then
                            neiQiang = ele.Name
                            neiQiangType = RevitDBOClass.GetPropertyValue(ele, "依附墙体材质", doc)
                        Else
                            neiQiang &= ";" & ele.Name
                            neiQiangType &= ";" & RevitDBOClass.GetPropertyValue(ele, "依附墙体材质", doc)

                        End If
                    End If

                Next
                dataRow("内墙面") = neiQiang
                dataRow("内墙面依附材质") = neiQiangType
            End If

            If qiangQunErrors(i) = "0" Then
                dataRow("墙裙") = ""
                dataRow("墙裙依附材质") = ""

                dataRow("墙裙高度(mm)") = ""

            Else
                Dim qiangqunIds As String() = qiangQunErrors(i).Split(",")
                Dim qiangqun As String = ""
                Dim qiangqunType As String = ""
                Dim qiangqunHeight As String = ""

                ' Wainscots follow the same pattern and also collect each element's "无连接高度" as a
                ' ";"-joined height list.
                For j As Integer = 0 To qiangqunIds.Count - 1
                    Dim ele As Element = doc.GetElement(New ElementId(CInt(qiangqunIds(j))))
                    If ele IsNot Nothing Then
                        If j = 0 Then
                            qiangqun = ele.Name
                            qiangqunType = RevitDBOClass.GetPropertyValue(ele, "依附墙体材质", doc)
                            qiangqunHeight = RevitDBOClass.GetPropertyValue(ele, "无连接高度", doc)
                        Else
                            qiangqun &= ";" & ele.Name
                            qiangqunType &= ";" & RevitDBOClass.GetPropertyValue(ele, "依附墙体材质", doc)
                            qiangqunHeight &= ";" & RevitDBOClass.GetPropertyValue(ele, "无连接高度", doc)

                        End If
                    End If

                Next
                dataRow("墙裙") = qiangqun
                dataRow("墙裙依附材质") = qiangqunType

                dataRow("墙裙高度(mm)") = qiangqunHeight

            End If

            ' Only rooms that pass the filter reach the table, so the table's row order follows
            ' the stored room list.
            datatable.Rows.Add(dataRow)

        Next


        Return datatable
    End Function
    Public Sub ImportExcel(sender As Object, e As System.EventArgs)
        Dim ds As New DataSet
        Dim dt As DataTable = Nothing

        Dim ofd As New OpenFileDialog
        ' Both legacy .xls and .xlsx files are offered. The extension check below picks the
        ' matching NPOI workbook class.
        ofd.Filter = "Excel(*.xls)|*.xls|Excel(*.xlsx)|*.xlsx"
        If ofd.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim fs As FileStream
        Try


            ' The file is opened read-only, and any failure to open it is reported as the file
            ' being in use by another program.
            fs = New FileStream(ofd.FileName, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            MsgBox("该文件被另一程序打开", MsgBoxStyle.OkOnly, "提示")

            Return

        End Try
        ' The extension is lower-cased, so ".XLSX" also uses XSSFWorkbook. Every other extension
        ' is parsed as HSSF.
        Dim wk As NPOI.SS.UserModel.IWorkbook = If(Path.GetExtension(ofd.FileName).ToLowerInvariant() = ".xlsx", CType(New NPOI.XSSF.UserModel.XSSFWorkbook(fs), NPOI.SS.UserModel.IWorkbook), New NPOI.HSSF.UserModel.HSSFWorkbook(fs))

        Dim workNum = wk.NumberOfSheets

        ' Each sheet is handled on its own. A sheet that yields no ZSExcel rows is skipped, and
        ' each sheet with rejected entries opens its own error form.
        For i As Integer = 0 To workNum - 1

            Dim sheel As NPOI.SS.UserModel.ISheet = wk.GetSheetAt(i)
            If sheel Is Nothing Then
                Continue For
            End If

            Dim zsLists As List(Of ZSExcel) = getExcelData(sheel)
            If zsLists Is Nothing OrElse zsLists.Count = 0 Then
                Continue For
            End If

            Dim zsErrors As New List(Of errorZs)
            ' AddNewZsData adds the parsed schemes and fills zsErrors with the entries it
            ' rejected.
            AddNewZsData(zsLists, zsErrors)
            If zsErrors.Count > 0 Then
                Dim errorFrm As New AddZsErrorFrm
                For j As Integer = 0 To zsErrors.Count - 1
                    ' A row is inserted at index j and filled with the type, the name and a fixed
                    ' reason listing the characters that are not allowed.
                    errorFrm.DataGridView1.Rows.Insert(j)

                    errorFrm.DataGridView1.Rows(j).Cells(0).Value = zsErrors(j).zsType
                    errorFrm.DataGridView1.Rows(j).Cells(1).Value = zsErrors(j).zsName
                    errorFrm.DataGridView1.Rows(j).Cells(2).Value = "包含括号中的字符（\,:,{,},[,],|,;,<,>,?,`,~）"
                    errorFrm.Show()

                Next
            End If



        Next


    End Sub


End Class
