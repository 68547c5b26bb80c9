' Reads rule templates, calculated quantity results and the bill/quota items applied to each rule
' from the project database, and regroups them into nested dictionaries keyed for matching. The
' constructor captures the project document, its database and the XML configuration, and each
' method queries through that database. Each method returns Nothing when its query fails. The two
' calculation-result methods map each result row to a rule id with the configuration's
' specialty/component-class lookup and drop rows that get no id. RuleData and AutoQDDEData are the
' plain records these methods fill.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.NetExtension.Interface
Imports ReportCommonLib


''' <summary>
''' 数据供应类
''' </summary>
Public Class RuleValue
    ''' <summary>
    ''' Plain holder for a rule's name, symbol and value; all three fields are strings.
    ''' </summary>
    Public ruleName As String
    Public ruleSymbol As String
    Public ruleValue As String
End Class
Public Class AZAutoQDDEDataPreparation
    ''' <summary>
    ''' Taken from the project document's ProjectDB in the constructor, so it always belongs to the
    ''' same project as _projectDocument.
    ''' </summary>
    Private _projDb As SdfDB
    Private _projectDocument As ProjectDocument3D
    Private _projDBOperation As ProjDBOperation
    Private _AzXmlConfig As AzXmlConfig3D
    ''' <summary>
    ''' 自动清单定额初始化数据处理类
    ''' </summary>
    Public Sub New(ByVal projeDoc As ProjectDocument3D, ByVal XmlConfig As AzXmlConfig3D)
        ' The constructor only stores references and runs no query, so data is read only when a
        ' Get method is called.
        _projectDocument = projeDoc
        _projDb = projeDoc.ProjectDB
        ' Built over the same SdfDB instance, so it shares that database's connection and
        ' parameter state.
        _projDBOperation = New ProjDBOperation(_projDb)
        _AzXmlConfig = XmlConfig
    End Sub
    ''' <summary>
    ''' 获取实体量规则
    ''' </summary>
    Public Function GetMatchRule1() As Dictionary(Of String, Dictionary(Of Integer, RuleData))
        ' Reads the whole rule template table without a filter, so the returned dictionary covers
        ' every template row.
        Dim sql As String = "select * from pub_calc_template_Az"
        Dim ds As DataSet = Nothing
        ' Parameters left over from an earlier call on the shared database object are cleared
        ' before this unparameterised query runs.
        _projDb.SQLParameters.Clear()
        If _projDb.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") = False Then
            Return Nothing
        End If
        Dim rulesDic As New Dictionary(Of String, Dictionary(Of Integer, RuleData))
        Dim rules As Dictionary(Of Integer, RuleData) = Nothing
        Dim Rule As RuleData = Nothing
        For Each dr As DataRow In ds.Tables(0).Rows
            Rule = New RuleData()
            Rule.id = CInt(dr("id"))
            Rule.pid = CInt(dr("pid"))
            If Not IsDBNull(dr("name")) Then Rule.name = CStr(dr("name"))
            If Not IsDBNull(dr("ruleValue")) Then Rule.ruleValue = CStr(dr("ruleValue"))
            ' The grouping key is RuleData.ToString, which is specName and pid joined by "|".
            ' specName is never set here, so the key depends only on pid, for example "|12" for
            ' pid 12.
            If rulesDic.ContainsKey(Rule.ToString()) Then
                rules = rulesDic(Rule.ToString)
            Else
                rules = New Dictionary(Of Integer, RuleData)
                rulesDic.Add(Rule.ToString, rules)
            End If

            ' If two rows share an id within a group, the first row is kept and later ones are
            ' ignored.
            If rules.ContainsKey(Rule.id) = False Then
                rules.Add(Rule.id, Rule)
            End If
        Next
        ' The DataSet is released once every row has been copied into RuleData objects, and only
        ' those copies are returned.
        ds.Dispose()
        ds = Nothing
        Return rulesDic
    End Function
    ''' <summary>
    ''' 获取实物量计算结果
    ''' </summary>
    Public Function GetCalculationResult1(ByVal isQDRule As Boolean) As Dictionary(Of String, List(Of ReportCommonLib.DataResluts))
        Dim sql As String = ""
        If isQDRule Then
            ' Bill results (isQDRule True) and quota results (False) come from different tables.
            ' Each table is joined to Proj_PropertyStr on the property hash, so every row carries
            ' its property text in ValueStr.
            sql = "select a.*,b.ValueStr from  [Proj_AllCalc_Bill_Result] as a , [Proj_PropertyStr] as b where a.[PropertyHashId]=b.[hasdId]"
        Else
            sql = "select a.*,b.ValueStr from  [Proj_AllCalc_Quota_Result] as a , [Proj_PropertyStr] as b where a.[PropertyHashId]=b.[hasdId]"
        End If
        Dim ds As DataSet = Nothing
        If _projDb.QueryInterfacePara(sql, ds, "查询实物量计算结果表不成功！") = False Then
            Return Nothing
        End If
        Dim resultsDic As New Dictionary(Of String, List(Of DataResluts))
        Dim results As List(Of DataResluts) = Nothing
        Dim DorleTorData As ReportCommonLib.DataResluts = Nothing
        ' specName and cptClass are declared outside the loop, so a row whose column is null
        ' reuses the value from the previous row.
        Dim specName As String = String.Empty
        Dim cptClass As String = String.Empty
        Dim ruleId As String = String.Empty
        Dim dic As Dictionary(Of String, String)
        For Each dr As DataRow In ds.Tables(0).Rows
            DorleTorData = New ReportCommonLib.DataResluts()
            '专业名称改变
            If Not IsDBNull(dr("SpecialtyName")) Then specName = dr("SpecialtyName")
            If Not IsDBNull(dr("CptClass")) Then cptClass = dr("CptClass")
            '获取被转移后的工程量对应的专业类型，比如电缆桥架是通信的
            ruleId = _AzXmlConfig.GetSpecialtyItemRuleId(specName, cptClass)
            ' Rows with no rule id are dropped and never reach resultsDic.
            If String.IsNullOrEmpty(ruleId) Then
                Continue For
            End If
            '楼层信息
            If Not IsDBNull(dr("floorfrom")) Then DorleTorData.floorfrom = dr("floorfrom")
            If Not IsDBNull(dr("floorto")) Then DorleTorData.floorto = dr("floorto")
            If Not IsDBNull(dr("papername")) Then DorleTorData.papername = CStr(dr("papername"))
            If Not IsDBNull(dr("cptclass")) Then DorleTorData.cptclass = dr("cptclass")
            DorleTorData.fno = 0

            If Not IsDBNull(dr("fid")) Then
                DorleTorData.Gj_id = dr("fid")
                DorleTorData.fid = dr("fid")
            End If
            If Not IsDBNull(dr("CptName")) Then DorleTorData.Gj_name = dr("CptName")
            If Not IsDBNull(dr("position")) Then DorleTorData.position = dr("position")
            If Not IsDBNull(dr("formula")) Then
                DorleTorData.formula = dr("formula")
            End If
            ' result is set only when the column is numeric. Otherwise it stays at the DataResluts
            ' default.
            If Not IsDBNull(dr("result")) AndAlso IsNumeric(dr("result")) Then
                DorleTorData.result = CDbl(dr("result"))
            End If
            If Not IsDBNull(dr("Orderid")) Then DorleTorData.ps_orderid = dr("Orderid")
            If Not IsDBNull(dr("CalcuItem")) Then DorleTorData.countitem = dr("CalcuItem")
            ' remark receives the joined property text from Proj_PropertyStr.
            If Not IsDBNull(dr("ValueStr")) Then DorleTorData.remark = dr("ValueStr")
            DorleTorData.pfid = 0
            DorleTorData.TQD = String.Empty

            ' Database rows are grouped under the rule id string returned by the configuration.
            If resultsDic.ContainsKey(ruleId) Then
                results = resultsDic(ruleId)
            Else
                results = New List(Of DataResluts)
                resultsDic.Add(ruleId, results)
            End If
            results.Add(DorleTorData)
        Next
        ' The bill/quota rules are loaded before BillQuotaRulseDic is read, so the second pass
        ' sees current rule models.
        _projectDocument.LoadBillQuotaRules()
        For Each BiItem As KeyValuePair(Of String, BillQuotaRules) In _projectDocument.BillQuotaRulseDic
            ' The bill formula list is the default. DeRulesFormulaList replaces it when quota
            ' results are requested, which mirrors the table choice made above.
            Dim CalcList As List(Of SingleRealityModel) = BiItem.Value.QdRulesFormulaList
            If isQDRule = False Then
                CalcList = BiItem.Value.DeRulesFormulaList
            End If
            For Each RealModel As SingleRealityModel In CalcList
                '构件数量
                dic = RealModel.PropertyDic
                ' The indexer throws KeyNotFoundException if the model's PropertyDic has no 专业类型
                ' or 构件类型 entry.
                Dim SumCptClass As String = $"{dic("专业类型")}|{dic("构件类型")}"
                Dim CalcClass As String = SumCptClass & RealModel.ComputeItemName.ToString
                Dim CalcClass1 As String = $"{dic("专业类型")}|{dic("构件类型")}"
                DorleTorData = New ReportCommonLib.DataResluts()
                '新加楼层
                If Not _projectDocument.CptPropertyDic.ContainsKey(RealModel.PropertyId) Then
                    Continue For
                End If
                dic = _projectDocument.CptPropertyDic(RealModel.PropertyId)
                Dim CptTypeId As Integer = 0
                DorleTorData.cptclass = dic("构件类型")
                Dim CptType As ParamType
                ' The component class is resolved to a configured type. Its Unit becomes the
                ' record's unit, and a type id of 0 means the class is not configured, so the
                ' model is skipped.
                CptType = _AzXmlConfig.GetCPTType(DorleTorData.cptclass)
                CptTypeId = CptType.Id
                DorleTorData.dw = CptType.Unit
                If CptTypeId = 0 Then
                    Continue For
                End If
                DorleTorData.Gj_id = RealModel.GraphicId
                DorleTorData.fid = DorleTorData.Gj_id
                ' A model sits on a single floor, so floorfrom and floorto get the same value.
                DorleTorData.floorfrom = CStr(RealModel.FloorNum)
                DorleTorData.floorto = CStr(RealModel.FloorNum)
                DorleTorData.Gj_name = dic("构件名称")
                DorleTorData.fno = 0
                DorleTorData.countitem = ""
                DorleTorData.position = ""
                DorleTorData.formula = RealModel.Formula
                DorleTorData.result = RealModel.Quantity
                DorleTorData.pfid = 0
                DorleTorData.ps_orderid = 0
                ' remark is built from the property dictionary in the same "key∈value" form that
                ' PropertyToString produces.
                DorleTorData.remark = PropertyToString(dic)
                ' TQD carries the property id for model records, while database records leave it
                ' empty.
                DorleTorData.TQD = RealModel.PropertyId
                ' Model records use the key "specialty|typeId", for example "电气|5". This differs
                ' in form from the rule id keys used in the first pass, so the two sources fill
                ' separate lists unless the strings happen to match.
                Dim ShuJuKey As String = $"{dic("专业类型")}|{CptTypeId}"
                If resultsDic.ContainsKey(ShuJuKey) Then
                    results = resultsDic(ShuJuKey)
                Else
                    results = New List(Of DataResluts)
                    resultsDic.Add(ShuJuKey, results)
                End If
                results.Add(DorleTorData)
            Next
        Next
        Return resultsDic
    End Function
    ''' <summary>
    ''' 获取类型规则
    ''' </summary>
    Public Function GetMatchRule() As Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
        ' Reads the same template table as GetMatchRule1 but groups rows by their integer pid.
        Dim sql As String = "select * from pub_calc_template_Az"
        Dim ds As DataSet = Nothing
        _projDb.SQLParameters.Clear()
        If _projDb.QueryInterfacePara(sql, ds, "查询计算项目表不成功！") = False Then
            Return Nothing
        End If
        Dim rulesDic As New Dictionary(Of Integer, Dictionary(Of Integer, RuleData))
        Dim rules As Dictionary(Of Integer, RuleData) = Nothing
        Dim Rule As RuleData = Nothing
        For Each dr As DataRow In ds.Tables(0).Rows
            Rule = New RuleData()
            Rule.id = CInt(dr("id"))
            Rule.pid = CInt(dr("pid"))
            If Not IsDBNull(dr("name")) Then Rule.name = CStr(dr("name"))
            If Not IsDBNull(dr("ruleValue")) Then Rule.ruleValue = CStr(dr("ruleValue"))
            ' Each parent id gets its own inner dictionary of rules keyed by id. A duplicate id
            ' under one parent keeps the first row.
            If rulesDic.ContainsKey(Rule.pid) Then
                rules = rulesDic(Rule.pid)
            Else
                rules = New Dictionary(Of Integer, RuleData)
                rulesDic.Add(Rule.pid, rules)
            End If

            If rules.ContainsKey(Rule.id) = False Then
                rules.Add(Rule.id, Rule)
            End If
        Next
        ds.Dispose()
        ds = Nothing
        Return rulesDic
    End Function

    ''' <summary>
    ''' 获取实物量计算结果
    ''' </summary>
    Public Function GetCalculationResult(ByVal isQDRule As Boolean) As Dictionary(Of Integer, Dictionary(Of String, List(Of ReportCommonLib.DataResluts)))
        ' All property strings are loaded first and then looked up in memory, instead of being
        ' joined in SQL as in GetCalculationResult1.
        Dim sql As String = "select * from Proj_PropertyStr"
        Dim ds As DataSet = Nothing

        If _projDb.QueryInterfacePara(sql, ds, "查询实物量计算结果表不成功！") = False Then
            Return Nothing
        End If
        Dim PropertyDic = New Dictionary(Of String, String)
        For Each dr As DataRow In ds.Tables(0).Rows
            ' If a hash appears more than once, the first ValueStr is kept.
            If PropertyDic.ContainsKey(CStr(dr("hasdId"))) = False Then
                PropertyDic.Add(CStr(dr("hasdId")), dr("ValueStr").ToString)
            End If
        Next
        If isQDRule Then
            sql = "select * from  [Proj_AllCalc_Bill_Result]"
        Else
            sql = "select * from  [Proj_AllCalc_Quota_Result]"
        End If
        Dim ds1 As DataSet = Nothing
        If _projDb.QueryInterfacePara(sql, ds1, "查询实物量计算结果表不成功！") = False Then
            Return Nothing
        End If
        Dim resultsDic1 As New Dictionary(Of Integer, Dictionary(Of String, List(Of DataResluts)))

        Dim resultsDic2 As Dictionary(Of String, List(Of DataResluts)) = Nothing
        Dim results3 As List(Of DataResluts) = Nothing

        ' This first instance is replaced at the start of each iteration before any use.
        Dim DorleTorData As ReportCommonLib.DataResluts = New ReportCommonLib.DataResluts()
        Dim specName As String = String.Empty
        Dim cptClass As String = String.Empty
        Dim ruleId As String = String.Empty
        For Each dr As DataRow In ds1.Tables(0).Rows
            DorleTorData = New ReportCommonLib.DataResluts
            '专业名称改变
            If Not IsDBNull(dr("SpecialtyName")) Then specName = dr("SpecialtyName")
            If Not IsDBNull(dr("CptClass")) Then cptClass = dr("CptClass")
            '获取被转移后的工程量对应的专业类型，比如电缆桥架是通信的
            ruleId = _AzXmlConfig.GetSpecialtyItemRuleId(specName, cptClass)
            If String.IsNullOrEmpty(ruleId) Then
                Continue For
            End If
            '楼层信息
            If Not IsDBNull(dr("floorfrom")) Then DorleTorData.floorfrom = dr("floorfrom")
            If Not IsDBNull(dr("floorto")) Then DorleTorData.floorto = dr("floorto")
            DorleTorData.papername = ""
            If Not IsDBNull(dr("cptclass")) Then DorleTorData.cptclass = dr("CptClass")
            DorleTorData.fno = 0
            If Not IsDBNull(dr("fid")) Then
                DorleTorData.Gj_id = dr("fid")
                DorleTorData.fid = dr("fid")
            End If
            If Not IsDBNull(dr("CptName")) Then DorleTorData.Gj_name = dr("CptName")
            If Not IsDBNull(dr("position")) Then DorleTorData.position = dr("position")
            If Not IsDBNull(dr("formula")) Then
                DorleTorData.formula = dr("formula")
            End If
            If Not IsDBNull(dr("result")) AndAlso IsNumeric(dr("result")) Then
                DorleTorData.result = CDbl(dr("result"))
            End If
            If Not IsDBNull(dr("Orderid")) Then DorleTorData.ps_orderid = dr("Orderid")
            If Not IsDBNull(dr("CalcuItem")) Then DorleTorData.countitem = dr("CalcuItem")
            ' Rows whose hash has no property string keep an unset remark.
            If PropertyDic.ContainsKey(CStr(dr("PropertyHashId"))) Then
                DorleTorData.remark = PropertyDic(CStr(dr("PropertyHashId")))
            End If
            DorleTorData.pfid = 0
            ' TQD holds the specialty name that was used for the rule lookup.
            DorleTorData.TQD = specName

            ' The rule id must parse as an integer, or CInt throws. Results are grouped first by
            ' that integer and then by calculation item.
            If resultsDic1.ContainsKey(CInt(ruleId)) Then
                resultsDic2 = resultsDic1(CInt(ruleId))
            Else
                resultsDic2 = New Dictionary(Of String, List(Of DataResluts))
                resultsDic1.Add(CInt(ruleId), resultsDic2)
            End If

            ' The calculation item is the inner key. It must not be Nothing, because a Dictionary
            ' key cannot be null.
            If resultsDic2.ContainsKey(DorleTorData.countitem) Then
                results3 = resultsDic2(DorleTorData.countitem)
            Else
                results3 = New List(Of DataResluts)
                resultsDic2.Add(DorleTorData.countitem, results3)
            End If
            results3.Add(DorleTorData)
        Next

        Return resultsDic1
    End Function
    ''' <summary>
    ''' Joins each entry as "key∈value∑" and then removes the final "∑". For example,
    ''' {"材质":"铜","规格":"2.5"} becomes "材质∈铜∑规格∈2.5". An empty dictionary returns an empty string.
    ''' </summary>
    Private Function PropertyToString(ByVal cptPropertyDic As Dictionary(Of String, String)) As String
        Dim propertyStr As String = String.Empty
        For Each dic As KeyValuePair(Of String, String) In cptPropertyDic
            propertyStr = String.Format("{0}{1}∈{2}∑", propertyStr, dic.Key, dic.Value)
        Next
        If Not String.IsNullOrEmpty(propertyStr) Then
            ' Substring drops only the final character, which is always the trailing "∑"
            ' separator.
            propertyStr = propertyStr.Substring(0, propertyStr.Length - 1)
        End If

        Return propertyStr
    End Function
    ''' <summary>
    ''' 获取套用清单定额,返回key-父节点id，vaue(list)---countitem
    ''' </summary>
    Public Function GetDefaultQDDE() As Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData)))
        Dim sql As String = ""

        ' Reads every applied bill/quota detail row. The outer key is the rule template id stored
        ' in pid, and the inner key is the calculation item.
        sql = "select * from [sys_zdy_template_detail_Az]"

        Dim ds As DataSet = Nothing
        _projDb.SQLParameters.Clear()
        If _projDb.QueryInterfacePara(sql, ds, "查询规则套用清单定额表不成功！") = False Then
            Return Nothing
        End If
        Dim dic1 As New Dictionary(Of String, Dictionary(Of String, List(Of AutoQDDEData)))
        Dim dic2 As Dictionary(Of String, List(Of AutoQDDEData)) = Nothing
        Dim autodateList As List(Of AutoQDDEData) = Nothing
        Dim autodte As AutoQDDEData = Nothing
        For Each dr As DataRow In ds.Tables(0).Rows
            autodte = New AutoQDDEData()

            Dim pid As String = ""
            If Not IsDBNull(dr("pid")) Then pid = CStr(dr("pid"))
            ' Rows with a null, empty or zero pid are skipped. Because CDbl is used, "0.0" is also
            ' treated as zero, and a non-numeric pid throws.
            If String.IsNullOrEmpty(pid) OrElse CDbl(pid) = 0 Then
                Continue For
            End If
            ' ruleId is the integer form of pid, while the outer dictionary key keeps the original
            ' string, so "7" and "7.0" would form separate groups.
            autodte.ruleId = CInt(pid)
            If Not IsDBNull(dr("id")) Then autodte.id = dr("id")
            If Not IsDBNull(dr("parent_id")) Then autodte.parent_id = dr("parent_id")
            If Not IsDBNull(dr("qd_no")) Then autodte.qd_no = dr("qd_no")
            If Not IsDBNull(dr("qd_name")) Then autodte.qd_name = dr("qd_name")
            If Not IsDBNull(dr("qd_dw")) Then autodte.qd_dw = dr("qd_dw")
            If Not IsDBNull(dr("countitem")) Then autodte.countitem = dr("countitem")
            If Not IsDBNull(dr("property")) Then autodte.prop = dr("property")
            If Not IsDBNull(dr("addstr")) Then autodte.addstr = dr("addstr")
            If Not IsDBNull(dr("calcrule")) Then autodte.calcrule = dr("calcrule")
            If Not IsDBNull(dr("express")) Then autodte.express = dr("express")
            If dic1.ContainsKey(pid) Then
                dic2 = dic1(pid)
            Else
                dic2 = New Dictionary(Of String, List(Of AutoQDDEData))
                dic1.Add(pid, dic2)
            End If
            ' A null countitem is normalised to an empty string so it can be used as a dictionary
            ' key. Such rows are grouped together under "".
            If autodte.countitem Is Nothing Then autodte.countitem = String.Empty
            If dic2.ContainsKey(autodte.countitem) Then
                autodateList = dic2(autodte.countitem)
            Else
                autodateList = New List(Of AutoQDDEData)
                dic2.Add(autodte.countitem, autodateList)
            End If
            autodateList.Add(autodte)
        Next
        Return dic1

    End Function

End Class
''' <summary>
''' Row of the rule template table. ToString supplies the grouping key used by GetMatchRule1.
''' </summary>
Public Class RuleData
    ''' <summary>
    ''' id
    ''' </summary>
    Public id As Integer
    Public pid As Integer
    Public name As String
    Public ruleValue As String
    Public specName As String
    Public Overrides Function ToString() As String
        ' Produces "specName|pid". When specName is Nothing the key starts with "|", as in "|12".
        Return $"{specName}|{pid}"
    End Function
End Class

''' <summary>
''' One applied bill or quota item read by GetDefaultQDDE. ruleId is the numeric form of the row's
''' pid.
''' </summary>
Public Class AutoQDDEData
    ''' <summary>
    ''' 框架编号
    ''' </summary>
    Public id As Integer
    Public ruleId As Integer
    Public parent_id As String

    Public qd_no As String
    Public qd_name As String
    Public qd_dw As String
    Public countitem As String
    Public prop As String
    Public addstr As String
    Public calcrule As String
    Public express As String
    '0910新加
    Public fbName As String
End Class
