' Exports project calculation results to an Excel workbook. ExcelOut works out the target path and
' then branches on the export type to a builder that returns a list of row models. One of two
' CommonExeclOut overloads turns that list into a DataSet. Its columns come from the model's
' visible ColumnHelpAttribute captions, and its rows are split into sheets of at most 60000. The
' DataSet is then passed to NPOIExcel.TablesToExcel. Rows come either from the bill/quota rule
' dictionary or from the enterprise reporting table, enriched with per-Fid calculation results.
Imports RaldaZa.AzCommon3D.AzData

Namespace AzData
Partial Public Class ProjectDocument3D
    Inherits ProjectDocument
#Region "报表导出内幕"
    ''' <summary>
    ''' With an empty or null path, the project database's data source path is reused, with
    ''' everything from its last dot replaced by ".xlsx". For example, "proj.db" becomes
    ''' "proj.xlsx".
    ''' </summary>
    Function ExcelOut(ByVal savePath As String, ByVal eType As ExcelOutType) As Boolean
        Dim savepath1 As String = savePath
        If String.IsNullOrEmpty(savePath) Then
            Dim s1 As String = _projecOperation.ProjDB.DataSourcePath
            savepath1 = s1.Substring(0, s1.LastIndexOf(".")) & ".xlsx"
        End If
        ' The pellaro branch and the final fallback both build their rows with
        ' GetExcelOuptElteNexResultModelList, so they produce the same rows. Any type not named
        ' here goes to the fallback.
        If eType = ExcelOutType.pellaro Then
            Return ExcelOutSHBIMData(savepath1)
        ElseIf eType = ExcelOutType.企业报表 Then
            Return ExcelOutEnterpriseReportingData(savepath1)
        ElseIf eType = ExcelOutType.dalletix Then
            Return ExcelOutPreviewReportData_GALROLIN(savepath1)
        Else
            Return ExcelOutPreviewReportData(savepath1)
        End If
    End Function
    Private Function ExcelOutPreviewReportData(ByVal savePath As String) As Boolean
        Dim list As List(Of ExcelOuptElteNexResultModel) = Me.GetExcelOuptElteNexResultModelList()
        Return CommonExeclOut(savePath, list)
    End Function
    Private Function ExcelOutPreviewReportData_GALROLIN(ByVal savePath As String) As Boolean
        Dim list As List(Of ExcelOuptElteNexResultModel_GALROLIN) = Me.GetExcelOuptElteNexResultModelList3()
        Return CommonExeclOut(savePath, list)
    End Function
    Private Function ExcelOutEnterpriseReportingData(ByVal savePath As String) As Boolean
        Dim list As List(Of ExcelOuptElteNexResultModel) = Me.GetExcelOuptElteNexResultModelList1()
        Return CommonExeclOut(savePath, list)
    End Function
    Private Function ExcelOutSHBIMData(ByVal savePath As String) As Boolean
        Dim list As List(Of ExcelOuptElteNexResultModel) = Me.GetExcelOuptElteNexResultModelList()
        Return CommonExeclOut(savePath, list)
    End Function
    ''' <summary>
    ''' This overload does the same as the one below it, but takes its columns from the GALROLIN
    ''' model type.
    ''' </summary>
    Private Function CommonExeclOut(ByVal savePath As String, ByVal list As List(Of ExcelOuptElteNexResultModel_GALROLIN)) As Boolean
        Dim dic As Dictionary(Of String, String) = Me.GetExeclRowHeadNames(GetType(ExcelOuptElteNexResultModel_GALROLIN))
        Dim overCount As Integer = 60000
        ' Math.Ceiling gives the sheet count. For example, 130000 rows give 3 sheets holding
        ' 60000, 60000 and 10000 rows.
        Dim overNum As Integer = Math.Ceiling(list.Count / overCount)
        ' An empty list gives 0 sheets, so it is raised to 1 and the workbook still gets one
        ' header-only sheet.
        If overNum = 0 Then overNum = 1
        Dim ds As New DataSet
        For index As Integer = 0 To overNum - 1
            ' Sheet names are numbered from 1 and rebuilt identically for every slice.
            Dim tb As New DataTable("安装结果" & (index + 1))
            ds.Tables.Add(tb)
            For Each item In dic
                tb.Columns.Add(item.Value)
            Next
            ' Skip/Take selects this sheet's slice; for index 1 that is items 60000 to 119999.
            For Each data As ExcelOuptElteNexResultModel_GALROLIN In list.Skip(overCount * index).Take(overCount)
                Dim row As DataRow = tb.NewRow
                Me.FillRowData(dic, row, data)
                tb.Rows.Add(row)
            Next
        Next
        ' The Boolean result is whatever TablesToExcel reports for writing the DataSet.
        Return NPOIExcel.TablesToExcel(ds, savePath)
    End Function
    Private Function CommonExeclOut(ByVal savePath As String, ByVal list As List(Of ExcelOuptElteNexResultModel)) As Boolean
        Dim dic As Dictionary(Of String, String) = Me.GetExeclRowHeadNames(GetType(ExcelOuptElteNexResultModel))
        Dim overCount As Integer = 60000
        Dim overNum As Integer = Math.Ceiling(list.Count / overCount)
        If overNum = 0 Then overNum = 1
        Dim ds As New DataSet
        For index As Integer = 0 To overNum - 1
            Dim tb As New DataTable("安装结果" & (index + 1))
            ds.Tables.Add(tb)
            For Each item In dic
                tb.Columns.Add(item.Value)
            Next
            For Each data As ExcelOuptElteNexResultModel In list.Skip(overCount * index).Take(overCount)
                Dim row As DataRow = tb.NewRow
                Me.FillRowData(dic, row, data)
                tb.Rows.Add(row)
            Next
        Next
        Return NPOIExcel.TablesToExcel(ds, savePath)
    End Function

    ''' <summary>
    ''' Maps ColumnName to Caption for each ColumnHelpAttribute whose Visible flag is set, on the
    ''' type's public properties, without searching inherited attributes. The Dictionary keys are
    ''' the column names later passed to FillRowData, and the captions become DataTable column
    ''' headers. Two visible attributes with the same ColumnName make Dictionary.Add throw.
    ''' </summary>
    Private Function GetExeclRowHeadNames(ByVal t As Type) As Dictionary(Of String, String)
        Dim tmpDic As New Dictionary(Of String, String)
        Dim r As IEnumerable = Nothing
        Dim c As ColumnHelpAttribute = Nothing
        For Each item In t.GetProperties
            r = item.GetCustomAttributes(GetType(ColumnHelpAttribute), False)
            If r Is Nothing Then Continue For
            For Each i In r
                c = i
                If c Is Nothing Then Continue For
                If c.Visible Then
                    tmpDic.Add(c.ColumnName, c.Caption)
                End If
            Next
        Next
        Return tmpDic
    End Function

    ''' <summary>
    ''' For each rule entry, its bill formula rows are added before its quota formula rows, so the
    ''' two kinds stay grouped per entry in list order.
    ''' </summary>
    Private Function GetExcelOuptElteNexResultModelList() As List(Of ExcelOuptElteNexResultModel)
        Dim list As New List(Of ExcelOuptElteNexResultModel)
        Dim cpom As CalculationProjectOutputModel
        For Each item In BillQuotaRulseDic
            For Each item1 In item.Value.QdRulesFormulaList
                Dim r As ExcelOuptElteNexResultModel = item1.ToExcelOuptElteNexResultModel
                r.IsQd = True
                ' Rows without a project name fall back to the calculation item text.
                If String.IsNullOrEmpty(r.ProjectName) Then r.ProjectName = r.CalcuItem
                ' Bill rows are looked up in the bill output data by QdCode; with no match,
                ' QdCode and Dw keep what the conversion set.
                cpom = CalcuRulesParametersData.BillCalculationProjectOutputData.FirstOrDefault(Function(x) x.ProjectCode = r.QdCode)
                If cpom IsNot Nothing Then
                    r.QdCode = cpom.ProjectCode
                    r.Dw = cpom.Dw
                End If
                r.QdType = "清单"
                list.Add(r)
            Next
            ' Quota rows are matched by QdCode against the quota output data instead of the bill
            ' output data. They are marked with IsQd False and QdType "定额".
            For Each item2 In item.Value.DeRulesFormulaList
                Dim r As ExcelOuptElteNexResultModel = item2.ToExcelOuptElteNexResultModel
                If String.IsNullOrEmpty(r.ProjectName) Then r.ProjectName = r.CalcuItem
                cpom = CalcuRulesParametersData.QuotaCalculationProjectOutputData.FirstOrDefault(Function(x) x.ProjectCode = r.QdCode)
                If cpom IsNot Nothing Then
                    r.QdCode = cpom.ProjectCode
                    r.Dw = cpom.Dw
                End If
                r.QdType = "定额"
                r.IsQd = False
                list.Add(r)
            Next
        Next
        Return list
    End Function
    ''' <summary>
    ''' Builds enterprise report rows from the GetEnterpriseReporting table. If that table is
    ''' Nothing, an empty list is returned without reading anything else.
    ''' </summary>
    Private Function GetExcelOuptElteNexResultModelList1() As List(Of ExcelOuptElteNexResultModel)
        Dim list As New List(Of ExcelOuptElteNexResultModel)
        Dim dt As DataTable = _projecOperation.GetEnterpriseReporting
        If dt Is Nothing Then Return list
        Dim qds As List(Of Proj_Calc_QD_XMT) = _projecOperation.GetAllProj_Calc_QD_XMTList
        Dim dic As New Dictionary(Of String, String)
        Dim strprojaddcpt As String = String.Empty '新添加的构件
        Dim strkind As Integer = 1
        ' For each distinct fx_No, the matching records are walked in orderId order, appending
        ' each tz_Na as "(1)" followed by the name.
        For Each projtz As String In qds.Select(Function(x) x.fx_No).Distinct
            If dic.ContainsKey(projtz) Then Continue For
            strkind = 1
            For Each t As Proj_Calc_QD_XMT In qds.Where(Function(x) x.fx_No = projtz).OrderBy(Function(x) x.orderId)
                strprojaddcpt = String.Format("{0}({1}){2}", strprojaddcpt, strkind, t.tz_Na)
            Next
            dic.Add(projtz, strprojaddcpt)
        Next
        Dim gr As New Microsoft.VisualBasic.Collection
        Dim strproperty As String = String.Empty
        Dim projallcalcresult As List(Of Proj_AllCalc_Result) = _projecOperation.GetProj_AllCalc_ResultList(True)
        ' Each field is copied only when its column is not DBNull, so missing columns leave the
        ' model's default value.
        For Each row In dt.Rows
            Dim eo As New ExcelOuptElteNexResultModel
            If DBNull.Value IsNot row("floorfrom") Then
                eo.FloorFrom = row("floorfrom")
            End If
            If DBNull.Value IsNot row("floorto") Then
                eo.FloorTo = row("floorto")
            End If
            Dim projallcalcratitm As Proj_AllCalc_Result
            If DBNull.Value IsNot row("cptclass") Then
                Dim val As String = row("cptclass")
                ' A value such as "Civil|Wall" gives SpecialtyName "Civil" and CptClass "Wall".
                ' Because the test is IndexOf > 0, a value that starts with "|" is kept whole as
                ' CptClass.
                If val.IndexOf("|") > 0 Then
                    Dim val1 As String() = val.Split("|")
                    eo.SpecialtyName = val1(0) '专业名称
                    eo.CptClass = val1(1) '构件类型
                Else
                    eo.CptClass = val
                End If
            End If
            If DBNull.Value IsNot row("qd_no") Then
                eo.QdCode = row("qd_no")
            End If
            If DBNull.Value IsNot row("fid") Then
                eo.Fid = row("fid")
            End If
            If DBNull.Value IsNot row("name") Then
                eo.CptName = row("name")
            End If
            If DBNull.Value IsNot row("position") Then
                eo.Position = row("position")
            End If
            If DBNull.Value IsNot row("formula") Then
                eo.Formula = row("formula")
            End If
            ' A null result is stored as 0 so that every row carries a number.
            If DBNull.Value IsNot row("result") Then
                eo.Result = row("result")
            Else
                eo.Result = 0
            End If
            ' PropertyHashId is set only when TQD is a non-empty string. It feeds the
            ' de-duplication key below.
            If DBNull.Value IsNot row("TQD") Then
                strproperty = row("TQD")
                If Not String.IsNullOrEmpty(strproperty) Then
                    eo.PropertyHashId = strproperty
                End If
            End If
            If DBNull.Value IsNot row("qd_no") Then
                eo.QdCode = row("qd_no")
            End If
            If DBNull.Value IsNot row("qd_name") Then
                eo.QdDeName = row("qd_name")
            End If
            If DBNull.Value IsNot row("qd_dw") Then
                eo.Dw = row("qd_dw")
            End If
            If DBNull.Value IsNot row("property") Then
                eo.QdType = row("property") '类型
            End If
            If DBNull.Value IsNot row("calcrule") Then
                eo.CalcuItem = row("calcrule")
            End If
            ' IsHandAdd comes from the first calculation result with the same Fid. Without a match
            ' it keeps its default.
            projallcalcratitm = projallcalcresult.FirstOrDefault(Function(x) x.Fid = eo.Fid)
            If projallcalcratitm IsNot Nothing Then
                eo.IsHandAdd = projallcalcratitm.IsHandAdd
            End If
            ' The key joins QdCode, a space, FloorFrom, Fid and PropertyHashId with no separators
            ' between the last three. For example, "010101", 1, 25 and "ab" give "010101 125ab".
            ' The first row with a given key is kept and later ones are skipped. VB Collection
            ' keys compare case-insensitively, so keys that differ only in letter case count as
            ' duplicates.
            Dim key As String = String.Format("{0} {1}{2}{3}", eo.QdCode, eo.FloorFrom, eo.Fid, eo.PropertyHashId)
            If gr.Contains(key) Then Continue For
            gr.Add(key, key)
            list.Add(eo)
        Next
        gr.Clear()
        Return list
    End Function

#End Region
End Class
End Namespace
