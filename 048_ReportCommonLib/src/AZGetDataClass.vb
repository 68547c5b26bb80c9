Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData

''' <summary>
''' The installation (安装) results loader of the report window (ChaKanForm): it reads the results tables (ins_compute_*)
''' of the project database through this library's GetDataClass, bound to the installation project document and its
''' configuration. Written from its callers (ChaKanForm.LoadAndZdyResultTables: New(project document, configuration), BillQuotaRulseDic,
''' CalcuMode, GetDataResluts_AutoQDDE, GetZDYDataReslutsAZ, GetRuleData, GetFloorData).
''' </summary>
Public Class AZGetDataClass

    Private ReadOnly m_loader As New GetDataClass
    Private ReadOnly m_projectDocument As ProjectDocument3D
    Private ReadOnly m_xmlConfig As AzXmlConfig3D
    Private m_calcuMode As CalculationMode = CalculationMode.FloorCalculation

    Public Sub New(ByVal projectDocument As ProjectDocument3D, ByVal xmlConfig As AzXmlConfig3D)
        m_projectDocument = projectDocument
        m_xmlConfig = xmlConfig
    End Sub

    ''' <summary>The elements' bill and quota rules that the window reports (the selected area's in range mode).</summary>
    Public Property BillQuotaRulseDic As Dictionary(Of String, BillQuotaRules)

    ''' <summary>
    ''' 楼层算量 (FloorCalculation) reads the project's results (ins_compute_result…), 区域算量 (RangeCalculation)
    ''' those of the selected part (ins_compute_some_result…).
    ''' </summary>
    Public Property CalcuMode As CalculationMode
        Get
            Return m_calcuMode
        End Get
        Set(value As CalculationMode)
            m_calcuMode = value
            m_loader.mode = If(value = CalculationMode.RangeCalculation, GetDataClass.CalculationMode.Some, GetDataClass.CalculationMode.Qdde)
        End Set
    End Property

    ''' <summary>The bill and quota results that the automatic matching (自动匹配清单定额) bound: the loader's.</summary>
    Public Sub GetDataResluts_AutoQDDE(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByRef qdkResultcol As Collection, ByRef DekResultCol As Collection, ByRef csqdResultcol As Collection, ByRef csdeResultcol As Collection,
           ByRef sgQdkResultcol As Collection, ByRef sgDekResultCol As Collection, ByRef sgCsqdResultcol As Collection, ByRef sgCsdeResultcol As Collection, ByRef unionQdkResultcol As Collection, ByRef unionDekResultCol As Collection, ByRef unionCsqdResultcol As Collection, ByRef unionCsdeResultcol As Collection)
        m_loader.GetDataResluts_AutoQDDE(mode, dicNotShowResultClassname, qdkResultcol, DekResultCol, csqdResultcol, csdeResultcol, sgQdkResultcol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultcol, unionQdkResultcol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultcol)
    End Sub

    ''' <summary>
    ''' The custom (自定义, 实物量) results, as GetZDYDataResluts of the loader reads them (mode 0, the summary mode), from
    ''' the custom item library of the project database (sys_cpt_zdy_detail, …_qd) and the custom results; without the
    ''' supplementary formulas (…_result2) and merged items (pub_cpt_zdy_union…) of the civil results, which an
    ''' installation project's database does not hold. A project database without the item library has no such results:
    ''' its custom quantities are the project document's (GetReporting_Zdy), which the window reads itself.
    ''' </summary>
    Public Sub GetZDYDataReslutsAZ(ByVal mode As Integer, ByVal dicNotShowResultClassname As Dictionary(Of String, String), ByVal isQDRule As Boolean,
                                   ByRef swlResultcol As Collection, ByRef zdyUnionQdkResultcol As Collection, ByRef zdyUnionDekResultCol As Collection,
                                   ByRef zdyUnionCsqdResultcol As Collection, ByRef zdyUnionCsdeResultcol As Collection)
        If mode <> 0 Then Return
        swlResultcol = New Collection
        If Not HasTable(If(isQDRule, "sys_cpt_zdy_detail_qd", "sys_cpt_zdy_detail")) Then Return
        Dim zdyqddeCol As New Collection
        m_loader.GetzdyQddeItem(isQDRule, zdyqddeCol)
        m_loader.GetzdyResult(New Dictionary(Of String, ins_compute_result2)(), dicNotShowResultClassname, zdyqddeCol, isQDRule, swlResultcol)
    End Sub

    Private Shared Function HasTable(ByVal name As String) As Boolean
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        Return g_db.QueryInterfacePara("select TABLE_NAME from INFORMATION_SCHEMA.TABLES where TABLE_NAME = ?", ds, "") AndAlso
               ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The calculation rules that the rule windows list (RuleModelData): per specialty and element type of the
    ''' configuration, each count item of the project's bill rules, or 个数 where the type has none (as the window's
    ''' count items are built); the unit follows from the count item.
    ''' </summary>
    Public Function GetRuleData() As Collection
        Dim rules As New Collection
        If m_xmlConfig Is Nothing OrElse m_projectDocument Is Nothing Then Return rules
        Dim billRules As List(Of CalcuRulesModel) = m_projectDocument.CalcuRulesParametersData.BillRulesData
        For Each sp In m_xmlConfig.SpecialtysByCptTypeList
            For Each classCpt In sp.ClassificationItemList
                Dim items = billRules.Where(Function(t) t.SpecialtyData.Name = sp.Name AndAlso t.CptName = classCpt.Name).Select(Function(t) t.CalcuItem.ToString()).Distinct().ToList()
                If items.Count = 0 Then items.Add(CalcuItemEnum.个数.ToString())
                For Each item In items
                    rules.Add(New RuleModelData With {.SpecName = sp.Name, .CPTType = classCpt.Name, .RuleName = item, .Unit = GetUnit(item)})
                Next
            Next
        Next
        Return rules
    End Function

    ' The unit of a count item by its keyword: a mapping chosen here (the rules model carries no unit).
    Private Shared Function GetUnit(ByVal countItem As String) As String
        If countItem.Contains("体积") Then Return "m3"
        If countItem.Contains("面积") Then Return "m2"
        If countItem.Contains("长度") OrElse countItem.Contains("周长") Then Return "m"
        Return "个"
    End Function

    ''' <summary>
    ''' The floor ranges (floorFromTo) that the results of the mode carry, in order, then the manual (SgFloornum) and
    ''' merged (unionFloorNum) ones, as FloorFilterFrm lists the floors.
    ''' </summary>
    Public Function GetFloorData() As Collection
        Dim floors As New Collection
        Dim table As String = If(m_calcuMode = CalculationMode.RangeCalculation, "ins_compute_some_result", "ins_compute_result")
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara("select distinct floorfrom,floorto from " & table & " order by floorfrom,floorto", ds, "") AndAlso ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                floors.Add(New floorFromTo With {.layerfrom = CInt(r("floorfrom")), .layerto = CInt(r("floorto"))})
            Next
        End If
        floors.Add(New floorFromTo With {.layerfrom = PubJssClass.SgFloornum, .layerto = PubJssClass.SgFloornum})
        floors.Add(New floorFromTo With {.layerfrom = PubJssClass.unionFloorNum, .layerto = PubJssClass.unionFloorNum})
        Return floors
    End Function
End Class
