Imports System.IO
Imports NPOI.SS.UserModel

''' <summary>
''' Reads bill rules from an Excel workbook (.xls or .xlsx) such as the bill-rule form's own export. Each field of a
''' rule (清单编码 … 清单) takes the column whose heading the user picks; a heading equal to the field's name is
''' picked to begin with. The headings stand in the first row of the chosen sheet. 替换 reads the rows into
''' BillRuleSetDatas and closes with Yes (the caller replaces its rules), 追加 the same with No (it appends them),
''' 取消 closes with Cancel.
''' </summary>
Public Class TitleSetFrm
    Public BillRuleSetDatas As New List(Of BillRuleSetData)

    Private ReadOnly _fileName As String
    Private _workbook As IWorkbook
    Private ReadOnly _titles As New List(Of TitleResource) From {
        New TitleResource(0, "清单编码"), New TitleResource(1, "清单名称"), New TitleResource(2, "项目特征"),
        New TitleResource(3, "单位"), New TitleResource(4, "专业"), New TitleResource(5, "构件类型"),
        New TitleResource(6, "计算项目"), New TitleResource(7, "规则名称"), New TitleResource(8, "规则"),
        New TitleResource(9, "分部名称"), New TitleResource(10, "清单")}

    Public Sub New(ByVal fileName As String)
        InitializeComponent()
        _fileName = fileName
    End Sub

    Private Sub TitleSetFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Using fs As New FileStream(_fileName, FileMode.Open, FileAccess.Read)
                _workbook = WorkbookFactory.Create(fs)
            End Using
        Catch ex As Exception
            MsgBox("读取Excel文件出错：" & ex.Message, MsgBoxStyle.OkOnly, "提示")
            Return
        End Try
        For i As Integer = 0 To _workbook.NumberOfSheets - 1
            cboSheet.Items.Add(_workbook.GetSheetName(i))
        Next
        If cboSheet.Items.Count > 0 Then cboSheet.SelectedIndex = 0
        gridTitle.DataSource = _titles
    End Sub

    Private Sub cboSheet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSheet.SelectedIndexChanged
        Dim headings As List(Of String) = GetHeadings(_workbook.GetSheetAt(cboSheet.SelectedIndex))
        colApplyTitle.Items.Clear()
        colApplyTitle.Items.Add("")
        For Each h As String In headings
            If Not colApplyTitle.Items.Contains(h) Then colApplyTitle.Items.Add(h)
        Next
        For Each t As TitleResource In _titles
            t.ApplyTitleName = If(headings.Contains(t.TitleName), t.TitleName, "")
        Next
        gridTitle.Refresh()
    End Sub

    Private Shared Function CellText(ByVal row As IRow, ByVal col As Integer) As String
        If row Is Nothing OrElse col < 0 Then Return ""
        Dim cell As ICell = row.GetCell(col)
        If cell Is Nothing Then Return ""
        Return New DataFormatter().FormatCellValue(cell).Trim()
    End Function

    Private Shared Function GetHeadings(ByVal sheet As ISheet) As List(Of String)
        Dim headings As New List(Of String)
        Dim row As IRow = sheet.GetRow(sheet.FirstRowNum)
        If row Is Nothing Then Return headings
        For c As Integer = 0 To row.LastCellNum - 1
            headings.Add(CellText(row, c))
        Next
        Return headings
    End Function

    ''' <summary>Rows without a code and a name are read too; the caller passes them over.</summary>
    Private Sub ReadRules()
        gridTitle.EndEdit()
        BillRuleSetDatas.Clear()
        If _workbook Is Nothing OrElse cboSheet.SelectedIndex < 0 Then Return
        Dim sheet As ISheet = _workbook.GetSheetAt(cboSheet.SelectedIndex)
        Dim headings As List(Of String) = GetHeadings(sheet)
        Dim cols As Integer() = _titles.Select(Function(t) If(String.IsNullOrEmpty(t.ApplyTitleName), -1, headings.IndexOf(t.ApplyTitleName))).ToArray()
        For r As Integer = sheet.FirstRowNum + 1 To sheet.LastRowNum
            Dim row As IRow = sheet.GetRow(r)
            If row Is Nothing Then Continue For
            Dim v As String() = cols.Select(Function(c) CellText(row, c)).ToArray()
            If v.All(Function(x) x = "") Then Continue For
            BillRuleSetDatas.Add(New BillRuleSetData(v(0), v(1), v(2), v(3), v(4), v(5), v(6), v(7), v(8), v(9), v(10)))
        Next
    End Sub

    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        ReadRules()
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnAppend_Click(sender As Object, e As EventArgs) Handles btnAppend.Click
        ReadRules()
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
