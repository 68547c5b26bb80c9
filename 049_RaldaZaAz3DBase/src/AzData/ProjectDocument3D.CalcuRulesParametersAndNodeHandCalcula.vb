' Builds the per-province calculation rules, calculation parameters and quantity-output lists for
' bill (清单) and quota (定额) work. They are read either from the project XML or from the project
' database, whose source and year are parsed from the bill and quota names. The chosen set is kept
' in memory and the output lists are written back to stored rows. Separately, hand-computation
' groups are kept in _nodeHandCalcuList and merged by a four-field key. The entries of
' _cptCalcSingleDic and _billQuotaRulseDic are removed by id, element, type-and-floor or
' discipline, and one overload also deletes matching stored result rows.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Xml
Imports RaldaZa.Az3D.Base.Enum
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzCommon3D.Enum
Imports RaldaZa.AzCommon3D.Interface
Imports RaldaZa.Az3D.Base.Model
Imports RaldaZa.NetExtension.Interface

Namespace AzData
Partial Public Class ProjectDocument3D
	Inherits ProjectDocument

	''' <summary>
	''' Finds the CompuationRulesDataItem whose Province attribute equals provinceName. If there is
	''' no manage node or no matching item, the freshly constructed model comes back untouched.
	''' Otherwise each of its three sections fills either the bill or the quota list.
	''' </summary>
	Private Function ReadXmlToCompuationRulseParamete(xmlDoc As XmlDocument, provinceName As String) As CompuationRulesDataModel
		Dim comRuleParmaeterData As New CompuationRulesDataModel
		Dim comRulesDataManageNode = DirectCast(xmlDoc.SelectSingleNode("/ProjectData/CompuationRulesDataManage"), XmlElement)
		If comRulesDataManageNode Is Nothing Then
			Return comRuleParmaeterData
		End If
		' Province matching is exact text equality on the attribute, so a name that differs only
		' in spacing or bracket style finds no item.
		Dim comRuleItemNode = DirectCast(comRulesDataManageNode.SelectSingleNode($"CompuationRulesDataItem[@Province='{provinceName}']"), XmlElement)
		If comRuleItemNode Is Nothing Then
			Return comRuleParmaeterData
		End If
		'计算参数
		Dim calculationParametersNodes = comRuleItemNode.SelectNodes("CalculationParameters")
		' A section element with a Bill attribute fills the bill list, even if it also has Quota.
		' One with neither attribute is ignored, and a later element of the same kind replaces an
		' earlier one.
		If calculationParametersNodes IsNot Nothing Then
			For Each calculationParametersNode As XmlElement In calculationParametersNodes
				If calculationParametersNode.HasAttribute("Bill") Then
					' ReadXmlNodeDataToCalculationParameters is declared without a return type, so
					' it returns Object and the list must be cast back here.
					comRuleParmaeterData.BillCalculationParametersData = CType(ReadXmlNodeDataToCalculationParameters(calculationParametersNode), List(Of CalculationParametersModel))
				ElseIf calculationParametersNode.HasAttribute("Quota") Then
					comRuleParmaeterData.QuotaCalculationParametersData = CType(ReadXmlNodeDataToCalculationParameters(calculationParametersNode), List(Of CalculationParametersModel))
				End If
			Next
		End If
		'计算规则
		Dim rulesDataNodes = comRuleItemNode.SelectNodes("RulesData")
		If rulesDataNodes IsNot Nothing Then
			For Each rulesDataNode As XmlElement In rulesDataNodes
				If rulesDataNode.HasAttribute("Bill") Then
					comRuleParmaeterData.BillRulesData = ReadXmlNdoeDataToCalculationRules(rulesDataNode)
				ElseIf rulesDataNode.HasAttribute("Quota") Then
					comRuleParmaeterData.QuotaRulesData = ReadXmlNdoeDataToCalculationRules(rulesDataNode)
				End If
			Next
		End If
		'工程量输出
		Dim calculationProjectOutputNodes = comRuleItemNode.SelectNodes("CalculationProjectOutput")
		If calculationProjectOutputNodes IsNot Nothing Then
			For Each calculationProjectOutputNode As XmlElement In calculationProjectOutputNodes
				If calculationProjectOutputNode.HasAttribute("Bill") Then
					comRuleParmaeterData.BillCalculationProjectOutputData = ReadXmlNdoeDataToCalculationProjectOutput(calculationProjectOutputNode)
				ElseIf calculationProjectOutputNode.HasAttribute("Quota") Then
					comRuleParmaeterData.QuotaCalculationProjectOutputData = ReadXmlNdoeDataToCalculationProjectOutput(calculationProjectOutputNode)
				End If
			Next
		End If
		Return comRuleParmaeterData
	End Function

	''' <summary>
	''' Expects two levels of children: specialty elements, each holding rule items. It yields one
	''' model per rule item, which combines the parent's specialty, classification, attribute, alias
	''' and size with the item's own rule fields.
	''' </summary>
	Private Function ReadXmlNodeDataToCalculationParameters(xmlNode As XmlNode)
		Dim calculationParametersList As New List(Of CalculationParametersModel)
		Dim calculationParametersModel As CalculationParametersModel
		Dim azSpecialtyTypeValue As AzSpecialityType = AzSpecialityType.未定义
		' For Each with an XmlElement control variable casts every child node, so a comment or
		' text node among the children throws InvalidCastException.
		For Each SpeciaItmeElem As XmlElement In xmlNode.ChildNodes
			' TryParse writes its out variable on every call, so each element gets its own parse
			' result rather than the previous element's value. A missing or unknown SpecialtyName
			' gives the enum's zero value.
			System.Enum.TryParse(SpeciaItmeElem.GetAttribute("SpecialtyName"), azSpecialtyTypeValue)
			For Each itemElem As XmlElement In SpeciaItmeElem.ChildNodes
				calculationParametersModel = New CalculationParametersModel(azSpecialtyTypeValue,
				SpeciaItmeElem.GetAttribute("ClassificationName"), SpeciaItmeElem.GetAttribute("AttributeName"), SpeciaItmeElem.GetAttribute("AttributeValue"), SpeciaItmeElem.GetAttribute("AliasAttributeValue"), SpeciaItmeElem.GetAttribute("Size"))
				calculationParametersModel.RulesClassificationName = itemElem.GetAttribute("ClassificationName")
				calculationParametersModel.RulesAttributeName = itemElem.GetAttribute("AttributeName")
				calculationParametersModel.RulesAttributeValue = itemElem.GetAttribute("AttributeValue")
				calculationParametersModel.RuleName = itemElem.GetAttribute("RuleName")
				calculationParametersModel.IncreaseAndDecreaseValue = itemElem.GetAttribute("IncreaseAndDecreaseValue")
				calculationParametersModel.OriginalValue = itemElem.GetAttribute("ItemValue")
				' ChangeValue falls back to ItemValue when the attribute is absent, so a file
				' never edited has ChangeValue equal to OriginalValue.
				calculationParametersModel.ChangeValue = CType(IIf(itemElem.HasAttribute("ChangeValue"), itemElem.GetAttribute("ChangeValue"), itemElem.GetAttribute("ItemValue")), String)
				calculationParametersList.Add(calculationParametersModel)
			Next
		Next
		Return calculationParametersList
	End Function

	''' <summary>
	''' Reads one rule per child element. As with parameters, ChangeValue defaults to ItemValue when
	''' no edited value was saved.
	''' </summary>
	Private Function ReadXmlNdoeDataToCalculationRules(xmlNode As XmlNode) As List(Of CalcuRulesModel)
		Dim rulesDataList As New List(Of CalcuRulesModel)
		Dim calcuRuleModel As CalcuRulesModel
		Dim azSpecialtyTypeValue As AzSpecialityType = AzSpecialityType.未定义
		For Each itemElem As XmlElement In xmlNode.ChildNodes
			System.Enum.TryParse(itemElem.GetAttribute("SpecialtyName"), azSpecialtyTypeValue)
			calcuRuleModel = New CalcuRulesModel(azSpecialtyTypeValue, itemElem.GetAttribute("ClassificationName"),
			itemElem.GetAttribute("CalcuItem"), itemElem.GetAttribute("IncreaseAndDecreaseList"), itemElem.GetAttribute("ItemValue"), CType(IIf(itemElem.HasAttribute("ChangeValue"), itemElem.GetAttribute("ChangeValue"), itemElem.GetAttribute("ItemValue")), String), itemElem.GetAttribute("Description"))
			rulesDataList.Add(calcuRuleModel)
		Next
		Return rulesDataList
	End Function

	''' <summary>
	''' Reads one output row per child element, with the same specialty parsing as the other
	''' readers.
	''' </summary>
	Private Function ReadXmlNdoeDataToCalculationProjectOutput(xmlNode As XmlNode) As List(Of CalculationProjectOutputModel)
		Dim calcuProjectOutList As New List(Of CalculationProjectOutputModel)
		Dim calcuProjectOutModel As CalculationProjectOutputModel
		Dim azSpecialtyTypeValue As AzSpecialityType = AzSpecialityType.未定义
		For Each itemElem As XmlElement In xmlNode.ChildNodes
			System.Enum.TryParse(itemElem.GetAttribute("SpecialtyName"), azSpecialtyTypeValue)
			calcuProjectOutModel = New CalculationProjectOutputModel(azSpecialtyTypeValue, itemElem.GetAttribute("ClassificationName"),
			itemElem.GetAttribute("ProjectCode"), itemElem.GetAttribute("ProjectName"), itemElem.GetAttribute("Dw"), itemElem.GetAttribute("CalcuItem"), itemElem.GetAttribute("Description"), itemElem.GetAttribute("Fjcc"), CInt(itemElem.GetAttribute("OrderId")))
			calcuProjectOutList.Add(calcuProjectOutModel)
		Next
		Return calcuProjectOutList
	End Function

	''' <summary>
	''' Loads default rules, parameters and output from the project database for the bill name and
	''' the quota name. It returns an empty model when there is no database.
	''' </summary>
	Private Function InitialCalcuRulesParametersData(qdYear As String, deYear As String) As CompuationRulesDataModel
		Dim calcuRulesParametersDbOper = New AzCalculationRulesParametersDBOperation(_projectDb)
		Dim comRuleParmaeterData As New CompuationRulesDataModel
		If _projectDb Is Nothing Then
			Return comRuleParmaeterData
		End If
		If String.IsNullOrEmpty(qdYear) Then
			' An empty bill name falls back to this default, so bill data is always queried. An
			' empty quota name instead gives three empty quota lists.
			qdYear = "全国(2013)"
		End If
		' For example, "全国(2013)" is split into the province "全国" and the year 2013, which select
		' the rows in the three queries below.
		Dim billNameAndQdYear = GetProvinceNameAndYear(qdYear)
		'清单计算
		comRuleParmaeterData.BillRulesData = calcuRulesParametersDbOper.GetAz_CalculationRules(PatternTypeEnum.清单, billNameAndQdYear.Item1, billNameAndQdYear.Item2, "")
		comRuleParmaeterData.BillCalculationParametersData = calcuRulesParametersDbOper.GetAz_CalculationParameters(PatternTypeEnum.清单, billNameAndQdYear.Item1, billNameAndQdYear.Item2, "")
		comRuleParmaeterData.BillCalculationProjectOutputData = calcuRulesParametersDbOper.GetAz_Az_CalculationProjectOutput(PatternTypeEnum.清单, billNameAndQdYear.Item1, billNameAndQdYear.Item2, "")
		'定额计算
		If String.IsNullOrEmpty(deYear) Then
			comRuleParmaeterData.QuotaRulesData = New List(Of CalcuRulesModel)
			comRuleParmaeterData.QuotaCalculationParametersData = New List(Of CalculationParametersModel)
			comRuleParmaeterData.QuotaCalculationProjectOutputData = New List(Of CalculationProjectOutputModel)
		Else
			Dim deNameAndYear = GetProvinceNameAndYear(deYear)
			comRuleParmaeterData.QuotaRulesData = calcuRulesParametersDbOper.GetAz_CalculationRules(PatternTypeEnum.定额, deNameAndYear.Item1, deNameAndYear.Item2, "")
			comRuleParmaeterData.QuotaCalculationParametersData = calcuRulesParametersDbOper.GetAz_CalculationParameters(PatternTypeEnum.定额, deNameAndYear.Item1, deNameAndYear.Item2, "")
			comRuleParmaeterData.QuotaCalculationProjectOutputData = calcuRulesParametersDbOper.GetAz_Az_CalculationProjectOutput(PatternTypeEnum.定额, deNameAndYear.Item1, deNameAndYear.Item2, "")
		End If
		Return comRuleParmaeterData
	End Function

	''' <summary>
	''' The province is the run of leading CJK ideographs, and the year is the first four-digit
	''' number beginning with 20. Text with no such year makes CInt("") throw, so both names must
	''' contain a year.
	''' </summary>
	Private Function GetProvinceNameAndYear(txt As String) As Tuple(Of String, Integer)
		Dim provinName = Regex.Match(txt, "^[\u4e00-\u9fa5]{0,}").Value
		Dim provinYear As Integer = CInt(Regex.Match(txt, "20[0-9]{2}").Value)
		Return New Tuple(Of String, Integer)(provinName, provinYear)
	End Function

	''' <summary>
	''' Uses the project's current bill and quota names, so the result follows whatever ProjectInfo
	''' holds at call time.
	''' </summary>
	Public Function InitialCalcuRulesParametersData() As CompuationRulesDataModel
		Return InitialCalcuRulesParametersData(ProjectInfo.BillName, ProjectInfo.QuotaName)
	End Function

	''' <summary>
	''' Returns the stored field itself, not a copy, so changes made by the caller are seen by later
	''' callers.
	''' </summary>
	Public Function GetDefinitionCalcuRulesParametersData() As CompuationRulesDataModel
		Return _definitionCalcuRulesParametersData
	End Function

	''' <summary>
	''' Replaces the active model and then rewrites only the stored quantity-output rows. The True
	''' rows are the bill rows and the False rows are the quota rows. Each set is fully deleted
	''' before the new list is inserted, so repeated calls do not pile up rows. Rules and parameters
	''' are not written to the database here.
	''' </summary>
	Public Sub AfreshCalcuRulesParametersData(model As CompuationRulesDataModel)
		_calcuRulesParametersData = model
		'更新数据库参数
		Dim calculationProjectOutputList As New List(Of Proj_CalculationProjectOutput)
		_projecOperation.DeleteAllProj_CalculationProjectOutput(True, "")
		Dim proj_CalculationProjectOutput As Proj_CalculationProjectOutput
		For Each calcuProjectOutModel In model.BillCalculationProjectOutputData
			proj_CalculationProjectOutput = calcuProjectOutModel.ToProj_CalculationProjectOutput
			' Every stored row is stamped with the model's province rather than any province held
			' by the row model.
			proj_CalculationProjectOutput.ProvinceName = model.Province
			calculationProjectOutputList.Add(proj_CalculationProjectOutput)
		Next
		_projecOperation.AddProj_CalculationProjectOutput(True, calculationProjectOutputList)
		calculationProjectOutputList.Clear()
		_projecOperation.DeleteAllProj_CalculationProjectOutput(False, "")
		For Each calcuProjectOutModel In model.QuotaCalculationProjectOutputData
			proj_CalculationProjectOutput = calcuProjectOutModel.ToProj_CalculationProjectOutput
			proj_CalculationProjectOutput.ProvinceName = model.Province
			calculationProjectOutputList.Add(proj_CalculationProjectOutput)
		Next
		_projecOperation.AddProj_CalculationProjectOutput(False, calculationProjectOutputList)
	End Sub

	''' <summary>
	''' Returns a copy of the hand-computation groups in which every item is rebuilt field by field.
	''' It marks each copy with IsData True and IsDele False, whatever the stored flags were. As a
	''' side effect it raises _handSingleCptMaxId to the largest Id seen, and that value is never
	''' lowered here.
	''' </summary>
	Public Function GetNodeHandCalculaModelList() As List(Of NodeHandCalculaModel)
		Dim listResult As New List(Of NodeHandCalculaModel)
		Dim nodeHandCalculaModel As NodeHandCalculaModel = Nothing
		Dim handComputation_Single As HandComputation_Single = Nothing
		Debug.WriteLine(_nodeHandCalcuList.Count)
		For Each nodeHandCalcu As NodeHandCalculaModel In _nodeHandCalcuList
			nodeHandCalculaModel = New NodeHandCalculaModel
			For Each handCalcuSingle As HandComputation_Single In nodeHandCalcu.SingleCPT
				If handCalcuSingle.Id > _handSingleCptMaxId Then
					_handSingleCptMaxId = handCalcuSingle.Id
				End If
				handComputation_Single = New HandComputation_Single
				handComputation_Single.CalcResult = handCalcuSingle.CalcResult
				handComputation_Single.CptName = handCalcuSingle.CptName
				handComputation_Single.FloorNumber = handCalcuSingle.FloorNumber
				handComputation_Single.Formula = handCalcuSingle.Formula
				handComputation_Single.HashID = handCalcuSingle.HashID
				handComputation_Single.Id = handCalcuSingle.Id
				handComputation_Single.IsCanle = handCalcuSingle.IsCanle
				handComputation_Single.IsData = True
				handComputation_Single.IsDele = False
				handComputation_Single.Multiple = handCalcuSingle.Multiple
				handComputation_Single.OrderID = handCalcuSingle.OrderID
				handComputation_Single.ParentId = handCalcuSingle.ParentId
				handComputation_Single.Speciality = handCalcuSingle.Speciality
				handComputation_Single.TypeName = handCalcuSingle.TypeName
				' Properties are added one by one into the new item's dictionary, so the copy is
				' filled without sharing entries through the result list.
				For Each keyValue As KeyValuePair(Of String, String) In handCalcuSingle.PropertyDic
					handComputation_Single.PropertyDic.Add(keyValue.Key, keyValue.Value)
				Next
				nodeHandCalculaModel.SingleCPT.Add(handComputation_Single)
			Next
			listResult.Add(nodeHandCalculaModel)
		Next
		Return listResult
	End Function

	''' <summary>
	''' Gives the highest Id recorded by GetNodeHandCalculaModelList. Call that first so the value
	''' covers the current items.
	''' </summary>
	Public Function GetNodeHandCalculaSingleCptMaxId() As Integer
		Return _handSingleCptMaxId
	End Function

	''' <summary>
	''' Merges a batch of edits into the hand-computation groups. The group is found by CptName,
	''' FloorNumber, Speciality and TypeName, and the item within it by Id. Matching items are
	''' removed when IsDele is set and overwritten otherwise, and unmatched items are added.
	''' Example: an item with Id 12 and IsDele False in an existing group that lacks Id 12 is
	''' appended there.
	''' </summary>
	Public Sub AddNodeHandCalculaModel(list As List(Of HandComputation_Single))
		Dim nodeHandCalculaModel As NodeHandCalculaModel
		Dim handComputation_Single As HandComputation_Single
		For Each handCalcuSingle As HandComputation_Single In list
			nodeHandCalculaModel = _nodeHandCalcuList.FirstOrDefault(Function(x) x.CptName = handCalcuSingle.CptName AndAlso x.FloorNumber = handCalcuSingle.FloorNumber AndAlso x.Speciality = handCalcuSingle.Speciality AndAlso x.TypeName = handCalcuSingle.TypeName)
			' A delete that matches no group is skipped, so no empty group is created for it.
			If nodeHandCalculaModel Is Nothing Then
				If handCalcuSingle.IsDele Then
					Continue For
				End If
				nodeHandCalculaModel = New NodeHandCalculaModel()
				_nodeHandCalcuList.Add(nodeHandCalculaModel)
			End If
			' Ids are only looked up inside the matched group, so the same Id in another group is
			' treated as a new item.
			handComputation_Single = nodeHandCalculaModel.SingleCPT.FirstOrDefault(Function(x) x.Id = handCalcuSingle.Id)
			If handComputation_Single IsNot Nothing Then
				If handCalcuSingle.IsDele Then
					nodeHandCalculaModel.SingleCPT.Remove(handComputation_Single)
				Else
					handComputation_Single.Id = handCalcuSingle.Id
					handComputation_Single.ParentId = handCalcuSingle.ParentId
					handComputation_Single.Speciality = handCalcuSingle.Speciality
					handComputation_Single.TypeName = handCalcuSingle.TypeName
					handComputation_Single.CptName = handCalcuSingle.CptName
					handComputation_Single.FloorNumber = handCalcuSingle.FloorNumber
					handComputation_Single.CalcResult = handCalcuSingle.CalcResult
					handComputation_Single.Multiple = handCalcuSingle.Multiple
					handComputation_Single.Formula = handCalcuSingle.Formula
					handComputation_Single.IsCanle = handCalcuSingle.IsCanle
					handComputation_Single.Multiple = handCalcuSingle.Multiple
					handComputation_Single.OrderID = handCalcuSingle.OrderID
					' The property dictionary is rebuilt only when HashID changes. Edits that keep
					' the HashID keep the stored properties even if the incoming dictionary
					' differs.
					If handComputation_Single.HashID <> handCalcuSingle.HashID Then
						handComputation_Single.PropertyDic.Clear()
						For Each keyValue As KeyValuePair(Of String, String) In handCalcuSingle.PropertyDic
							handComputation_Single.PropertyDic.Add(keyValue.Key, keyValue.Value)
						Next
						handComputation_Single.HashID = handCalcuSingle.HashID
					End If
				End If
			Else
				' A delete for an Id the group does not hold has nothing to remove. The group
				' itself stays, even if it was just created for an earlier item in this batch.
				If handCalcuSingle.IsDele Then
					Continue For
				Else
					handComputation_Single = New HandComputation_Single()
					handComputation_Single.Id = handCalcuSingle.Id
					handComputation_Single.ParentId = handCalcuSingle.ParentId
					handComputation_Single.Speciality = handCalcuSingle.Speciality
					handComputation_Single.TypeName = handCalcuSingle.TypeName
					handComputation_Single.CptName = handCalcuSingle.CptName
					handComputation_Single.FloorNumber = handCalcuSingle.FloorNumber
					handComputation_Single.CalcResult = handCalcuSingle.CalcResult
					handComputation_Single.Multiple = handCalcuSingle.Multiple
					handComputation_Single.Formula = handCalcuSingle.Formula
					handComputation_Single.IsCanle = handCalcuSingle.IsCanle
					handComputation_Single.Multiple = handCalcuSingle.Multiple
					handComputation_Single.OrderID = handCalcuSingle.OrderID
					' This compares against the HashID of a new object, so properties are copied
					' only when the incoming HashID differs from that initial value.
					If handComputation_Single.HashID <> handCalcuSingle.HashID Then
						For Each keyValue As KeyValuePair(Of String, String) In handCalcuSingle.PropertyDic
							handComputation_Single.PropertyDic.Add(keyValue.Key, keyValue.Value)
						Next
						handComputation_Single.HashID = handCalcuSingle.HashID
					End If
					nodeHandCalculaModel.AddSingleCPT(handComputation_Single)
				End If
			End If
		Next

	End Sub

	''' <summary>
	''' Removes entries of _cptCalcSingleDic by key, not from the hand-computation groups. Each
	''' ArrayList item goes through CInt, so a non-numeric item throws, and unknown ids are ignored.
	''' </summary>
	Public Sub DeleteNodeHandComputation_Single(idList As ArrayList)
		Dim singleId As Integer
		For Each singleItem In idList
			singleId = CInt(singleItem)
			If _cptCalcSingleDic.ContainsKey(singleId) Then
				_cptCalcSingleDic.Remove(singleId)
			End If
		Next
	End Sub

	Public Sub DeleteAllNodeHandComputation_Single()
		' Keys are collected into a list first, so the removals below do not change a dictionary
		' that is still being enumerated.
		Dim singleList = BillQuotaRulseDic.Values.Where(Function(x) x.IsHandAdd).Select(Function(x) x.PKKey).ToList()
		For Each singleId1 As String In singleList
			RemoveBillQuotaRulesSingle(singleId1)
		Next
	End Sub

	''' <summary>
	''' Groups the keys of _cptCalcSingleDic by their entry's HashID. Example: keys 5 and 9 with
	''' HashID 42 and key 7 with HashID 13 give {42: [5, 9], 13: [7]}, with ids in dictionary
	''' enumeration order.
	''' </summary>
	Public Function CptPropertyHashIDRelationSingleIds() As Dictionary(Of Integer, List(Of Integer))
		Dim singleGroup As New Dictionary(Of Integer, List(Of Integer))
		Dim idList As List(Of Integer)
		For Each singleItem In _cptCalcSingleDic
			If singleGroup.ContainsKey(singleItem.Value.HashID) Then
				idList = singleGroup(singleItem.Value.HashID)
			Else
				idList = New List(Of Integer)
				singleGroup.Add(singleItem.Value.HashID, idList)
			End If
			idList.Add(singleItem.Key)
		Next
		Return singleGroup
	End Function

	''' <summary>
	''' Removes every entry whose ElemId appears in elemIdsList, and an empty list removes nothing.
	''' The keys are gathered into a list before removing, for the same enumeration reason as above.
	''' </summary>
	Public Sub RemoveCptCalcSingle(elemIdsList As List(Of Integer))
		Dim singleIdList = _cptCalcSingleDic.Where(Function(x) elemIdsList.Exists(Function(y) y = x.Value.ElemId)).Select(Function(x) x.Key).ToList()
		For Each elementItem In singleIdList
			If _cptCalcSingleDic.ContainsKey(elementItem) Then
				_cptCalcSingleDic.Remove(elementItem)
			End If
		Next
	End Sub

	''' <summary>
	''' Matches on TypeName and on any floor in floorNumberList. Other disciplines with the same
	''' type name are removed too.
	''' </summary>
	Public Sub RemoveCptCalcSingle(cptType As String, floorNumberList As List(Of Integer))
		Dim singleIdList = _cptCalcSingleDic.Where(Function(x) x.Value.TypeName = cptType AndAlso floorNumberList.Exists(Function(y) y = x.Value.FloorNumber)).Select(Function(x) x.Key).ToList()
		For Each elementItem In singleIdList
			If _cptCalcSingleDic.ContainsKey(elementItem) Then
				_cptCalcSingleDic.Remove(elementItem)
			End If
		Next
	End Sub

	''' <summary>
	''' In-memory only: entries matching the type and floors are dropped by PKKey, and no database
	''' rows are deleted, unlike the overload below.
	''' </summary>
	Public Sub RemoveBillQuotaRulesSingle(cptType As String, floorNumberList As List(Of Integer))
		Dim list As List(Of KeyValuePair(Of String, BillQuotaRules)) = BillQuotaRulseDic.Where(Function(x) x.Value.CtpType = cptType AndAlso floorNumberList.Exists(Function(y) y = x.Value.FloorNumber)).ToList()
		For Each elementItem In list
			If _billQuotaRulseDic.ContainsKey(elementItem.Value.PKKey) Then
				_billQuotaRulseDic.Remove(elementItem.Value.PKKey)
			End If
		Next
	End Sub

	''' <summary>
	''' Narrows matches to a discipline, type and floors, then to a source document. It removes them
	''' from memory and deletes stored calculation results for both row kinds. isHand is used only
	''' by the database delete.
	''' </summary>
	Public Sub RemoveBillQuotaRulesSingle(spec As String, cptType As String, floorNumberList As List(Of Integer), docName As String, isRevitLinkType As Boolean, Optional isHand As Boolean = False, Optional proType As ProjectType = ProjectType.产品)
		Dim list As List(Of KeyValuePair(Of String, BillQuotaRules)) = BillQuotaRulseDic.Where(Function(x) x.Value.ProfessionalTypes = spec AndAlso x.Value.CtpType = cptType AndAlso floorNumberList.Exists(Function(y) y = x.Value.FloorNumber)).ToList()

		If isRevitLinkType Then
			' With the link flag set, every linked-document entry is taken regardless of docName.
			' Without it, only host entries whose RevitDocName equals docName are taken.
			list = list.Where(Function(x) x.Value.IsRevitLineDoc).ToList()
		Else
			list = list.Where(Function(x) x.Value.IsRevitLineDoc = isRevitLinkType AndAlso x.Value.RevitDocName = docName).ToList()

		End If
		For Each elementItem In list
			If _billQuotaRulseDic.ContainsKey(elementItem.Value.PKKey) Then
				_billQuotaRulseDic.Remove(elementItem.Value.PKKey)
			End If
		Next
		' docName and the link flag reach the database delete only for ProjectType.dalletix. For
		' other project types, stored rows of every document that match discipline, type, floors
		' and isHand are deleted, which is wider than the in-memory removal above.
		If proType = ProjectType.dalletix Then
			' True and False match the bill and quota row kinds used in
			' AfreshCalcuRulesParametersData, so both kinds are cleared.
			_projecOperation.DeleteAllProj_AllCalc_Result(True, spec, cptType, floorNumberList, isHand, docName, isRevitLinkType)
			_projecOperation.DeleteAllProj_AllCalc_Result(False, spec, cptType, floorNumberList, isHand, docName, isRevitLinkType)
		Else
			_projecOperation.DeleteAllProj_AllCalc_Result(True, spec, cptType, floorNumberList, isHand)
			_projecOperation.DeleteAllProj_AllCalc_Result(False, spec, cptType, floorNumberList, isHand)
		End If


	End Sub

	''' <summary>
	''' Removing a key that is not present does nothing.
	''' </summary>
	Public Sub RemoveBillQuotaRulesSingle(pkKey As String)
		If _billQuotaRulseDic.ContainsKey(pkKey) Then
			_billQuotaRulseDic.Remove(pkKey)
		End If
	End Sub


End Class
End Namespace
