' Exports the rows of a stored SQL query to a spreadsheet and adds a computed volume for
' window-panel rows. Execute saves the document and application objects in fields and then calls
' ToExcel, which reads those fields, so ToExcel relies on Execute running first. ToExcel builds an
' HSSF sheet, measures element solids through RevitGeometryLib and saves the workbook next to the
' project file. Errors are shown in a message box instead of being passed back to Revit.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Linq
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Imports SqlDbOperating
Imports RevitGeometryLib

<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class TestCalc
    Implements IExternalCommand

    ''' <summary>
    ''' Returns Succeeded even when the export fails, because ToExcel catches its own exceptions.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiapp As UIApplication = commandData.Application
        m_doc = doc
        m_app = app
        m_uiApp = uiapp
        ToExcel()
        Return Result.Succeeded
    End Function

    Private Sub ToExcel()
        Try
            Dim i As Integer


            Dim strSql As String = DataGlobal.GetSQL(DataGlobal.MacroID.立面的体积实体)

            Dim materialLib As New DataSet
            Dim dt As New DataTable
            g_db.QueryInterfacePara(strSql, materialLib, "")
            ' Only the first table is used; if the query returns no table, Item(0) throws and the
            ' catch reports the error.
            dt = materialLib.Tables.Item(0)
            If dt.Rows.Count > 0 Then
                Dim resultValue As Double = 0

                '创建workbook与sheet
                Dim workbook As New NPOI.HSSF.UserModel.HSSFWorkbook
                Dim sheet As NPOI.HSSF.UserModel.HSSFSheet = workbook.CreateSheet("连廊体积")

                '设置行头
                Dim headerRow As NPOI.HSSF.UserModel.HSSFRow = sheet.CreateRow(0)
                headerRow.CreateCell(0).SetCellValue("id")
                headerRow.CreateCell(1).SetCellValue("编号")
                headerRow.CreateCell(2).SetCellValue("标高")
                headerRow.CreateCell(3).SetCellValue("体积")
                headerRow.CreateCell(4).SetCellValue("宽度")
                headerRow.CreateCell(5).SetCellValue("名称")
                headerRow.CreateCell(6).SetCellValue("立面宽度")

                '循环设置行
                For i = 0 To dt.Rows.Count - 1
                    ' Reset for each row so that a window panel with no solids gets 0 instead of
                    ' the previous row's volume.
                    resultValue = 0
                    Dim row As NPOI.HSSF.UserModel.HSSFRow = sheet.CreateRow(i + 1)
                    ' Copies every query column as text, so column 6 keeps the query's value
                    ' unless a window-panel row overwrites it below.
                    For j = 0 To dt.Columns.Count - 1
                        row.CreateCell(j).SetCellValue(dt.Rows(i).Item(j).ToString())
                    Next
                    If dt.Rows(i).Item(5).ToString().Contains("Window Panel") Then
                        Dim elemId As Integer
                        Dim elem As Element
                        ' A non-numeric id makes CInt throw, which stops the whole export and
                        ' writes no file.
                        elemId = CInt(dt.Rows(i).Item(0).ToString())
                        elem = m_doc.GetElement(New ElementId(elemId))
                        If Not elem Is Nothing Then
                            If GeometryGraphy.GetSolids(elem) IsNot Nothing Then
                                Dim solidLs() As Solid = GeometryGraphy.GetSolids(elem)
                                ' Converts cubic feet to cubic metres; for example, 10 ft³ becomes
                                ' about 0.283 m³.
                                resultValue = solidLs.Sum(Function(x) x.Volume) * 0.3048 * 0.3048 * 0.3048
                            End If
                            row.CreateCell(6).SetCellValue(resultValue.ToString())
                        End If
                    End If
                Next
                ' FileMode.Create below overwrites any earlier export at this path.
                Dim filename As String = IO.Path.ChangeExtension(m_doc.PathName, Nothing) & "连廊体积.xls"
                Using stream As New IO.FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
                    workbook.Write(stream)

                End Using
                MsgBox("工程量输出已完成，保存至" & filename)
            Else
                MsgBox("未找到族实例！")
            End If
        Catch ex As Exception
            MsgBox("执行失败:" & ex.Message)
        End Try
    End Sub

End Class
