' Turns the project's calculation data into XML and back into memory. Report-character rows are
' saved through _projecOperation, and calculation results read from it become BillQuotaRules
' entries keyed by PKKey. Those entries and _calcuRulesParametersData are written as XML under the
' existing /ProjectData root. The two export routines each look up that root themselves, so the
' document must already contain it before either is called. The three Create…XmlElem helpers build
' detached elements; ExportXmlToCompuationRulseParamete decides where they are placed.
Imports System.Xml
Imports Autodesk.Revit.DB
Imports BaseDll = Az3D.Base
Imports RaldaZa.AzCommon3D
Imports RaldaZa.Az3D.CloudServices

Namespace AzData
    Partial Public Class ProjectDocument3D
        Inherits AzCommon3D.AzData.ProjectDocument



        ''' <summary>
        ''' Replaces the stored report characters for one specName/typeName pair with the keys of
        ''' dic. Only the keys become character names; the values are not read.
        ''' </summary>
        Public Sub SaveRevit_report_character(specName As String, typeName As String, dic As Dictionary(Of String, String))
            ' The old rows are deleted before the early return, so passing an empty dictionary
            ' clears the pair.
            _projecOperation.Deleteins_userdefine_report_character(specName, typeName, True)
            If dic.Count = 0 Then Return
            ' IDs and order indexes continue from what the store reports. For example, if nextId
            ' is 10, nextOrder is 3 and there are two keys, the rows get ids 10 and 11 and orders
            ' 3 and 4, in dictionary enumeration order.
            Dim nextId As Integer = _projecOperation.GetTableNextID_ins_userdefine_report_character()
            Dim nextOrder As Integer = _projecOperation.Getins_userdefine_report_character_orderIndex(specName, typeName)
            Dim characterList As New List(Of userdefine_report_character)()
            Dim character As userdefine_report_character
            For Each kv As KeyValuePair(Of String, String) In dic
                ' orderIndex and totalIndex start equal. Every row is flagged as Revit-sourced,
                ' ascending, unfiltered and not a total.
                character = New userdefine_report_character() With {
                    .id = nextId,
                    .specName = specName,
                    .typename = typeName,
                    .characterName = kv.Key,
                    .orderIndex = nextOrder,
                    .totalIndex = nextOrder,
                    .state = 0,
                    .isTotal = 0,
                    .ascending = 1,
                    .isFilter = 0,
                    .IsRevit = True,
                    .isParameter = 0
                }
                characterList.Add(character)
                nextId += 1
                nextOrder += 1
            Next
            ' All rows are inserted in one call after the loop, so nothing is added if building
            ' the list fails.
            _projecOperation.Addins_userdefine_report_character(characterList)
        End Sub

        ''' <summary>
        ''' Passes straight through to the project store; isQd picks the bill or quota side of the
        ''' custom report data.
        ''' </summary>
        Public Function GetReporting_Zdy(isQd As Boolean) As DataTable
            Return _projecOperation.GetReporting_Zdy(isQd)
        End Function

        ''' <summary>
        ''' Writes one SingleRealityRules element per value in _billQuotaRulseDic, under a new
        ''' SingleBillQuotaRulesItem element appended to /ProjectData. If /ProjectData is absent,
        ''' projectElem is Nothing and the next line throws.
        ''' </summary>
        Private Function ExportXmlToSingleBillQuotaRules(xmlDoc As XmlDocument) As XmlElement
            Dim projectElem As XmlElement = CType(xmlDoc.SelectSingleNode("/ProjectData"), XmlElement)
            Dim rulesItemElem As XmlElement = projectElem.OwnerDocument.CreateElement("SingleBillQuotaRulesItem")
            For Each rules As BillQuotaRules In _billQuotaRulseDic.Values
                Dim realityElem As XmlElement = rulesItemElem.OwnerDocument.CreateElement("SingleRealityRules")
                realityElem.SetAttribute("ElementId", CStr(rules.ElemId))
                realityElem.SetAttribute("PropertyId", CStr(rules.PropertyId))
                ' A Nothing list skips its RealityRules block. An empty list still writes the
                ' block, with no SingleItem children.
                If rules.QdRulesFormulaList IsNot Nothing Then
                    Dim billElem As XmlElement = realityElem.OwnerDocument.CreateElement("RealityRules")
                    ' Bill and quota blocks share the element name RealityRules and are told apart
                    ' only by which attribute they carry, Bill or Quota.
                    billElem.SetAttribute("Bill", ProjectInfo.BillName)
                    For Each model As SingleRealityModel In rules.QdRulesFormulaList
                        Dim itemElem As XmlElement = billElem.OwnerDocument.CreateElement("SingleItem")
                        itemElem.SetAttribute("ComputeItemName", model.ComputeItemName.ToString())
                        ' FloorNum is written as its integer value, not as text from ToString.
                        itemElem.SetAttribute("FloorNum", CStr(CInt(model.FloorNum)))
                        itemElem.SetAttribute("Formula", model.Formula)
                        itemElem.SetAttribute("GraphicId", CStr(model.GraphicId))
                        itemElem.SetAttribute("PropertyId", CStr(model.PropertyId))
                        itemElem.SetAttribute("RegionId", CStr(model.RegionId))
                        itemElem.SetAttribute("SystemId", CStr(model.SystemId))
                        itemElem.SetAttribute("IsManuallyAdd", CStr(model.IsManuallyAdd))
                        billElem.AppendChild(itemElem)
                    Next
                    realityElem.AppendChild(billElem)
                End If
                If rules.DeRulesFormulaList IsNot Nothing Then
                    Dim quotaElem As XmlElement = realityElem.OwnerDocument.CreateElement("RealityRules")
                    quotaElem.SetAttribute("Quota", ProjectInfo.QuotaName)
                    For Each model As SingleRealityModel In rules.DeRulesFormulaList
                        Dim itemElem As XmlElement = quotaElem.OwnerDocument.CreateElement("SingleItem")
                        itemElem.SetAttribute("ComputeItemName", model.ComputeItemName.ToString())
                        itemElem.SetAttribute("FloorNum", CStr(CInt(model.FloorNum)))
                        itemElem.SetAttribute("Formula", model.Formula)
                        itemElem.SetAttribute("GraphicId", CStr(model.GraphicId))
                        itemElem.SetAttribute("PropertyId", CStr(model.PropertyId))
                        itemElem.SetAttribute("RegionId", CStr(model.RegionId))
                        itemElem.SetAttribute("SystemId", CStr(model.SystemId))
                        itemElem.SetAttribute("IsManuallyAdd", CStr(model.IsManuallyAdd))
                        quotaElem.AppendChild(itemElem)
                    Next
                    realityElem.AppendChild(quotaElem)
                End If
                rulesItemElem.AppendChild(realityElem)
            Next
            ' The returned element is already attached to the document, so callers must not append
            ' it a second time.
            projectElem.AppendChild(rulesItemElem)
            Return rulesItemElem
        End Function

        ''' <summary>
        ''' Builds one BillQuotaRules per distinct element/property pair found in the bill results
        ''' and then in the quota results, and fills each one with its matching result rows. A pair
        ''' is identified by PropertyHashId together with UniqueId, or with Fid when UniqueId is
        ''' empty.
        ''' </summary>
        Private Function ReadDBToSingleBillQuotaRules1() As Dictionary(Of String, BillQuotaRules)
            Dim dic As New Dictionary(Of String, BillQuotaRules)()
            Dim singleModel As SingleRealityModel
            Dim propertyDic As Dictionary(Of String, String)
            Dim qdResults As List(Of Proj_AllCalc_Result) = _projecOperation.GetProj_AllCalc_ResultList(True)
            Dim deResults As List(Of Proj_AllCalc_Result) = _projecOperation.GetProj_AllCalc_ResultList(False)
            Dim rulesList As New List(Of BillQuotaRules)()
            ' Bill results are scanned first, so a pair present in both result sets takes its
            ' element details from the bill row.
            For Each qdResult As Proj_AllCalc_Result In qdResults
                If String.IsNullOrEmpty(qdResult.UniqueId) Then
                    If rulesList.Any(Function(r) r.ElemId = qdResult.Fid AndAlso r.PropertyId = qdResult.PropertyHashId) Then
                        Continue For
                    End If
                ElseIf rulesList.Any(Function(r) r.UniqueId = qdResult.UniqueId AndAlso r.PropertyId = qdResult.PropertyHashId) Then
                    Continue For
                End If
                ' Pairs whose PropertyHashId is missing from _cptPropertyDic are dropped entirely,
                ' together with all their results.
                If _cptPropertyDic.ContainsKey(qdResult.PropertyHashId) Then
                    propertyDic = DirectCast(_cptPropertyDic(qdResult.PropertyHashId), Dictionary(Of String, String))
                    rulesList.Add(New BillQuotaRules(propertyDic, qdResult.PropertyHashId, qdResult.Fid, qdResult.UniqueId, qdResult.RevitDocName, qdResult.IndividualName, qdResult.IsRevitLineDoc, New List(Of SingleRealityModel)(), New List(Of SingleRealityModel)(), qdResult.IsHandAdd))
                End If
            Next
            For Each deResult As Proj_AllCalc_Result In deResults
                If String.IsNullOrEmpty(deResult.UniqueId) Then
                    If rulesList.Any(Function(r) r.ElemId = deResult.Fid AndAlso r.PropertyId = deResult.PropertyHashId) Then
                        Continue For
                    End If
                ElseIf rulesList.Any(Function(r) r.UniqueId = deResult.UniqueId AndAlso r.PropertyId = deResult.PropertyHashId) Then
                    Continue For
                End If
                If _cptPropertyDic.ContainsKey(deResult.PropertyHashId) Then
                    propertyDic = DirectCast(_cptPropertyDic(deResult.PropertyHashId), Dictionary(Of String, String))
                    rulesList.Add(New BillQuotaRules(propertyDic, deResult.PropertyHashId, deResult.Fid, deResult.UniqueId, deResult.RevitDocName, deResult.IndividualName, deResult.IsRevitLineDoc, New List(Of SingleRealityModel)(), New List(Of SingleRealityModel)(), deResult.IsHandAdd))
                End If
            Next
            ' Second pass: each rule gathers every result row with the same identity, in the order
            ' the store returned them. The cost grows with the number of rules multiplied by the
            ' number of results.
            For Each rules As BillQuotaRules In rulesList
                Dim itemEnum As CalcuItemEnum = CalcuItemEnum.未知
                For Each qdResult As Proj_AllCalc_Result In qdResults.Where(Function(res) res.PropertyHashId = rules.PropertyId AndAlso If(String.IsNullOrEmpty(res.UniqueId), res.Fid = rules.ElemId, res.UniqueId = rules.UniqueId))
                    ' TryParse overwrites itemEnum on every call, whether it succeeds or fails, so
                    ' no value carries over from the previous row.
                    [Enum].TryParse(qdResult.CalcuItem, itemEnum)
                    ' CSByte throws OverflowException when FloorFrom lies outside -128..127.
                    singleModel = New SingleRealityModel(rules.ElemId, CSByte(qdResult.FloorFrom), 0, rules.PropertyId, itemEnum, rules.PropertyDic, qdResult.IsHandAdd, 0L)
                    singleModel.Formula = qdResult.Formula
                    rules.QdRulesFormulaList.Add(singleModel)
                Next
                itemEnum = CalcuItemEnum.未知
                For Each deResult As Proj_AllCalc_Result In deResults.Where(Function(res) res.PropertyHashId = rules.PropertyId AndAlso If(String.IsNullOrEmpty(res.UniqueId), res.Fid = rules.ElemId, res.UniqueId = rules.UniqueId))
                    [Enum].TryParse(deResult.CalcuItem, itemEnum)
                    singleModel = New SingleRealityModel(rules.ElemId, CSByte(deResult.FloorFrom), 0, rules.PropertyId, itemEnum, rules.PropertyDic, deResult.IsHandAdd, 0L)
                    rules.DeRulesFormulaList.Add(singleModel)
                Next
                ' If two rules produce the same PKKey, only the first is kept.
                If Not dic.ContainsKey(rules.PKKey) Then dic.Add(rules.PKKey, rules)
            Next
            Return dic
        End Function

        ''' <summary>
        ''' Does the same job as ReadDBToSingleBillQuotaRules1 with two differences. Results are
        ''' sorted first, which fixes the order of models within each rule. Pairs with no entry in
        ''' _cptPropertyDic are kept, with an empty property dictionary, instead of being dropped.
        ''' </summary>
        Private Function ReadDBToSingleBillQuotaRules() As Dictionary(Of String, BillQuotaRules)
            Dim result As Dictionary(Of String, BillQuotaRules)
            Dim dic As New Dictionary(Of String, BillQuotaRules)()
            Dim singleModel As SingleRealityModel
            Dim propertyDic As Dictionary(Of String, String)
            Dim qdResults As List(Of Proj_AllCalc_Result) = _projecOperation.GetProj_AllCalc_ResultList(True)
            Dim deResults As List(Of Proj_AllCalc_Result) = _projecOperation.GetProj_AllCalc_ResultList(False)
            qdResults.Sort(New Proj_AllCalc_ResultComparer())
            deResults.Sort(New Proj_AllCalc_ResultComparer())
            ' The anonymous types mark every field with Key, so Distinct and Union compare all
            ' seven fields. Two rows for the same element that differ only in, for example,
            ' IsHandAdd or RevitDocName produce two separate rules.
            Dim qdElems = qdResults.Select(Function(x) New With {Key x.Fid, Key x.PropertyHashId, Key x.UniqueId, Key x.RevitDocName, Key x.IndividualName, Key x.IsRevitLineDoc, Key x.IsHandAdd}).Distinct()
            Dim deElems = deResults.Select(Function(x) New With {Key x.Fid, Key x.PropertyHashId, Key x.UniqueId, Key x.RevitDocName, Key x.IndividualName, Key x.IsRevitLineDoc, Key x.IsHandAdd}).Distinct()
            Dim unionElems = qdElems.Union(deElems)
            Dim allElems = unionElems.Distinct()
            Dim rulesList As New List(Of BillQuotaRules)()
            For Each elem In allElems
                If _cptPropertyDic.ContainsKey(elem.PropertyHashId) Then
                    propertyDic = DirectCast(_cptPropertyDic(elem.PropertyHashId), Dictionary(Of String, String))
                Else
                    propertyDic = New Dictionary(Of String, String)()
                End If
                rulesList.Add(New BillQuotaRules(propertyDic, elem.PropertyHashId, elem.Fid, elem.UniqueId, elem.RevitDocName, elem.IndividualName, elem.IsRevitLineDoc, New List(Of SingleRealityModel)(), New List(Of SingleRealityModel)(), elem.IsHandAdd))
            Next
            ' Each result row is matched against every rule with the same identity. Because rules
            ' can share an identity (see above), one row may be added to several rules.
            For Each qdResult As Proj_AllCalc_Result In qdResults
                Dim qdItemEnum As CalcuItemEnum = CalcuItemEnum.未知
                ' On a failed parse, TryParse sets qdItemEnum to the enum's default value,
                ' replacing the 未知 initializer.
                [Enum].TryParse(qdResult.CalcuItem, qdItemEnum)
                For Each rules As BillQuotaRules In rulesList.Where(Function(r) qdResult.PropertyHashId = r.PropertyId AndAlso If(String.IsNullOrEmpty(qdResult.UniqueId), qdResult.Fid = r.ElemId, qdResult.UniqueId = r.UniqueId))
                    ' FloorFrom goes through CSByte, so floor values outside the signed-byte range
                    ' throw here.
                    singleModel = New SingleRealityModel(rules.ElemId, CSByte(qdResult.FloorFrom), 0, rules.PropertyId, qdItemEnum, rules.PropertyDic, qdResult.IsHandAdd, 0L)
                    singleModel.Formula = qdResult.Formula
                    rules.QdRulesFormulaList.Add(singleModel)
                Next
            Next
            For Each deResult As Proj_AllCalc_Result In deResults
                Dim deItemEnum As CalcuItemEnum = CalcuItemEnum.未知
                [Enum].TryParse(deResult.CalcuItem, deItemEnum)
                For Each rules As BillQuotaRules In rulesList.Where(Function(r) deResult.PropertyHashId = r.PropertyId AndAlso If(String.IsNullOrEmpty(deResult.UniqueId), deResult.Fid = r.ElemId, deResult.UniqueId = r.UniqueId))
                    singleModel = New SingleRealityModel(rules.ElemId, CSByte(deResult.FloorFrom), 0, rules.PropertyId, deItemEnum, rules.PropertyDic, deResult.IsHandAdd, 0L)
                    rules.DeRulesFormulaList.Add(singleModel)
                Next
            Next
            ' Rules that share a PKKey collapse to the first one in union order. Results already
            ' attached to the later duplicates are lost.
            For Each rules As BillQuotaRules In rulesList
                If Not dic.ContainsKey(rules.PKKey) Then
                    dic.Add(rules.PKKey, rules)
                End If
            Next
            result = dic
            Return result
        End Function

        ''' <summary>
        ''' Appends a CompuationRulesDataManage element to /ProjectData, containing a single data
        ''' item. That item holds, in order: calculation parameters, rules, and project outputs,
        ''' each as a bill element followed by a quota element. If /ProjectData is missing, the
        ''' final AppendChild fails on Nothing.
        ''' </summary>
        Private Sub ExportXmlToCompuationRulseParamete(xmlDoc As XmlDocument)
            Dim projectElem As XmlElement = CType(xmlDoc.SelectSingleNode("/ProjectData"), XmlElement)
            Dim manageElem As XmlElement = xmlDoc.CreateElement("CompuationRulesDataManage")
            Dim dataItemElem As XmlElement = xmlDoc.CreateElement("CompuationRulesDataItem")
            ' The Province attribute is always the fixed value 自定义, whatever the project's
            ' settings are.
            dataItemElem.SetAttribute("Province", "自定义")
            Dim billParamsElem As XmlElement = CreateCalculationParametersXmlElem(xmlDoc, "Bill", ProjectInfo.BillName, _calcuRulesParametersData.BillCalculationParametersData)
            Dim quotaParamsElem As XmlElement = CreateCalculationParametersXmlElem(xmlDoc, "Quota", ProjectInfo.QuotaName, _calcuRulesParametersData.QuotaCalculationParametersData)
            Dim billRulesElem As XmlElement = CreateRulesDataXmlElem(xmlDoc, "Bill", ProjectInfo.BillName, _calcuRulesParametersData.BillRulesData)
            Dim quotaRulesElem As XmlElement = CreateRulesDataXmlElem(xmlDoc, "Quota", ProjectInfo.QuotaName, _calcuRulesParametersData.QuotaRulesData)
            Dim billOutputElem As XmlElement = CreateProjectOutputDataXmlElem(xmlDoc, "Bill", ProjectInfo.BillName, _calcuRulesParametersData.BillCalculationProjectOutputData)
            Dim quotaOutputElem As XmlElement = CreateProjectOutputDataXmlElem(xmlDoc, "Quota", ProjectInfo.QuotaName, _calcuRulesParametersData.QuotaCalculationProjectOutputData)
            dataItemElem.AppendChild(billParamsElem)
            dataItemElem.AppendChild(quotaParamsElem)
            dataItemElem.AppendChild(billRulesElem)
            dataItemElem.AppendChild(quotaRulesElem)
            dataItemElem.AppendChild(billOutputElem)
            dataItemElem.AppendChild(quotaOutputElem)
            manageElem.AppendChild(dataItemElem)
            projectElem.AppendChild(manageElem)
        End Sub

        ''' <summary>
        ''' Builds a detached RulesData element with one RulesItem per model, in list order. The
        ''' bill/quota attribute is added only when attributeName is non-empty. A Nothing list
        ''' throws when the loop starts.
        ''' </summary>
        Private Function CreateRulesDataXmlElem(xmlDoc As XmlDocument, attributeName As String, attributeValue As String, list As List(Of CalcuRulesModel)) As XmlElement
            Dim rulesElem As XmlElement = xmlDoc.CreateElement("RulesData")
            If Not String.IsNullOrEmpty(attributeName) Then rulesElem.SetAttribute(attributeName, attributeValue)
            Dim itemElem As XmlElement
            For Each rule As CalcuRulesModel In list
                itemElem = xmlDoc.CreateElement("RulesItem")
                itemElem.SetAttribute("SpecialtyName", rule.SpecialtyData.Name)
                itemElem.SetAttribute("ClassificationName", rule.CptName)
                ' CalcuItem is stored as its integer value.
                itemElem.SetAttribute("CalcuItem", CStr(CInt(rule.CalcuItem)))
                ' The increase/decrease entries are flattened into one attribute, joined with the
                ' "、" separator by the model's own formatter.
                itemElem.SetAttribute("IncreaseAndDecreaseList", rule.ToToIncreaseAndDecreaseString(rule.IncreaseAndDecreaseList, "、"))
                itemElem.SetAttribute("Description", rule.Description)
                itemElem.SetAttribute("ItemValue", rule.OriginalValue)
                itemElem.SetAttribute("ChangeValue", rule.ChangeValue)
                rulesElem.AppendChild(itemElem)
            Next
            Return rulesElem
        End Function

        ''' <summary>
        ''' Builds a detached CalculationProjectOutput element with one ProjectOutputItem per model,
        ''' in list order. The bill/quota attribute is added only when attributeName is non-empty.
        ''' </summary>
        Private Function CreateProjectOutputDataXmlElem(xmlDoc As XmlDocument, attributeName As String, attributeValue As String, list As List(Of CalculationProjectOutputModel)) As XmlElement
            Dim outputElem As XmlElement = xmlDoc.CreateElement("CalculationProjectOutput")
            If Not String.IsNullOrEmpty(attributeName) Then outputElem.SetAttribute(attributeName, attributeValue)
            Dim itemElem As XmlElement
            For Each output As CalculationProjectOutputModel In list
                itemElem = xmlDoc.CreateElement("ProjectOutputItem")
                itemElem.SetAttribute("SpecialtyName", output.SpecialtyData.Name)
                itemElem.SetAttribute("ClassificationName", output.CptName)
                itemElem.SetAttribute("CalcuItem", output.CalcuItem)
                itemElem.SetAttribute("ProjectCode", output.ProjectCode)
                itemElem.SetAttribute("ProjectName", output.ProjectName)
                itemElem.SetAttribute("Dw", output.Dw)
                itemElem.SetAttribute("Description", output.Description)
                itemElem.SetAttribute("Fjcc", output.Fjcc)
                ' OrderId is written as text, so readers that need numbers must parse it back.
                itemElem.SetAttribute("OrderId", CStr(output.OrderId))
                outputElem.AppendChild(itemElem)
            Next
            Return outputElem
        End Function

        ''' <summary>
        ''' Groups the parameter models by six fields (specialty name, classification, attribute
        ''' name, alias value, attribute value and size). It writes one ParametersItem per group,
        ''' with a ByClassification child for each model in that group. For example, three models
        ''' where two share all six fields give two ParametersItem elements; the first of them has
        ''' two children.
        ''' </summary>
        Private Function CreateCalculationParametersXmlElem(xmlDoc As XmlDocument, attributeName As String, attributeValue As String, list As List(Of CalculationParametersModel)) As XmlElement
            Dim result As XmlElement
            Dim paramsElem As XmlElement = xmlDoc.CreateElement("CalculationParameters")
            If Not String.IsNullOrEmpty(attributeName) Then paramsElem.SetAttribute(attributeName, attributeValue)
            Dim itemElem, classificationElem As XmlElement
            ' Anonymous-type equality with Key fields compares values, so Distinct merges models
            ' that agree on all six fields. Groups keep the order of their first occurrence in
            ' list.
            Dim groups = list.Select(Function(x) New With {Key x.SpecialtyData.Name, Key x.CptName, Key x.AttributeName, Key x.AliasAttributeValue, Key x.AttributeValue, Key x.Size}).ToList().Distinct()
            For Each grp In groups
                itemElem = xmlDoc.CreateElement("ParametersItem")
                itemElem.SetAttribute("SpecialtyName", grp.Name)
                itemElem.SetAttribute("ClassificationName", grp.CptName)
                itemElem.SetAttribute("AttributeName", grp.AttributeName)
                itemElem.SetAttribute("AttributeValue", grp.AttributeValue)
                itemElem.SetAttribute("AliasAttributeValue", grp.AliasAttributeValue)
                itemElem.SetAttribute("Size", grp.Size)
                ' The inner Distinct compares the models themselves, which is reference equality
                ' unless CalculationParametersModel overrides Equals. Each group is found by
                ' rescanning the whole list, so the work grows with the number of groups
                ' multiplied by the list length.
                For Each param As CalculationParametersModel In list.Where(Function(p) p.SpecialtyData.Name = grp.Name AndAlso p.CptName = grp.CptName AndAlso p.AttributeName = grp.AttributeName AndAlso p.AliasAttributeValue = grp.AliasAttributeValue AndAlso p.AttributeValue = grp.AttributeValue AndAlso p.Size = grp.Size).Distinct()
                    classificationElem = xmlDoc.CreateElement("ByClassification")
                    classificationElem.SetAttribute("ClassificationName", param.RulesClassificationName)
                    classificationElem.SetAttribute("AttributeName", param.RulesAttributeName)
                    classificationElem.SetAttribute("AttributeValue", param.RulesAttributeValue)
                    classificationElem.SetAttribute("RuleName", param.RuleName)
                    classificationElem.SetAttribute("IncreaseAndDecreaseValue", param.IncreaseAndDecreaseValue)
                    classificationElem.SetAttribute("ItemValue", param.OriginalValue)
                    classificationElem.SetAttribute("ChangeValue", param.ChangeValue)
                    ' The rule-side fields of each model go on its ByClassification child; the
                    ' shared grouping fields stay on the parent ParametersItem.
                    itemElem.AppendChild(classificationElem)
                Next
                paramsElem.AppendChild(itemElem)
            Next
            result = paramsElem
            Return result
        End Function
    End Class
End Namespace
