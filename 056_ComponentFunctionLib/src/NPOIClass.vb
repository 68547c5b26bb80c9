' Written for this build: the tree calls NPOIClass.getCellValue (017 ExcelPortClass, 013 pile windows) and holds no
' copy of it. It reads one sheet cell as the text the sheet shows, working formulas out through the workbook.
Imports NPOI.SS.UserModel

Public Class NPOIClass
    ''' <summary>
    ''' The value of a cell as text: "" for no cell or a blank one; a formula gives the value it works out to.
    ''' </summary>
    Public Shared Function getCellValue(ByVal cell As ICell, ByVal workbook As IWorkbook) As String
        If cell Is Nothing Then Return ""
        Select Case cell.CellType
            Case CellType.String
                Return cell.StringCellValue
            Case CellType.Numeric
                If DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue.ToString()
                Return cell.NumericCellValue.ToString()
            Case CellType.Boolean
                Return cell.BooleanCellValue.ToString()
            Case CellType.Formula
                Dim value As CellValue = workbook.GetCreationHelper().CreateFormulaEvaluator().Evaluate(cell)
                If value Is Nothing Then Return ""
                Select Case value.CellType
                    Case CellType.String
                        Return value.StringValue
                    Case CellType.Numeric
                        Return value.NumberValue.ToString()
                    Case CellType.Boolean
                        Return value.BooleanValue.ToString()
                    Case Else
                        Return ""
                End Select
            Case Else
                Return ""
        End Select
    End Function
End Class
