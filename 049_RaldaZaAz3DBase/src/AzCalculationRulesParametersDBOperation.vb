' Reads province- and year-specific calculation data from four table pairs, each with a Bill and a
' Quota variant chosen by the pattern type. Every public method follows the same path: pick the
' table, return early when the database lacks it, build a SELECT on ProvinceName and year plus an
' optional caller condition, run it through the shared SdfDB, and map each row into a model
' object. The existence check and the rules loader read the same ComputationRules tables. So a
' True from the check means the loader, called at that moment with the same arguments, returns at
' least one row.
Imports RaldaZa.NetExtension.SQLServer
Imports System.Data.SqlClient
Imports RaldaZa.NetExtension
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Public Class AzCalculationRulesParametersDBOperation
    ''' <summary>
    ''' Shared by every query; each method clears its SQLParameters before querying so that no
    ''' parameters left by an earlier call go along with the literal SQL built here.
    ''' </summary>
    Dim mDb As SdfDB
    Public Sub New(ByVal db As RaldaZa.NetExtension.Interface.ISqlDB)
        ' CType throws InvalidCastException if the supplied ISqlDB is not an SdfDB.
        mDb = CType(CObj(db), SdfDB)
    End Sub

    ''' <summary>
    ''' 是否有计算规则
    ''' </summary>
    ''' <param name="pType"></param>
    ''' <param name="ProvinceName"></param>
    ''' <param name="year"></param>
    ''' <returns></returns>
    Public Function ExistAz_CalculationRules(pType As PatternTypeEnum, ProvinceName As String, year As Integer, Optional ByVal where As String = "") As Boolean
        ' The caller's where is a bare condition such as SpecialtyName='x'; it is appended
        ' verbatim after an added and, so it must not start with and itself.
        If Not String.IsNullOrEmpty(where) Then where = "  and  " + where
        Dim tbname As String = "Az_ComputationRules_Bill"

        ' Bill tables are the default; only the 定额 pattern type switches to the Quota table.
        If pType = PatternTypeEnum.定额 Then
            tbname = "Az_ComputationRules_Quota"
        End If
        ' A missing table is reported as no rules rather than as an error.
        If mDb.IsTableName(tbname) = False Then
            Return False
        End If

        Dim sql As String
        ' Apostrophes are doubled so the name stays inside the SQL string literal, e.g. a'b
        ' becomes a''b; a Nothing name becomes an empty string and matches only rows whose
        ' ProvinceName is empty.
        Dim safeProvinceName As String = If(ProvinceName, "").Replace("'", "''")
        sql = $"select * from {tbname} where ProvinceName='{safeProvinceName}' and  year={year} {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取计算参数集合")
        Dim rst As Boolean = False
        ' Any matching row counts; the row contents are not inspected.
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            rst = True
        End If
        Return rst
    End Function

    ''' <summary>
    ''' 获取计算规则集合
    ''' </summary>
    ''' <param name="pType"></param>
    ''' <param name="ProvinceName"></param>
    ''' <param name="year"></param>
    ''' <param name="where"></param>
    ''' <returns></returns>
    Public Function GetAz_CalculationParameters(pType As PatternTypeEnum, ProvinceName As String, year As Integer, Optional ByVal where As String = "") As List(Of CalculationParametersModel)
        Dim rst As New List(Of CalculationParametersModel)
        If Not String.IsNullOrEmpty(where) Then where = "  and  " + where
        Dim tbname As String = "Az_CalculationParameters_Bill"

        If pType = PatternTypeEnum.定额 Then
            tbname = "Az_CalculationParameters_Quota"
        End If
        If mDb.IsTableName(tbname) = False Then
            ' Returns Nothing when the table is absent but an empty list when the table exists
            ' with no matching rows, so callers must handle both results.
            Return Nothing
        End If

        Dim sql As String
        Dim safeProvinceName As String = If(ProvinceName, "").Replace("'", "''")
        sql = $"select * from {tbname} where ProvinceName='{safeProvinceName}' and  year={year} {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取计算参数集合")
        Dim edr As CalculationParametersModel
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            ' Declared outside the loop; Enum.TryParse resets it to the enum's default value when
            ' a SpecialtyName does not parse. An unknown name therefore yields that default, not
            ' the previous row's value.
            Dim specialtyType As AzSpecialityType = Nothing
            For Each dr As DataRow In dt.Rows
                [Enum].TryParse(Of AzSpecialityType)(CStr(dr("SpecialtyName")), specialtyType)
                ' CStr throws on DBNull, so every column read here must be non-NULL in the table.
                edr = New CalculationParametersModel(specialtyType, CStr(dr("CptName")), CStr(dr("AttributeName")), CStr(dr("AttributeValue")), CStr(dr("AliasAttributeValue")), CStr(dr("Size")))
                edr.RulesClassificationName = CStr(dr("RulesClassificationName"))
                edr.RulesAttributeValue = CStr(dr("RulesAttributeValue"))
                edr.RulesAttributeName = CStr(dr("RulesAttributeName"))
                ' All three value properties start from the same Value column, so an unedited
                ' parameter has equal original, change and increase/decrease values.
                edr.IncreaseAndDecreaseValue = CStr(dr("Value"))
                edr.OriginalValue = CStr(dr("Value"))
                edr.ChangeValue = CStr(dr("Value"))
                edr.RuleName = CStr(dr("RuleName"))
                rst.Add(edr)

            Next
        End If
        Return rst
    End Function

    Public Function GetAz_CalculationRules(pType As PatternTypeEnum, ProvinceName As String, year As Integer, Optional ByVal where As String = "") As List(Of CalcuRulesModel)
        Dim rst As New List(Of CalcuRulesModel)
        If Not String.IsNullOrEmpty(where) Then where = "  and  " + where
        Dim tbname As String = "Az_ComputationRules_Bill"

        If pType = PatternTypeEnum.定额 Then
            tbname = "Az_ComputationRules_Quota"
        End If
        If mDb.IsTableName(tbname) = False Then
            Return Nothing
        End If

        Dim sql As String
        Dim safeProvinceName As String = If(ProvinceName, "").Replace("'", "''")
        sql = $"select * from {tbname} where ProvinceName='{safeProvinceName}' and  year={year} {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取计算参数集合")
        Dim edr As CalcuRulesModel
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Dim specialtyType As AzSpecialityType = Nothing
            For Each dr As DataRow In dt.Rows
                [Enum].TryParse(Of AzSpecialityType)(CStr(dr("SpecialtyName")), specialtyType)
                ' Value is passed twice, so two constructor arguments start with the same text.
                edr = New CalcuRulesModel(specialtyType, CStr(dr("CptName")), CStr(dr("CalcuItem")), CStr(dr("IncreaseAndDecrease")), CStr(dr("Value")), CStr(dr("Value")), CStr(dr("Description")))
                rst.Add(edr)

            Next
        End If
        Return rst
    End Function

    Public Function GetAz_Az_CalculationProjectOutput(pType As PatternTypeEnum, ProvinceName As String, year As Integer, Optional ByVal where As String = "") As List(Of CalculationProjectOutputModel)
        Dim rst As New List(Of CalculationProjectOutputModel)
        If Not String.IsNullOrEmpty(where) Then where = "  and  " + where
        Dim tbname As String = "Az_CalculationProjectOutput_Bill"

        If pType = PatternTypeEnum.定额 Then
            tbname = "Az_CalculationProjectOutput_Quota"
        End If
        If mDb.IsTableName(tbname) = False Then
            Return Nothing
        End If

        Dim sql As String
        Dim safeProvinceName As String = If(ProvinceName, "").Replace("'", "''")
        sql = $"select * from {tbname} where ProvinceName='{safeProvinceName}' and  year={year} {where}"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        ' Unlike the other queries' fixed label, this operation label embeds the province and
        ' year.
        mDb.QueryInterfacePara(sql, ds, $"获取计算项目输出集合 {ProvinceName}{year}")
        Dim edr As CalculationProjectOutputModel
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Dim specialtyType As AzSpecialityType = Nothing
            For Each dr As DataRow In dt.Rows
                [Enum].TryParse(Of AzSpecialityType)(CStr(dr("SpecialtyName")), specialtyType)
                ' orderId goes through CInt, so it must be numeric; a NULL or non-numeric value
                ' throws.
                edr = New CalculationProjectOutputModel(specialtyType, CStr(dr("CptName")), CStr(dr("ProjectCode")), CStr(dr("ProjectName")), CStr(dr("Dw")), CStr(dr("CalcuItem")), CStr(dr("Description")), CStr(dr("fjcc")), CInt(dr("orderId")))
                rst.Add(edr)
            Next
        End If
        Return rst
    End Function
End Class
