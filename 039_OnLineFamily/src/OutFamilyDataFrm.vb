Imports Autodesk.Revit.DB

''' <summary>
''' 族数据导出Excel: 列出模型中每个族类型(FamilySymbol)的参数, 每个参数一行(族类别、族名称、族类型、参数分组、
''' 参数名称、参数值), 按族类别、族名称、族类型排序; 导出时写成 Excel 文件(扩展名 xls 为 97-2003 格式, 否则 xlsx)。
''' Init must be called before the form is shown.
''' </summary>
Public Class OutFamilyDataFrm
    Private m_Doc As Document
    Private m_Table As DataTable

    Friend Sub Init(doc As Document)
        m_Doc = doc
        m_Table = GetFamilyDataTable(GetFamilyItems())
        GridControl1.DataSource = m_Table
    End Sub

    ''' <summary>
    ''' 模型中的全部族类型及其参数(与导出Json相同的读取方式, 不限参数分组)
    ''' </summary>
    Private Function GetFamilyItems() As List(Of FamilyItemInfo)
        Dim list As New List(Of FamilyItemInfo)
        Dim fsCollector As New FilteredElementCollector(m_Doc)
        fsCollector.OfClass(GetType(FamilySymbol))
        For Each sym As FamilySymbol In fsCollector.ToElements()
            Dim info As New FamilyItemInfo
            info.FamilyCategoryName = If(sym.Category Is Nothing, "", sym.Category.Name)
            info.FamilyName = sym.Family.Name
            info.FamilySymbolName = sym.Name
            info.FamilySymbolElemId = sym.Id
            info.AddData(OutFamilyDataJsonFrm.GetParameterGroup(sym, Nothing))
            list.Add(info)
        Next
        Return list.OrderBy(Function(x) x.FamilyCategoryName).ThenBy(Function(x) x.FamilyName).ThenBy(Function(x) x.FamilySymbolName).ToList()
    End Function

    ''' <summary>
    ''' 每个参数一行; 没有参数的族类型也占一行(参数列为空)
    ''' </summary>
    Private Function GetFamilyDataTable(list As List(Of FamilyItemInfo)) As DataTable
        Dim dt As New DataTable("族数据")
        dt.Columns.Add("FamilyCategoryName").Caption = "族类别"
        dt.Columns.Add("FamilyName").Caption = "族名称"
        dt.Columns.Add("FamilySymbolName").Caption = "族类型"
        dt.Columns.Add("AttributeGroup").Caption = "参数分组"
        dt.Columns.Add("AttributeName").Caption = "参数名称"
        dt.Columns.Add("AttributeValue").Caption = "参数值"
        For Each info In list
            If info.PropertyList.Count = 0 Then
                dt.Rows.Add(info.FamilyCategoryName, info.FamilyName, info.FamilySymbolName, "", "", "")
            End If
            For Each p In info.PropertyList
                dt.Rows.Add(info.FamilyCategoryName, info.FamilyName, info.FamilySymbolName, p.AttributeGroup, p.AttributeName, p.AttributeValue)
            Next
        Next
        Return dt
    End Function

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        If m_Table Is Nothing OrElse m_Table.Rows.Count = 0 Then
            MsgBox("模型中没有族数据！", , "提示")
            Return
        End If
        Dim sfdialog As New SaveFileDialog
        sfdialog.Filter = "Excel文件|*.xlsx|Excel 97-2003文件|*.xls"
        sfdialog.FileName = "族数据.xlsx"
        If sfdialog.ShowDialog() = DialogResult.OK Then
            Try
                NPOIExcel.TablesToExcel(m_Table, sfdialog.FileName)
                MsgBox("导出成功！", , "提示")
            Catch ex As Exception
                MsgBox("导出失败:" & ex.Message, , "提示")
            End Try
        End If
    End Sub
End Class
