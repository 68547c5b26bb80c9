' Turns one Revit element, or one hand-entered computation record, into per-floor bill and quota
' quantity results. A component-type string read from the element's properties decides which
' BasicsFamily subclass wraps the element, and ExecCompute runs on that wrapper before any rule is
' applied. For line-based families, bill rules and parameters produce computed items; an item is
' kept only where an output setting matches its item name, component type and specialty, and it is
' then copied with that setting's project name. Quota items go through the same steps and reuse
' bill results when the rule sets allow it, while other families fall back to their default
' formulas. Both result lists are then grouped by PropertyId into one BillQuotaRules per floor.
' The constructors fill the type-to-factory dictionary, so GetFamilyFuncDelegate can be used as
' soon as an instance exists.
Imports AzBaseUtils
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.HelperClass
Imports RaldaZa.Az3D.Base.Model
Imports ProjectXmlAndImge
Imports Autodesk.Revit.DB

''' <summary>
''' Holds the property reader, project document and Revit document that every calculation of one
''' instance shares; the instance is bound to a single document when it is constructed.
''' </summary>
Public Class ComputingComponent

    ''' <summary>
    ''' Passed unchanged into every family constructor called here, so all wrappers built by one
    ''' instance read element properties through the same object.
    ''' </summary>
    Dim _barPropety As AZPropertyOperation.BaseProperty
    ''' <summary>
    ''' Supplies the calculation rules, parameters and output settings in CalcuRulesParametersData,
    ''' and ProjectInfo; CalcElem4_6 and HandCalcElem4_6 take all their rule lookups from it.
    ''' </summary>
    Dim _proDocument As AzData.ProjectDocument3D
    '项目小数点位数
    Private _decimalPlaces As Integer
    '定义计算族函数委托
    Friend Delegate Function FuncDelegate(ByVal elem As Element) As BasicsFamily

    '计算字典集合
    Private _dicFun As Dictionary(Of String, FuncDelegate)
    ''' <summary>
    ''' The document the elements belong to; for a linked model it is the link's own Doc, and
    ''' HandCalcElem4_6 writes its Title into each result.
    ''' </summary>
    Private _doc As Document
    ''' <summary>
    ''' Set only by the RevitLinkDocument constructor; CalcElemRuleParamte reads its DocName,
    ''' IndividualName and IsLinkType into every result, so that method depends on an instance built
    ''' with the link constructor.
    ''' </summary>
    Private relinDoc As RevitLinkDocument

    ''' <summary>
    ''' Constructor for elements of a host document; relinDoc stays Nothing, and CalcElem4_6 writes
    ''' empty document names and False into its results in place of link data.
    ''' </summary>
    Public Sub New(ByVal barPropety As AZPropertyOperation.BaseProperty, ByVal proDoc As AzData.ProjectDocument3D,
                   ByVal doc As Document)
        _barPropety = barPropety
        _proDocument = proDoc
        ' ProjectInfo is read here, so proDoc and its ProjectInfo must be non-null when the object
        ' is constructed.
        _decimalPlaces = _proDocument.ProjectInfo.DecimalPlaces
        _doc = doc
        '初始化计算函数集合
        LaodInitFunc()
    End Sub

    ''' <summary>
    ''' Constructor for elements of a linked model: the link supplies both the Revit document used
    ''' for lookups and the naming data that CalcElemRuleParamte copies into its results.
    ''' </summary>
    Public Sub New(ByVal barPropety As AZPropertyOperation.BaseProperty, ByVal proDoc As AzData.ProjectDocument3D,
                   ByVal rlinDoc As RevitLinkDocument)
        _barPropety = barPropety
        _proDocument = proDoc
        _decimalPlaces = _proDocument.ProjectInfo.DecimalPlaces
        _doc = rlinDoc.Doc
        relinDoc = rlinDoc

        '初始化计算函数集合
        LaodInitFunc()
    End Sub


    ''' <summary>
    ''' 判断构件的专业与系统是否是计算附件4-6的要求
    ''' </summary>
    ''' <param name="cptTypeName"></param>
    ''' <returns></returns>
    Friend Function IsAddPXCptTypeArry(ByVal cptTypeName As String) As Boolean
        ' The list of PG, QJ and DLG type names is rebuilt on every call; a match makes
        ' CalcElem4_6 also load the PX specialties and the PX component type, so rules written for
        ' PX are applied to these components as well.
        Dim arryFamName As New List(Of String)
        arryFamName.Add(AzBaseUtils.CommonUtils.CPTTypeName_PG)
        arryFamName.Add(AzBaseUtils.CommonUtils.CPTTypeName_QJ)
        arryFamName.Add(AzBaseUtils.CommonUtils.CPTTypeName_DLG)
        Return arryFamName.Contains(cptTypeName)
    End Function

    ''' 计算附录4-6
    Friend Function CalcElem4_6(ByVal elem As Element, ByVal IncludeSpecialList As List(Of String),
      Optional isCalecAccessories As Boolean = True) As List(Of BillQuotaRules)

        ' Starts empty and is returned as is on every early exit, so callers always receive a list
        ' and never Nothing.
        Dim objList As New List(Of BillQuotaRules)
        Dim objResults As BillQuotaRules = Nothing

        '委托初始化基础族
        Dim baseFamily As BasicsFamily = GetBasicsFamilyModel_V1(elem, IncludeSpecialList, isCalecAccessories)

        Dim listBillRuleCalced As List(Of SingleRealityModel)
        Dim listOutputQuotaModles As List(Of SingleRealityModel)
        Dim floorIdList As New List(Of Integer)

        '定额专业集合
        Dim spcList As New List(Of String)
        Dim typeList As New List(Of String)

        Dim assemblyBomDictionary As Dictionary(Of String, String) = Nothing
        Dim modelSingle As SingleRealityModel

        ' An element filtered out by specialty, or of a type GetBasicsFamilyModel_V1 does not
        ' handle, comes back as Nothing; an element with no component type is still computed but
        ' gives no results here. Both cases return the empty list.
        If baseFamily Is Nothing Then Return objList
        If String.IsNullOrEmpty(baseFamily.CtpType) Then Return objList

        ' TryCast yields Nothing for any family that does not derive from LineBaseFamily, and that
        ' sends it to the default-formula branch further down.
        Dim lineFamily As LineBaseFamily = TryCast(baseFamily, LineBaseFamily)

        ' Only line-based families other than flanges take the rule-based path; a FlangeComponent,
        ' and every family that is not a LineBaseFamily, uses its default formulas.
        If lineFamily IsNot Nothing AndAlso baseFamily.GetType() IsNot GetType(FlangeComponent) Then
            If baseFamily.GetType() Is GetType(PGLineFamily) Then
                lineFamily = CType(baseFamily, PGLineFamily)
            ElseIf baseFamily.GetType() Is GetType(FGLineFamily) Then
                lineFamily = CType(baseFamily, FGLineFamily)
            ElseIf baseFamily.GetType() Is GetType(QJLineFamily) Then
                lineFamily = CType(baseFamily, QJLineFamily)
            ElseIf baseFamily.GetType() Is GetType(PointComponent) Then
                lineFamily = CType(baseFamily, PointComponent)
            ElseIf baseFamily.GetType() Is GetType(StructuralComponent) Then
                lineFamily = CType(baseFamily, StructuralComponent)
            ElseIf baseFamily.GetType() Is GetType(BodyComponent) Then
                lineFamily = CType(baseFamily, BodyComponent)
            End If

            ' Example: a PG component of specialty S gives spcList PX1, PX2, S, with S added only
            ' if it differs from both, and typeList PX, PG. A QJ or DLG component is treated the
            ' same way. Any other type gives spcList S and typeList holding its own type only.
            If IsAddPXCptTypeArry(baseFamily.CtpType) Then
                spcList.Add(CommonUtils.SpecialtyName_PX1)
                spcList.Add(CommonUtils.SpecialtyName_PX2)
                typeList.Add(CommonUtils.CPTTypeName_PX)
                If Not spcList.Any(Function(x) x = baseFamily.ProfessionalTypes) Then
                    spcList.Add(baseFamily.ProfessionalTypes)
                End If
            Else
                '定额专业集合
                spcList.Add(baseFamily.ProfessionalTypes)
            End If
            '定额类型集合
            typeList.Add(baseFamily.CtpType)

            ' All three bill lists are filtered on the same two keys: the rule's specialty name
            ' must be in spcList and its CptName must be in typeList.
            Dim dataRuleList = _proDocument.CalcuRulesParametersData.BillRulesData.Where(Function(f) spcList.Contains(f.SpecialtyData.Name) AndAlso typeList.Contains(f.CptName)).ToList
            ''计算规则参数表
            Dim paramterRulesList = _proDocument.CalcuRulesParametersData.BillCalculationParametersData.Where(
                Function(f) spcList.Contains(f.SpecialtyData.Name) AndAlso typeList.Contains(f.CptName)).ToList
            ''计算项目设置
            Dim projectRuesList = _proDocument.CalcuRulesParametersData.BillCalculationProjectOutputData.Where(
                Function(f) spcList.Contains(f.SpecialtyData.Name) AndAlso typeList.Contains(f.CptName)).ToList

            ''根据构件类型获取计算规则、参数、项目设置,获取所有以计算数量
            Dim listCalced = lineFamily.AllCalculatedQuantityRulesParameter1(dataRuleList, paramterRulesList)

            ' Bill results are rebuilt here from copies; listCalced itself is left untouched so
            ' the quota step below can reuse its items.
            listBillRuleCalced = New List(Of SingleRealityModel)

            ' For each bill output setting, every computed item whose item name, component type
            ' and specialty all match is copied and given the setting's ProjectName. If several
            ' settings match the same item, the item appears once per setting, each copy under a
            ' different project name.
            For Each outputmodle In projectRuesList
                ''过滤单个模型按计算项目结果数据
                For Each item In listCalced.Where(Function(w)
                                                      Return w.ComputeItemName.ToString() = outputmodle.CalcuItem AndAlso
                                                       w.CtpType = outputmodle.CptName AndAlso
                                                       outputmodle.SpecialtyData.Name = w.ProfessionalTypes
                                                  End Function)

                    modelSingle = item.Coppy()
                    modelSingle.ProjectName = outputmodle.ProjectName
                    listBillRuleCalced.Add(modelSingle)
                Next
            Next

            ''定额计算规则
            Dim dataRuleQuotaList = _proDocument.CalcuRulesParametersData.QuotaRulesData. _
                Where(Function(f) spcList.Contains(f.SpecialtyData.Name) AndAlso typeList.Contains(f.CptName)).ToList
            ''定额参数
            Dim parameterQuotaList = _proDocument.CalcuRulesParametersData.QuotaCalculationParametersData.
                Where(Function(w) spcList.Contains(w.SpecialtyData.Name) AndAlso typeList.Contains(w.CptName)).ToList

            ''定额计算项目设置
            Dim quotaOutList = _proDocument.CalcuRulesParametersData.QuotaCalculationProjectOutputData.
                Where(Function(w) spcList.Contains(w.SpecialtyData.Name) AndAlso typeList.Contains(w.CptName)).ToList

            Dim listOutputModles As List(Of SingleRealityModel)

            ' When neither bill nor quota parameters exist, a quota rule that is also a bill rule
            ' reuses the bill result instead of being computed again. When any parameters exist,
            ' every quota rule is computed with the quota parameters.
            If paramterRulesList.Count = 0 AndAlso parameterQuotaList.Count = 0 Then
                '一致计算规则
                Dim templist = dataRuleQuotaList.Except(dataRuleList).ToList
                ' Except and Intersect compare rules with the default equality of CalcuRulesModel.
                ' Example: quota rules A, B, C and bill rules A, B give templist C; C is computed
                ' on its own, and the first bill result for A and the first for B are then
                ' appended.
                If templist.Count = 0 Then
                    ' Every quota rule is also a bill rule, so the bill results are used as they
                    ' are; the list is shared rather than copied, and the output loop below copies
                    ' each item before changing its ProjectName.
                    listOutputModles = listCalced
                Else '部分同名计算规则公式重新计算
                    ' The rules that are not shared are computed with parameterQuotaList, which is
                    ' always empty on this path.
                    listOutputModles = lineFamily.AllCalculatedQuantityRulesParameter1(templist, parameterQuotaList)
                    ' Only the first bill result that matches each shared rule's item, type and
                    ' specialty is appended, while the bill output loop above may copy several; a
                    ' shared rule with no match adds nothing.
                    For Each rules In dataRuleQuotaList.Intersect(dataRuleList)

                        Dim tempCalced = listCalced.FirstOrDefault(Function(w)
                                                                       Return w.ComputeItemName.ToString() = rules.CalcuItem AndAlso
                                                                        w.CtpType = rules.CptName AndAlso
                                                                        rules.SpecialtyData.Name = w.ProfessionalTypes
                                                                   End Function)
                        If Not tempCalced Is Nothing Then
                            listOutputModles.Add(tempCalced)
                        End If
                    Next
                End If
            Else
                ' With parameters present, each matching quota rule is computed again with the
                ' quota parameters, even one that is identical to a bill rule.
                listOutputModles = lineFamily.AllCalculatedQuantityRulesParameter1(dataRuleQuotaList, parameterQuotaList)
            End If

            listOutputQuotaModles = New List(Of SingleRealityModel)

            ' Quota output settings are matched and copied in the same way as the bill output
            ' settings above, each copy taking the setting's ProjectName.
            For Each outputmodle In quotaOutList
                ''过滤单个模型按计算项目结果数据
                For Each item In listOutputModles.Where(Function(w)
                                                            Return w.ComputeItemName.ToString() = outputmodle.CalcuItem AndAlso
                                                      w.CtpType = outputmodle.CptName AndAlso
                                                      outputmodle.SpecialtyData.Name = w.ProfessionalTypes
                                                        End Function)

                    modelSingle = item.Coppy()
                    modelSingle.ProjectName = outputmodle.ProjectName
                    listOutputQuotaModles.Add(modelSingle)
                Next
            Next
        Else
            ' Flanges and non-line families use their default formulas; the method is called once
            ' for each list, so bill and quota results come from separate calls.
            listBillRuleCalced = baseFamily.DefaultCalcuRulesFormula1()
            listOutputQuotaModles = baseFamily.DefaultCalcuRulesFormula1()
        End If

        ''按楼层
        Dim billFloorIds = listBillRuleCalced.Select(Function(f) f.PropertyId)
        ' billFloorIds is a deferred query that is run again for each Contains test on the next
        ' line. Example: bill PropertyIds 3, 3, 5 and quota PropertyIds 5, 7 give floorIdList 3,
        ' 3, 5, 7, and Distinct below visits 3, 5 and 7.
        floorIdList.AddRange(billFloorIds)
        floorIdList.AddRange(listOutputQuotaModles.Where(Function(f) Not billFloorIds.Contains(f.PropertyId)).Select(Function(f) f.PropertyId))

        ' One BillQuotaRules is built for each distinct PropertyId, in first-seen order, with bill
        ' ids ahead of quota-only ids.
        For Each floor In floorIdList.Distinct
            ''按专业楼层
            Dim listBillRule = listBillRuleCalced.Where(Function(f) f.PropertyId = floor).ToList
            Dim listQuotaRule = listOutputQuotaModles.Where(Function(f) f.PropertyId = floor).ToList
            ' Every id in floorIdList came from one of the two lists, so at least one branch
            ' always finds an item. The property dictionary of the first bill item is preferred,
            ' and the first quota item is used only when the floor has no bill item.
            If Not listBillRule Is Nothing AndAlso listBillRule.Count > 0 Then
                assemblyBomDictionary = listBillRule(0).PropertyDic
            ElseIf Not listQuotaRule Is Nothing AndAlso listQuotaRule.Count > 0 Then
                assemblyBomDictionary = listQuotaRule(0).PropertyDic
            End If

            ' Results from this path carry empty document names and False for the link flag. The
            ' last argument is False here, while HandCalcElem4_6 passes True in that position.
            objResults = New BillQuotaRules(assemblyBomDictionary, floor, baseFamily.CurrElement.Id.IntegerValue, baseFamily.CurrElement.UniqueId, String.Empty, String.Empty, False,
                                listBillRule, listQuotaRule, False)
            objList.Add(objResults)
        Next
        Return objList
    End Function

    ''' <summary>
    ''' 重新计算附录4-6
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="IncludeSpecialList"></param>
    ''' <param name="isCalecAccessories"></param>
    ''' <returns></returns>
    Friend Function CalcElemRuleParamte(ByVal func As FuncDelegate, ByVal elem As Element, ByVal IncludeSpecialList As List(Of String), ByVal qdrList As List(Of CalcuRulesModel), ByVal qdpList As List(Of CalculationParametersModel), ByVal qdOutList As List(Of CalculationProjectOutputModel),
        ByVal derList As List(Of CalcuRulesModel), ByVal depList As List(Of CalculationParametersModel), ByVal deOutList As List(Of CalculationProjectOutputModel), ByVal isCalecAccessories As Boolean) As List(Of BillQuotaRules)

        Dim objList As New List(Of BillQuotaRules)
        Dim objResults As BillQuotaRules = Nothing

        '委托初始化基础族
        Dim baseFamily As BasicsFamily = func.Invoke(elem)

        ' The family comes from the caller's factory delegate, for example one from
        ' GetFamilyFuncDelegate, and is computed here with isCalecAccessories for every type.
        ' GetBasicsFamilyModel_V1, by contrast, forces False for some types and skips the
        ' computation for others.
        baseFamily.ExecCompute(isCalecAccessories, True)

        Dim listBillRuleCalced As List(Of SingleRealityModel)
        Dim listOutputQuotaModles As List(Of SingleRealityModel)
        Dim floorIdList As New List(Of Integer)
        Dim assemblyBomDictionary As Dictionary(Of String, String) = Nothing
        Dim modelSingle As SingleRealityModel

        If baseFamily Is Nothing Then Return objList
        If String.IsNullOrEmpty(baseFamily.CtpType) Then Return objList

        Dim lineFamily As LineBaseFamily = TryCast(baseFamily, LineBaseFamily)

        ' Any LineBaseFamily takes the rule path here, flanges included; no PX expansion is made,
        ' and the rule, parameter and output lists are used exactly as the caller passed them.
        If lineFamily IsNot Nothing Then
            ''根据构件类型获取计算规则、参数、项目设置,获取所有以计算数量
            Dim listCalced = lineFamily.AllCalculatedQuantityRulesParameter1(qdrList, qdpList)

            ' As in CalcElem4_6, results are copied so the items in listCalced stay available for
            ' quota reuse.
            listBillRuleCalced = New List(Of SingleRealityModel)

            ' qdOutList takes the place of the project's bill output settings, and each matching
            ' computed item is copied once per setting under that setting's ProjectName.
            For Each outputmodle In qdOutList
                ''过滤单个模型按计算项目结果数据
                For Each item In listCalced.Where(Function(w)
                                                      Return w.ComputeItemName.ToString() = outputmodle.CalcuItem AndAlso
                                                       w.CtpType = outputmodle.CptName AndAlso
                                                       outputmodle.SpecialtyData.Name = w.ProfessionalTypes
                                                  End Function)

                    modelSingle = item.Coppy()
                    modelSingle.ProjectName = outputmodle.ProjectName
                    listBillRuleCalced.Add(modelSingle)
                Next
            Next

            Dim listOutputModles As List(Of SingleRealityModel)

            ' The reuse rule is the same as in CalcElem4_6, with the qd lists on the bill side and
            ' the de lists on the quota side; with no parameters on either side, rules shared by
            ' derList and qdrList take their bill results.
            If qdpList.Count = 0 AndAlso depList.Count = 0 Then
                '一致计算规则
                Dim templist = derList.Except(qdrList).ToList
                If templist.Count = 0 Then
                    listOutputModles = listCalced
                Else '部分同名计算规则公式重新计算
                    ' Only the quota rules missing from qdrList are computed, using depList, which
                    ' is empty on this path; for each shared rule the first matching bill result
                    ' is appended, and no match adds nothing.
                    listOutputModles = lineFamily.AllCalculatedQuantityRulesParameter1(templist, depList)
                    For Each rules In derList.Intersect(qdrList)

                        Dim tempCalced = listCalced.FirstOrDefault(Function(w)
                                                                       Return w.ComputeItemName.ToString() = rules.CalcuItem AndAlso
                                                                        w.CtpType = rules.CptName AndAlso
                                                                        rules.SpecialtyData.Name = w.ProfessionalTypes
                                                                   End Function)
                        If Not tempCalced Is Nothing Then
                            listOutputModles.Add(tempCalced)
                        End If

                    Next
                End If
            Else
                ' With any parameters present, every rule in derList is computed with depList,
                ' regardless of overlap with qdrList.
                listOutputModles = lineFamily.AllCalculatedQuantityRulesParameter1(derList, depList)
            End If

            listOutputQuotaModles = New List(Of SingleRealityModel)

            ' deOutList filters and renames the quota results exactly as qdOutList did for the
            ' bill results.
            For Each outputmodle In deOutList
                ''过滤单个模型按计算项目结果数据
                For Each item In listOutputModles.Where(Function(w)
                                                            Return w.ComputeItemName.ToString() = outputmodle.CalcuItem AndAlso
                                                      w.CtpType = outputmodle.CptName AndAlso
                                                      outputmodle.SpecialtyData.Name = w.ProfessionalTypes
                                                        End Function)

                    modelSingle = item.Coppy()
                    modelSingle.ProjectName = outputmodle.ProjectName
                    listOutputQuotaModles.Add(modelSingle)
                Next
            Next
        Else
            ' Families that are not LineBaseFamily fall back to their default formulas, called
            ' separately for the bill list and the quota list.
            listBillRuleCalced = baseFamily.DefaultCalcuRulesFormula1()
            listOutputQuotaModles = baseFamily.DefaultCalcuRulesFormula1()
        End If

        ''按楼层
        Dim billFloorIds = listBillRuleCalced.Select(Function(f) f.PropertyId)
        ' Floors are collected, deduplicated and ordered the same way as in CalcElem4_6, bill ids
        ' first.
        floorIdList.AddRange(billFloorIds)
        floorIdList.AddRange(listOutputQuotaModles.Where(Function(f) Not billFloorIds.Contains(f.PropertyId)).Select(Function(f) f.PropertyId))

        '循环每个模型统计一个构件的结果
        For Each floor In floorIdList.Distinct
            ''按专业楼层
            Dim listBillRule = listBillRuleCalced.Where(Function(f) f.PropertyId = floor).ToList
            Dim listQuotaRule = listOutputQuotaModles.Where(Function(f) f.PropertyId = floor).ToList
            ' Each floor id came from one of the two lists, so one of these branches always sets
            ' the dictionary for the current floor.
            If Not listBillRule Is Nothing AndAlso listBillRule.Count > 0 Then
                assemblyBomDictionary = listBillRule(0).PropertyDic
            ElseIf Not listQuotaRule Is Nothing AndAlso listQuotaRule.Count > 0 Then
                assemblyBomDictionary = listQuotaRule(0).PropertyDic
            End If

            ' Document name, individual name and link flag come from relinDoc, which only the
            ' RevitLinkDocument constructor assigns.
            objResults = New BillQuotaRules(assemblyBomDictionary, floor, baseFamily.CurrElement.Id.IntegerValue, baseFamily.CurrElement.UniqueId, relinDoc.DocName, relinDoc.IndividualName, relinDoc.IsLinkType,
                                listBillRule, listQuotaRule, False)
            objList.Add(objResults)
        Next
        Return objList
    End Function

    ''' 计算附录4-6
    Friend Function HandCalcElem4_6(ByVal handModel As Model.HandComputation_Single) As List(Of BillQuotaRules)

        Dim objList As New List(Of BillQuotaRules)
        Dim objResults As BillQuotaRules = Nothing

        '委托初始化基础族
        Dim baseFamily As BasicsFamily = HandBasicsFamilyModel(handModel)

        Dim listBillRuleCalced As List(Of SingleRealityModel)
        Dim listOutputQuotaModles As List(Of SingleRealityModel)
        Dim floorIdList As New List(Of Integer)
        Dim assemblyBomDictionary As Dictionary(Of String, String) = Nothing
        Dim rulesData As SingleRealityModel
        Dim modelSingle As SingleRealityModel

        ' HandBasicsFamilyModel returns Nothing for types it does not handle; a family with an
        ' empty CtpType also ends with no results.
        If baseFamily Is Nothing Then Return objList
        If String.IsNullOrEmpty(baseFamily.CtpType) Then Return objList

        Dim lineFamily As LineBaseFamily = TryCast(baseFamily, LineBaseFamily)

        ' Unlike CalcElem4_6, flanges are not excluded here and no PX specialties or types are
        ' added for PG, QJ or DLG components.
        If lineFamily IsNot Nothing Then
            If baseFamily.GetType() Is GetType(PGLineFamily) Then
                lineFamily = CType(baseFamily, PGLineFamily)
            ElseIf baseFamily.GetType() Is GetType(FGLineFamily) Then
                lineFamily = CType(baseFamily, FGLineFamily)
            ElseIf baseFamily.GetType() Is GetType(QJLineFamily) Then
                lineFamily = CType(baseFamily, QJLineFamily)
            ElseIf baseFamily.GetType() Is GetType(PointComponent) Then
                lineFamily = CType(baseFamily, PointComponent)
            ElseIf baseFamily.GetType() Is GetType(StructuralComponent) Then
                lineFamily = CType(baseFamily, StructuralComponent)
            ElseIf baseFamily.GetType() Is GetType(BodyComponent) Then
                lineFamily = CType(baseFamily, BodyComponent)
            End If

            ''清单计算项目设置
            Dim billOutList = _proDocument.CalcuRulesParametersData.BillCalculationProjectOutputData.
                Where(Function(w) w.SpecialtyData.Name = baseFamily.ProfessionalTypes AndAlso w.CptName = baseFamily.CtpType).ToList

            ''清单计算结果
            Dim listCalced = lineFamily.AllCalculatedQuantityRulesParameter1(_proDocument.CalcuRulesParametersData.BillRulesData, _proDocument.CalcuRulesParametersData.BillCalculationParametersData)

            ' Bill results come from all of the project's bill rules and parameters, unfiltered,
            ' while the output settings used below are filtered on this component's exact
            ' specialty and type.
            listBillRuleCalced = New List(Of SingleRealityModel)

            ' Each output setting takes only the first result with the same item name, so one
            ' setting adds at most one copy. Type and specialty are not compared here, since the
            ' settings were already filtered on them.
            For Each outputModel In billOutList
                ''按计算项目过滤结果数据
                rulesData = listCalced.FirstOrDefault(Function(w) w.ComputeItemName.ToString() = outputModel.CalcuItem)
                If rulesData IsNot Nothing Then
                    modelSingle = rulesData.Coppy()
                    modelSingle.ProjectName = outputModel.ProjectName
                    listBillRuleCalced.Add(modelSingle)
                End If
            Next

            ''定额计算项目设置
            Dim quotaOutList = _proDocument.CalcuRulesParametersData.QuotaCalculationProjectOutputData.
                Where(Function(w) w.SpecialtyData.Name = baseFamily.ProfessionalTypes AndAlso w.CptName = baseFamily.CtpType).ToList

            ''定额计算结果
            Dim listOutputModles = lineFamily.AllCalculatedQuantityRulesParameter1(_proDocument.CalcuRulesParametersData.QuotaRulesData, _proDocument.CalcuRulesParametersData.QuotaCalculationParametersData)

            ' Quota results are always computed from all of the project's quota rules and
            ' parameters; they are never reused from the bill results, unlike in the other two
            ' methods.
            listOutputQuotaModles = New List(Of SingleRealityModel)

            ' The quota output settings follow the same first-match rule by item name, copying
            ' each match under the setting's ProjectName.
            For Each outputModel In quotaOutList
                ''按计算项目过滤结果数据
                rulesData = listOutputModles.FirstOrDefault(Function(w) w.ComputeItemName.ToString() = outputModel.CalcuItem)
                If rulesData IsNot Nothing Then
                    modelSingle = rulesData.Coppy()
                    modelSingle.ProjectName = outputModel.ProjectName
                    listOutputQuotaModles.Add(modelSingle)
                End If
            Next
        Else
            ' Families that are not LineBaseFamily use their default formulas, one call for each
            ' list.
            listBillRuleCalced = baseFamily.DefaultCalcuRulesFormula1()
            listOutputQuotaModles = baseFamily.DefaultCalcuRulesFormula1()
        End If

        ''按楼层
        Dim billFloorIds = listBillRuleCalced.Select(Function(f) f.PropertyId)
        ' Floor ids are gathered the same way as in the element methods: bill ids first, then
        ' quota ids not already present.
        floorIdList.AddRange(billFloorIds)
        floorIdList.AddRange(listOutputQuotaModles.Where(Function(f) Not billFloorIds.Contains(f.PropertyId)).Select(Function(f) f.PropertyId))

        For Each floor In floorIdList.Distinct
            ''按专业楼层
            Dim listBillRule = listBillRuleCalced.Where(Function(f) f.PropertyId = floor).ToList
            Dim listQuotaRule = listOutputQuotaModles.Where(Function(f) f.PropertyId = floor).ToList
            ' The first bill item's property dictionary is preferred; the quota one is used only
            ' when the floor has no bill item.
            If Not listBillRule Is Nothing AndAlso listBillRule.Count > 0 Then
                assemblyBomDictionary = listBillRule(0).PropertyDic
            ElseIf Not listQuotaRule Is Nothing AndAlso listQuotaRule.Count > 0 Then
                assemblyBomDictionary = listQuotaRule(0).PropertyDic
            End If

            ' A hand model may have no Revit element, so UniqueId is read with ?. and can be
            ' Nothing, and the id comes from CurrElementId. The document name is _doc's Title, the
            ' link flag is False and the last argument is True.
            objResults = New BillQuotaRules(assemblyBomDictionary, floor, baseFamily.CurrElementId, baseFamily.CurrElement?.UniqueId, _doc.Title, "", False,
                                  listBillRule, listQuotaRule, True)
            objList.Add(objResults)
        Next

        Return objList
    End Function


    ''' <summary>
    ''' 获取计算函数
    ''' </summary>
    ''' <param name="name">函数名称</param>
    ''' <returns></returns>
    Friend Function GetFamilyFuncDelegate(ByVal name As String) As FuncDelegate
        ' The lookup uses the dictionary's default, case-sensitive string comparer; an unknown
        ' type name returns Nothing, so callers must check the result before passing it to
        ' CalcElemRuleParamte.
        If _dicFun.ContainsKey(name) Then
            Return _dicFun(name)
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' 初始化计算函数集合
    ''' </summary>
    Private Sub LaodInitFunc()
        ' Maps each component-type constant to a factory method of this instance. Dictionary.Add
        ' throws on a repeated key, so these constants must all differ or the constructor fails.
        ' Some types handled by GetBasicsFamilyModel_V1, such as PXGD or SGNYFZXX, have no entry,
        ' so GetFamilyFuncDelegate returns Nothing for them.
        _dicFun = New Dictionary(Of String, FuncDelegate)

        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_JiChu, AddressOf CreateBaseFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_FLG, AddressOf CreateFlangeComponent)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_DIAN, AddressOf CreatePointComponent)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_Line, AddressOf CreateLineBaseFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_Structural, AddressOf CreateStructuralComponent)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_Body, AddressOf CreateBodyComponent)

        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_PXPG, AddressOf CreatePXPGLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_PX, AddressOf CreatePXLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_PG, AddressOf CreatePGLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_QJ, AddressOf CreateQJLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_MX, AddressOf CreateMXLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_FLJDX, AddressOf CreateFLJDXLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_FG, AddressOf CreateFGLineFamily)

        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_GD, AddressOf CreateGDLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_GC, AddressOf CreateGCLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_BL_SXX, AddressOf CreateBLYXXLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_DLG, AddressOf CreateDLGLineFamily)
        _dicFun.Add(AzBaseUtils.CommonUtils.CPTTypeName_FK, AddressOf CreateFKComponent)


    End Sub

#Region "初始化计算工厂方法"
    ''' <summary>
    ''' Each factory passes only the element and _barPropety, with no property dictionary, and none
    ''' of them runs ExecCompute; CalcElemRuleParamte calls it after invoking the delegate.
    ''' </summary>
    Friend Function CreateBaseFamily(ByVal elem As Element) As BasicsFamily
        Return New BasicsFamily(elem, _barPropety)
    End Function
    Friend Function CreateFlangeComponent(ByVal elem As Element) As BasicsFamily
        Return New FlangeComponent(elem, _barPropety)
    End Function
    Friend Function CreatePointComponent(ByVal elem As Element) As BasicsFamily
        Return New PointComponent(elem, _barPropety)
    End Function
    Friend Function CreateLineBaseFamily(ByVal elem As Element) As BasicsFamily
        Return New LineBaseFamily(elem, _barPropety)
    End Function
    Friend Function CreateStructuralComponent(ByVal elem As Element) As BasicsFamily
        Return New StructuralComponent(elem, _barPropety)
    End Function
    Friend Function CreateBodyComponent(ByVal elem As Element) As BasicsFamily
        Return New BodyComponent(elem, _barPropety)
    End Function
    Friend Function CreatePGLineFamily(ByVal elem As Element) As BasicsFamily
        Return New PGLineFamily(elem, _barPropety)
    End Function
    Friend Function CreatePXLineFamily(ByVal elem As Element) As BasicsFamily
        Return New PXLineFamily(elem, _barPropety)
    End Function

    Friend Function CreateMXLineFamily(ByVal elem As Element) As BasicsFamily
        Return New MXLineFamily(elem, _barPropety)
    End Function
    Friend Function CreatePXPGLineFamily(ByVal elem As Element) As BasicsFamily
        Return New PXPGLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateQJLineFamily(ByVal elem As Element) As BasicsFamily
        Return New QJLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateFLJDXLineFamily(ByVal elem As Element) As BasicsFamily
        Return New FLJDXLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateFGLineFamily(ByVal elem As Element) As BasicsFamily
        Return New FGLineFamily(elem, _barPropety)
    End Function

    Friend Function CreateGCLineFamily(ByVal elem As Element) As BasicsFamily
        Return New GCLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateGDLineFamily(ByVal elem As Element) As BasicsFamily
        Return New GDLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateBLYXXLineFamily(ByVal elem As Element) As BasicsFamily
        Return New BLYXXLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateDLGLineFamily(ByVal elem As Element) As BasicsFamily
        Return New DLGLineFamily(elem, _barPropety)
    End Function
    Friend Function CreateFKComponent(ByVal elem As Element) As BasicsFamily
        Return New FKComponent(elem, _barPropety)
    End Function
#End Region


    ''' <summary>
    ''' 获取基础族模型(同名称封头等算4.5.1管道安装1m以内的含量，其他附件含量算在附录3中)
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="IncludeSpecialList"></param>
    ''' <param name="isCalecAccessories"></param>
    ''' <returns></returns>
    Private Function GetBasicsFamilyModel_V1(ByVal elem As Element, ByVal IncludeSpecialList As List(Of String),
        Optional isCalecAccessories As Boolean = True) As BasicsFamily

        ' A plain BasicsFamily is built first only to read specialty, component type and property
        ' dictionary. A typed family then replaces it for most types, receiving that dictionary. A
        ' Nothing IncludeSpecialList means no specialty filter; otherwise a specialty not in the
        ' list returns Nothing.
        Dim basics As BasicsFamily = New BasicsFamily(elem, _barPropety)
        ''过滤包含专业
        If Not IncludeSpecialList Is Nothing AndAlso Not IncludeSpecialList.Contains(basics.ProfessionalTypes) Then Return Nothing

        ''构件类型为空不执行
        If String.IsNullOrEmpty(basics.CtpType) Then
            ' With no component type, the plain family is still computed and returned, and
            ' CalcElem4_6 then stops at its empty-CtpType check with no results.
            basics.ExecCompute(isCalecAccessories, True)
            Return basics
        End If

        Dim dicComponentPro = basics.PropertyDic
        Dim baseFamily As LineBaseFamily = Nothing

        ' Most line types are computed with the caller's isCalecAccessories. DLG, BL_SXX and GC
        ' force it to False. Line, Structural, Body, DIAN and FLG are returned without
        ' ExecCompute.
        Select Case basics.CtpType
            Case CommonUtils.CPTTypeName_SGNYFZXX, CommonUtils.CPTTypeName_SGNYFZXGF
                ' Both of these type names share the generic LineBaseFamily, computed like the
                ' typed line families.
                baseFamily = New LineBaseFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PXPG
                baseFamily = New PXPGLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PX, CommonUtils.CPTTypeName_PXGD
                baseFamily = New PXLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PG
                baseFamily = New PGLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_QJ
                baseFamily = New QJLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_MX
                baseFamily = New MXLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FLJDX
                baseFamily = New FLJDXLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FG
                baseFamily = New FGLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_DLG
                ''地漏工程量默认为个不计算长度
                baseFamily = New DLGLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(False, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_BL_SXX
                baseFamily = New BLYXXLineFamily(elem, _barPropety, dicComponentPro)
                ' BL_SXX is computed with accessories forced off, in the same way as DLG and GC.
                baseFamily.ExecCompute(False, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_GD
                baseFamily = New GDLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_GC
                ''灌顶工程量默认为个不计算长度
                baseFamily = New GCLineFamily(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(False, True)
                Return baseFamily


            ' These five types come back without ExecCompute, so any quantities they give depend
            ' on the calculation methods CalcElem4_6 calls later.
            Case CommonUtils.CPTTypeName_Line
                baseFamily = New LineBaseFamily(elem, _barPropety, dicComponentPro)
                Return baseFamily
            Case CommonUtils.CPTTypeName_Structural
                baseFamily = New StructuralComponent(elem, _barPropety, dicComponentPro)
                Return baseFamily
            Case CommonUtils.CPTTypeName_Body
                baseFamily = New BodyComponent(elem, _barPropety, dicComponentPro)
                Return baseFamily
            Case CommonUtils.CPTTypeName_DIAN
                baseFamily = New PointComponent(elem, _barPropety, dicComponentPro)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FLG
                baseFamily = New FlangeComponent(elem, _barPropety, dicComponentPro)
                Return baseFamily

            Case CommonUtils.CPTTypeName_FK
                baseFamily = New FKComponent(elem, _barPropety, dicComponentPro)
                baseFamily.ExecCompute(isCalecAccessories, True)
                Return baseFamily
            Case Else

                ' Types outside the Case list are accepted only if they appear in this array; they
                ' keep the plain BasicsFamily, computed with isCalecAccessories, which is not a
                ' LineBaseFamily, so CalcElem4_6 gives them default formulas.
                Dim cpTyArr As String() = {CommonUtils.CPTTypeName_DCAZGDBJF, CommonUtils.CPTTypeName_DCAZGLJDX,
                    CommonUtils.CPTTypeName_GGGD, CommonUtils.CPTTypeName_GGZJ, CommonUtils.CPTTypeName_GJFJ,
            CommonUtils.CPTTypeName_Hyb, CommonUtils.CPTTypeName_GBFXGCZ, CommonUtils.CPTTypeName_HFJ,
            CommonUtils.CPTTypeName_WLQJHJ, CommonUtils.CPTTypeName_XFPG, CommonUtils.CPTTypeName_XSQJ,
            CommonUtils.CPTTypeName_qjw, CommonUtils.CPTTypeName_DCHSJ,
            CommonUtils.CPTTypeName_pipe_line_base,
            CommonUtils.CPTTypeName_pipe_joint,
            CommonUtils.CPTTypeName_YS_edit, CommonUtils.CPTTypeName_JGY_edit, CommonUtils.CPTTypeName_HB_edit,
            CommonUtils.CPTTypeName_XHHB_edit, CommonUtils.CPTTypeName_LSHB_edit,
            CommonUtils.CPTTypeName_LYSX_edit, CommonUtils.CPTTypeName_DMLY_edit,
            CommonUtils.CPTTypeName_YS_flat, CommonUtils.CPTTypeName_JGY_flat, CommonUtils.CPTTypeName_HB_flat, CommonUtils.CPTTypeName_DMLY_flat, CommonUtils.CPTTypeName_XHHB_flat, CommonUtils.CPTTypeName_LSHB_flat,
            CommonUtils.CPTTypeName_CBTS_flat, CommonUtils.CPTTypeName_GGTS_flat, CommonUtils.CPTTypeName_JGY_round,
            CommonUtils.CPTTypeName_HB_round, CommonUtils.CPTTypeName_DMLY_round, CommonUtils.CPTTypeName_XHHB_round,
            CommonUtils.CPTTypeName_LSHB_round, CommonUtils.CPTTypeName_CBTS_round, CommonUtils.CPTTypeName_GGTS_round,
            CommonUtils.CPTTypeName_YS, CommonUtils.CPTTypeName_JGY, CommonUtils.CPTTypeName_HB, CommonUtils.CPTTypeName_DMLY, CommonUtils.CPTTypeName_XHHB,
            CommonUtils.CPTTypeName_JSTS, CommonUtils.CPTTypeName_JSJGY, CommonUtils.CPTTypeName_JSHB, CommonUtils.CPTTypeName_JSDMLY,
            CommonUtils.CPTTypeName_JSXHHB, CommonUtils.CPTTypeName_JSJZTS, CommonUtils.CPTTypeName_FPTHYU, CommonUtils.CPTTypeName_FPTHIYF}
                ''风管计算
                If (cpTyArr.Contains(basics.CtpType)) Then
                    basics.ExecCompute(isCalecAccessories, True)
                    Return basics
                Else
                    ' Any other type is rejected with Nothing, which CalcElem4_6 turns into an
                    ' empty result list.
                    Return Nothing
                End If

        End Select
    End Function

    Private Function HandBasicsFamilyModel(ByVal handModel As HandComputation_Single) As BasicsFamily
        ' The family is built from the hand-entered record: its Id, property dictionary and stored
        ' CalcResult take the place of the Revit element, and there is no specialty filter as in
        ' GetBasicsFamilyModel_V1.
        Dim basics As BasicsFamily = New BasicsFamily(handModel.Id, _barPropety, handModel.PropertyDic)

        Dim dicComponentPro = basics.PropertyDic
        Dim baseFamily As LineBaseFamily = Nothing

        ' Computed types use True for accessories except BL_SXX and GC, which force False. Unlike
        ' the element version, DLG and FK are returned here without ExecCompute.
        Select Case basics.CtpType
            Case CommonUtils.CPTTypeName_SGNYFZXX, CommonUtils.CPTTypeName_SGNYFZXGF
                baseFamily = New LineBaseFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PXPG
                baseFamily = New PXPGLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PX, CommonUtils.CPTTypeName_PXGD
                baseFamily = New PXLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_PG
                baseFamily = New PGLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_QJ
                baseFamily = New QJLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_MX
                baseFamily = New MXLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FLJDX
                baseFamily = New FLJDXLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FG
                baseFamily = New FGLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_BL_SXX
                baseFamily = New BLYXXLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(False, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_GD
                baseFamily = New GDLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(True, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_GC
                ''灌顶工程量默认为个不计算长度
                baseFamily = New GCLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                baseFamily.ExecCompute(False, True)
                Return baseFamily

            Case CommonUtils.CPTTypeName_Line
                baseFamily = New LineBaseFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily
            Case CommonUtils.CPTTypeName_Structural
                baseFamily = New StructuralComponent(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily
            Case CommonUtils.CPTTypeName_Body
                baseFamily = New BodyComponent(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily
            Case CommonUtils.CPTTypeName_DIAN
                baseFamily = New PointComponent(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily
            Case CommonUtils.CPTTypeName_FLG
                baseFamily = New FlangeComponent(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily

            Case CommonUtils.CPTTypeName_DLG
                ''地漏工程量默认为个不计算长度
                baseFamily = New DLGLineFamily(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                ' Here the DLG family is returned without ExecCompute, whereas
                ' GetBasicsFamilyModel_V1 computes it with accessories off.
                Return baseFamily

            Case CommonUtils.CPTTypeName_FK
                ' Also returned without ExecCompute here, while GetBasicsFamilyModel_V1 computes
                ' it with the caller's flag.
                baseFamily = New FKComponent(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Return baseFamily
            Case Else
                ' Listed types return an IncorporeityArtifacts built from the hand record, without
                ' ExecCompute, in place of the computed plain BasicsFamily that elements of these
                ' types receive.
                Dim cpTyArr As String() = {CommonUtils.CPTTypeName_DIAN, CommonUtils.CPTTypeName_DCAZGDBJF, CommonUtils.CPTTypeName_DCAZGLJDX,
                    CommonUtils.CPTTypeName_GGGD, CommonUtils.CPTTypeName_GGZJ, CommonUtils.CPTTypeName_GJFJ,
            CommonUtils.CPTTypeName_Hyb, CommonUtils.CPTTypeName_GBFXGCZ, CommonUtils.CPTTypeName_HFJ,
            CommonUtils.CPTTypeName_WLQJHJ, CommonUtils.CPTTypeName_XFPG, CommonUtils.CPTTypeName_XSQJ,
            CommonUtils.CPTTypeName_qjw, CommonUtils.CPTTypeName_DCHSJ,
            CommonUtils.CPTTypeName_pipe_line_base,
            CommonUtils.CPTTypeName_pipe_joint,
            CommonUtils.CPTTypeName_YS_edit, CommonUtils.CPTTypeName_JGY_edit, CommonUtils.CPTTypeName_HB_edit,
            CommonUtils.CPTTypeName_XHHB_edit, CommonUtils.CPTTypeName_LSHB_edit,
            CommonUtils.CPTTypeName_LYSX_edit, CommonUtils.CPTTypeName_DMLY_edit,
            CommonUtils.CPTTypeName_YS_flat, CommonUtils.CPTTypeName_JGY_flat, CommonUtils.CPTTypeName_HB_flat, CommonUtils.CPTTypeName_DMLY_flat, CommonUtils.CPTTypeName_XHHB_flat, CommonUtils.CPTTypeName_LSHB_flat,
            CommonUtils.CPTTypeName_CBTS_flat, CommonUtils.CPTTypeName_GGTS_flat, CommonUtils.CPTTypeName_JGY_round,
            CommonUtils.CPTTypeName_HB_round, CommonUtils.CPTTypeName_DMLY_round, CommonUtils.CPTTypeName_XHHB_round,
            CommonUtils.CPTTypeName_LSHB_round, CommonUtils.CPTTypeName_CBTS_round, CommonUtils.CPTTypeName_GGTS_round,
            CommonUtils.CPTTypeName_YS, CommonUtils.CPTTypeName_JGY, CommonUtils.CPTTypeName_HB, CommonUtils.CPTTypeName_DMLY, CommonUtils.CPTTypeName_XHHB,
            CommonUtils.CPTTypeName_JSTS, CommonUtils.CPTTypeName_JSJGY, CommonUtils.CPTTypeName_JSHB, CommonUtils.CPTTypeName_JSDMLY,
            CommonUtils.CPTTypeName_JSXHHB, CommonUtils.CPTTypeName_JSJZTS, CommonUtils.CPTTypeName_FPTHYU, CommonUtils.CPTTypeName_FPTHIYF}
                ''风管计算
                If (cpTyArr.Contains(basics.CtpType)) Then
                    Return New IncorporeityArtifacts(handModel.Id, _barPropety, dicComponentPro, handModel.CalcResult)
                Else
                    ' Unlisted types return Nothing, which HandCalcElem4_6 turns into an empty
                    ' result list.
                    Return Nothing
                End If
        End Select
    End Function

End Class
