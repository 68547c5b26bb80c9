' Loads a 3D project document from XML into in-memory state and writes calculation rules,
' component properties and calculation results to the project database. ReadFromXml fills the
' project info, component calculation records, hand calculations, rule parameters and clear-height
' settings. It then calls SaveCompuationRulesByDataBase and, the first time only, seeds the
' user-defined report count items. The other methods keep the in-memory dictionaries for
' calculation records and bill/quota rules in step, and batch-insert property and result rows
' through _projecOperation. Result rows get consecutive Ids that start at the table's next Id.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.Xml
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.Enums
Imports RaldaZa.AzBase3D.Model
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzCommon3D.AzOpenXml
Imports RaldaZa.N3D
Imports RaldaZa.NetExtension.Interface
Imports NPOI.SS.UserModel
Imports NPOI.OpenXmlFormats.Wordprocessing
Imports RaldaZa.Az3D.Base.Model

Namespace AzData
    Partial Public Class ProjectDocument3D
        Inherits ProjectDocument

        ''' <summary>
        ''' Returns False to reject the document and True once every section has been read and the
        ''' database seeded; with no project database the base class reads the XML instead.
        ''' </summary>
        Protected Overrides Function ReadFromXml(xmlDoc As XmlDocument) As Boolean
            If _projectDb Is Nothing Then
                Return MyBase.ReadFromXml(xmlDoc)
            End If
            ' A missing /ProjectData root makes xmlEleRoot Nothing, and GetAttribute then throws;
            ' it is not reported as False.
            Dim xmlEleRoot = CType(xmlDoc.SelectSingleNode("/ProjectData"), XmlElement)
            Dim version3D As Double = 0
            Double.TryParse(xmlEleRoot.GetAttribute("Version3D"), version3D)
            ' Only versions that round to at most 1.0 are accepted. For example, 0.9 and 1.04
            ' (rounds to 1.0) pass, while 1.2 is rejected; an absent or unparsable attribute
            ' leaves 0 and is rejected too.
            If version3D = 0 OrElse Math.Round(version3D, 1) > 1 Then
                Return False
            End If

            ' The system managers are copied from the base class's properties into this class's
            ' fields before any section is read.
            _elecSystemManager = ElectricSystemManger
            _plumSystemManager = MyBase.PlumSystemManager
            _hvacSystemManager = MyBase.HvacSystemManager

            ' When the info element is absent, an existing _projectInfo keeps all its values and a
            ' new one keeps its defaults.
            Dim xmlEleProject3DInfos As XmlElement = CType(xmlDoc.SelectSingleNode("/ProjectData/Ppeject3DInfo"), XmlElement)
            If _projectInfo Is Nothing Then
                _projectInfo = New Project3DInfo()
            End If
            If xmlEleProject3DInfos IsNot Nothing Then
                _projectInfo.Address = xmlEleProject3DInfos.GetAttribute("Address")
                ' BillName, QuotaName, Province, Width, Level and TuyereCalculation are only
                ' overwritten when the attribute is non-empty, so earlier or default values
                ' survive. The unguarded attributes are set to an empty string when missing.
                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("BillName")) Then
                    _projectInfo.BillName = xmlEleProject3DInfos.GetAttribute("BillName")
                End If
                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("QuotaName")) Then
                    _projectInfo.QuotaName = xmlEleProject3DInfos.GetAttribute("QuotaName")
                End If
                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("Province")) Then
                    _projectInfo.Province = xmlEleProject3DInfos.GetAttribute("Province")
                End If
                _projectInfo.CompileDate = xmlEleProject3DInfos.GetAttribute("CompileDate")
                _projectInfo.ConstructionOrganization = xmlEleProject3DInfos.GetAttribute("ConstructionOrganization")
                _projectInfo.ConstructionUnit = xmlEleProject3DInfos.GetAttribute("ConstructionUnit")
                _projectInfo.CoveredArea = xmlEleProject3DInfos.GetAttribute("CoveredArea")
                ' A missing or non-numeric DecimalPlaces makes TryParse write 0 into
                ' DecimalPlaces.
                Int32.TryParse(xmlEleProject3DInfos.GetAttribute("DecimalPlaces"), _projectInfo.DecimalPlaces)
                _projectInfo.DesignOrganization = xmlEleProject3DInfos.GetAttribute("DesignOrganization")
                _projectInfo.Name = xmlEleProject3DInfos.GetAttribute("Name")
                _projectInfo.CertificateNumber = xmlEleProject3DInfos.GetAttribute("CertificateNumber")
                _projectInfo.OrganizationUnit = xmlEleProject3DInfos.GetAttribute("OrganizationUnit")
                _projectInfo.OrganizePersonnel = xmlEleProject3DInfos.GetAttribute("OrganizePersonnel")
                _projectInfo.ProjectCategory = xmlEleProject3DInfos.GetAttribute("ProjectCategory")
                ' CByte raises an exception when VentilAccept is empty, non-numeric or outside 0
                ' to 255, which aborts the whole read.
                _projectInfo.VentilAccept = CByte(xmlEleProject3DInfos.GetAttribute("VentilAccept"))
                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("Width")) Then
                    _projectInfo.Width = xmlEleProject3DInfos.GetAttribute("Width")
                End If

                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("Level")) Then
                    _projectInfo.Level = xmlEleProject3DInfos.GetAttribute("Level")
                End If
                If Not String.IsNullOrEmpty(xmlEleProject3DInfos.GetAttribute("TuyereCalculation")) Then
                    _projectInfo.TuyereCalculation = xmlEleProject3DInfos.GetAttribute("TuyereCalculation")
                End If
            End If
            ' Records are added to any dictionary that already exists, not to a fresh one.
            Dim xmlEleCptCalcSingles = CType(xmlDoc.SelectSingleNode("/ProjectData/CptCalcSingles"), XmlElement)
            If xmlEleCptCalcSingles IsNot Nothing Then
                If _cptCalcSingleDic Is Nothing Then
                    _cptCalcSingleDic = New Dictionary(Of Integer, Cpt_CalcSingle)()
                End If
                For Each xmlEleCpt_CalcSingle As XmlElement In xmlEleCptCalcSingles.ChildNodes
                    Dim CalcSingleModel = New Cpt_CalcSingle()

                    CalcSingleModel.CalcResult = xmlEleCpt_CalcSingle.GetAttribute("CalcResult")
                    CalcSingleModel.CptName = xmlEleCpt_CalcSingle.GetAttribute("CptName")
                    CalcSingleModel.FloorNumber = xmlEleCpt_CalcSingle.GetAttribute("FloorNumber")
                    CalcSingleModel.Formula = xmlEleCpt_CalcSingle.GetAttribute("Formula")
                    CalcSingleModel.HashID = xmlEleCpt_CalcSingle.GetAttribute("HashID")
                    CalcSingleModel.Id = xmlEleCpt_CalcSingle.GetAttribute("Id")
                    CalcSingleModel.IsCanle = xmlEleCpt_CalcSingle.GetAttribute("IsCanle")
                    CalcSingleModel.IsHandAdd = xmlEleCpt_CalcSingle.GetAttribute("IsHandAdd")
                    CalcSingleModel.Multiple = xmlEleCpt_CalcSingle.GetAttribute("Multiple")
                    CalcSingleModel.OrderID = xmlEleCpt_CalcSingle.GetAttribute("OrderID")
                    CalcSingleModel.ParentId = xmlEleCpt_CalcSingle.GetAttribute("ParentId")
                    CalcSingleModel.Speciality = xmlEleCpt_CalcSingle.GetAttribute("Speciality")
                    CalcSingleModel.TypeName = xmlEleCpt_CalcSingle.GetAttribute("TypeName")
                    ' Dictionary.Add throws on a duplicate Id, both across XML children and
                    ' against entries already held from earlier.
                    _cptCalcSingleDic.Add(CalcSingleModel.Id, CalcSingleModel)

                Next
            End If
            ' The property dictionary is loaded from the database only when it is absent or empty.
            ' The hand-calculation loop below needs it to attach properties by HashID.
            If _cptPropertyDic Is Nothing OrElse _cptPropertyDic.Count = 0 Then
                _cptPropertyDic = _projecOperation.GetProj_PropertyStrDictionary()
            End If

            If _nodeHandCalcuList Is Nothing Then
                _nodeHandCalcuList = New List(Of NodeHandCalculaModel)()
            End If
            Dim xmlEleNodeHandCalcula = CType(xmlDoc.SelectSingleNode("/ProjectData/NodeHandCalcula"), XmlElement)
            If xmlEleNodeHandCalcula IsNot Nothing Then
                For Each xmlEle As XmlElement In xmlEleNodeHandCalcula.ChildNodes
                    ' Children with any other element name are ignored.
                    If xmlEle.Name <> "HandCalculaSinglenfoItem" Then
                        Continue For
                    End If
                    Dim pID As String = xmlEle.GetAttribute("ID")
                    Dim pSpeci As String = xmlEle.GetAttribute("Speciality")
                    Dim pTypename As String = xmlEle.GetAttribute("TypeName")
                    ' Hand calculations are grouped into one model per ID, Speciality and TypeName
                    ' combination, and an existing model is reused when one matches.
                    Dim _SingleCptModel As NodeHandCalculaModel = _nodeHandCalcuList.FirstOrDefault(
                        Function(x As NodeHandCalculaModel)
                            Return x.ID = pID AndAlso x.Speciality = pSpeci AndAlso x.TypeName = pTypename
                        End Function)
                    ' The new model is appended to the list before the HashID check below. An
                    ' entry whose HashID has no properties therefore still leaves an empty model
                    ' in the list.
                    If _SingleCptModel Is Nothing Then
                        _SingleCptModel = New NodeHandCalculaModel()
                        _nodeHandCalcuList.Add(_SingleCptModel)
                    End If
                    ' A single with the same ID, Speciality and TypeName already in the model is
                    ' skipped, so reading the same XML twice adds nothing new.
                    If _SingleCptModel.SingleCPT.Any(
                        Function(x As HandComputation_Single)
                            Return x.Id = pID AndAlso x.Speciality = pSpeci AndAlso x.TypeName = pTypename
                        End Function) Then
                        Continue For
                    End If
                    Dim _handComputation_Single = New HandComputation_Single()
                    _handComputation_Single.Id = pID
                    _handComputation_Single.ParentId = xmlEle.GetAttribute("ParentId")
                    _handComputation_Single.Speciality = pSpeci
                    _handComputation_Single.TypeName = pTypename
                    _handComputation_Single.CptName = xmlEle.GetAttribute("CptName")
                    _handComputation_Single.HashID = xmlEle.GetAttribute("HashID")
                    _handComputation_Single.Formula = xmlEle.GetAttribute("Formula")
                    _handComputation_Single.Multiple = xmlEle.GetAttribute("Multiple")
                    _handComputation_Single.CalcResult = xmlEle.GetAttribute("CalcResult")
                    _handComputation_Single.FloorNumber = xmlEle.GetAttribute("FloorNumber")
                    _handComputation_Single.IsCanle = xmlEle.GetAttribute("IsCanle")
                    _handComputation_Single.OrderID = xmlEle.GetAttribute("OrderID")
                    ' Only singles whose HashID has stored properties are kept. Each one gets its
                    ' own copy of those key/value pairs before it is added to the model.
                    If CptPropertyDic.ContainsKey(_handComputation_Single.HashID) Then
                        For Each property_ As KeyValuePair(Of String, String) In CptPropertyDic(_handComputation_Single.HashID)
                            _handComputation_Single.PropertyDic.Add(property_.Key, property_.Value)
                        Next
                        _SingleCptModel.AddSingleCPT(_handComputation_Single)
                    End If
                Next
            End If

            ' The working parameters and the definition parameters are read as two separate
            ' objects from the same section, so editing one does not alter the other.
            _calcuRulesParametersData = ReadXmlToCompuationRulseParamete(xmlDoc, "自定义")
            _definitionCalcuRulesParametersData = ReadXmlToCompuationRulseParamete(xmlDoc, "自定义")
            ' The Then branch is empty, so only the Else acts. If any bill output, rule or
            ' parameter collection is missing or empty, both sets are rebuilt from the BillName
            ' and QuotaName read above.
            If _calcuRulesParametersData.BillCalculationProjectOutputData IsNot Nothing AndAlso
                                                             _calcuRulesParametersData.BillCalculationProjectOutputData.Count <> 0 AndAlso
                                                 _calcuRulesParametersData.BillRulesData IsNot Nothing AndAlso
                                                 _calcuRulesParametersData.BillCalculationParametersData IsNot Nothing AndAlso
                                                 _calcuRulesParametersData.BillRulesData.Count <> 0 AndAlso
                                                _calcuRulesParametersData.BillCalculationParametersData.Count <> 0 Then
            Else
                _calcuRulesParametersData = Me.InitialCalcuRulesParametersData(Me.ProjectInfo.BillName, Me.ProjectInfo.QuotaName)
                _definitionCalcuRulesParametersData = Me.InitialCalcuRulesParametersData(Me.ProjectInfo.BillName, Me.ProjectInfo.QuotaName)
            End If

            Dim xmlElePropertyNamexmlDoc = CType(xmlDoc.SelectSingleNode("ProjectData/PropertyNameSetting"), XmlElement)
            If xmlElePropertyNamexmlDoc IsNot Nothing Then
                ' The whole setting is replaced when the element exists, and a duplicate
                ' ComponentType makes Add throw.
                PropertyNameSetting = New Dictionary(Of String, String)()
                For Each xmlpropertyNameEle As XmlElement In xmlElePropertyNamexmlDoc.ChildNodes
                    Dim key_ As String = xmlpropertyNameEle.GetAttribute("ComponentType")
                    Dim value_ As String = xmlpropertyNameEle.GetAttribute("Format")
                    PropertyNameSetting.Add(key_, value_)
                Next
            End If
            '' 构件的净高设置值
            Dim xmleleClearheight = CType(xmlDoc.SelectSingleNode("ProjectData/ClearHightRoomSetting"), XmlElement)
            If xmleleClearheight IsNot Nothing Then
                ' CDbl parses ClearHight using the current culture; an empty or non-numeric value
                ' throws, and a duplicate RegionName makes Add throw.
                ClearHightData.ClearHightRoomSetting = New Dictionary(Of String, Double)()
                For Each xmlClharEle As XmlElement In xmleleClearheight.ChildNodes
                    Dim key_ As String = xmlClharEle.GetAttribute("RegionName")
                    Dim value_ As String = xmlClharEle.GetAttribute("ClearHight")
                    ClearHightData.ClearHightRoomSetting.Add(key_, CDbl(value_))
                Next
            End If
            Dim xmleleRegionclearheight = CType(xmlDoc.SelectSingleNode("ProjectData/ClearHightRegionSetting"), XmlElement)
            If xmleleRegionclearheight IsNot Nothing Then
                ClearHightData.ClearHeightRegionSetting = New Dictionary(Of String, Double)()
                For Each xmlClharEle As XmlElement In xmleleRegionclearheight.ChildNodes
                    Dim key_ As String = xmlClharEle.GetAttribute("RegionName")
                    Dim value_ As String = xmlClharEle.GetAttribute("ClearHight")
                    ClearHightData.ClearHeightRegionSetting.Add(key_, CDbl(value_))
                Next
            End If
            ' When the XML has no type list, a fixed default set of component type names is used,
            ' so the set is never left Nothing after this point.
            Dim xmleleClearHightTypeSetting = CType(xmlDoc.SelectSingleNode("ProjectData/ClearHightType"), XmlElement)
            If xmleleClearHightTypeSetting IsNot Nothing Then
                ClearHightData.ClearHightTypeSetting = New HashSet(Of String)()
                For Each xmlClharEle As XmlElement In xmleleClearHightTypeSetting.ChildNodes
                    Dim key_ As String = xmlClharEle.GetAttribute("ComponentType")
                    ClearHightData.ClearHightTypeSetting.Add(key_)
                Next
            Else
                ClearHightData.ClearHightTypeSetting = New HashSet(Of String)()
                Dim _arr = New String() {"结构框架", "楼板", "天花板", "管道", "管道附件", "管件", "管道隔热层", "软管",
                    "喷头", "电缆桥架", "电缆桥架配件", "线管", "线管配件", "风管", "风管内衬", "风管管件", "风管附件",
                    "风管隔热层", "风道末端", "软风管", "机械设备"}
                For Each s As String In _arr
                    ClearHightData.ClearHightTypeSetting.Add(s)
                Next
            End If
            ' Keyword rules are kept as an ordered list of pairs, so duplicate keys and the file's
            ' order are both preserved.
            Dim xmleleClearHightRoomKeyWordSetting = CType(xmlDoc.SelectSingleNode("ProjectData/ClearHightRegionKeyWordSetting"), XmlElement)
            If xmleleClearHightRoomKeyWordSetting IsNot Nothing Then
                ClearHightData.lisRegionKeyWordRule = New List(Of KeyValuePair(Of String, String))
                For Each _singleXml As XmlElement In xmleleClearHightRoomKeyWordSetting.ChildNodes
                    Dim key_ As String = _singleXml.GetAttribute("Key")
                    Dim value_ As String = _singleXml.GetAttribute("Value")
                    ClearHightData.lisRegionKeyWordRule.Add(New KeyValuePair(Of String, String)(key_, value_))
                Next

            End If
            Dim xmleleClearRoomHightKeyWordSetting = CType(xmlDoc.SelectSingleNode("ProjectData/ClearHightRoomKeyWordSetting"), XmlElement)
            If xmleleClearRoomHightKeyWordSetting IsNot Nothing Then
                ClearHightData.lisRoomKeyWordRule = New List(Of KeyValuePair(Of String, String))
                For Each _singleXml As XmlElement In xmleleClearRoomHightKeyWordSetting.ChildNodes
                    Dim key_ As String = _singleXml.GetAttribute("Key")
                    Dim value_ As String = _singleXml.GetAttribute("Value")
                    ClearHightData.lisRoomKeyWordRule.Add(New KeyValuePair(Of String, String)(key_, value_))
                Next
            End If

            '' 根据计算规则初始化数据库
            SaveCompuationRulesByDataBase()
            ' Report count items are seeded only when the table has none. maxnumber numbers every
            ' row globally, while itemnumber restarts at 1 whenever the specialty or component
            ' name changes from the previous rule. Rules A/x, A/x, A/y give maxnumber 1, 2, 3 and
            ' itemnumber 1, 2, 1; a group that appears again later restarts at 1.
            If Not _projecOperation.IsData_sys_userdefine_report_countitem() Then
                Dim maxnumber As Integer = 1
                Dim itemnumber As Integer = 1
                Dim currentspecitem As String = String.Empty
                Dim currentcptname As String = String.Empty
                For Each _billQdRules As CalcuRulesModel In _calcuRulesParametersData.BillRulesData
                    If currentspecitem <> _billQdRules.SpecialtyData.Name OrElse currentcptname <> _billQdRules.CptName Then
                        itemnumber = 1
                    End If
                    currentspecitem = _billQdRules.SpecialtyData.Name
                    currentcptname = _billQdRules.CptName
                    ' Both count-item tables receive identical rows with the same numbering.
                    _projecOperation.Addins_userdefine_report_countitem(maxnumber, currentspecitem, currentcptname, _billQdRules.CalcuItem.ToString(), 1, itemnumber)
                    _projecOperation.Addsys_userdefine_report_countitem(maxnumber, currentspecitem, currentcptname, _billQdRules.CalcuItem.ToString(), 1, itemnumber)
                    maxnumber += 1
                    itemnumber += 1
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' The name is trimmed before the duplicate check, so " B1 " clashes with an existing "B1"
        ''' and raises an exception. An Id of 0, or one already in use, is replaced by the next free
        ''' Id.
        ''' </summary>
        Public Overrides Function AddSingleProject(singleProjectName As String, Optional singleProjId As UInt16 = 0) As SingleProject
            singleProjectName = singleProjectName.Trim()
            If IsSingleProjectExist(singleProjectName) Then
                Throw New Exception("新建单项工程失败， 已存在名为""" & singleProjectName & """的单项工程。")
            End If
            If singleProjId = 0 OrElse IsSingleProjectExist(singleProjId) Then
                singleProjId = GetNextSingleProjectId()
            End If
            Dim singleProj As New SingleProject3D(singleProjId, Me) With {.Name = singleProjectName}
            Call AddSingleProject(singleProj)
            Return singleProj
        End Function
        ''' <summary>
        ''' Ensures _projectInfo exists and returns False in every case.
        ''' </summary>
        Public Function InitGlobalCalcParameter3D(xmlProjConfigDoc As XmlDocument, ventialteAcceptCode As VentilationAccept) As Boolean
            If _projectInfo Is Nothing Then
                _projectInfo = New Project3DInfo()
            End If
            Return False
        End Function

        ''' <summary>
        ''' An existing entry is updated field by field on the stored instance, so references to it
        ''' held elsewhere see the change. A new Id stores a fresh copy, never the caller's object.
        ''' _cptCalcSingleDic must already exist.
        ''' </summary>
        Public Sub AddOrUpdateCptCalcSingle(cptCalc As Cpt_CalcSingle)
            If _cptCalcSingleDic.ContainsKey(cptCalc.Id) Then
                Dim CalcSingleModel = _cptCalcSingleDic(cptCalc.Id)
                CalcSingleModel.CalcResult = cptCalc.CalcResult
                CalcSingleModel.CptName = cptCalc.CptName
                CalcSingleModel.FloorNumber = cptCalc.FloorNumber
                CalcSingleModel.Formula = cptCalc.Formula
                CalcSingleModel.HashID = cptCalc.HashID
                CalcSingleModel.Id = cptCalc.Id
                CalcSingleModel.IsCanle = cptCalc.IsCanle
                CalcSingleModel.IsHandAdd = cptCalc.IsHandAdd
                CalcSingleModel.Multiple = cptCalc.Multiple
                CalcSingleModel.OrderID = cptCalc.OrderID
                CalcSingleModel.ParentId = cptCalc.ParentId
                CalcSingleModel.Speciality = cptCalc.Speciality
                CalcSingleModel.TypeName = cptCalc.TypeName
            Else
                Dim CalcSingleModel = New Cpt_CalcSingle()
                CalcSingleModel.CalcResult = cptCalc.CalcResult
                CalcSingleModel.CptName = cptCalc.CptName
                CalcSingleModel.FloorNumber = cptCalc.FloorNumber
                CalcSingleModel.Formula = cptCalc.Formula
                CalcSingleModel.HashID = cptCalc.HashID
                CalcSingleModel.Id = cptCalc.Id
                CalcSingleModel.IsCanle = cptCalc.IsCanle
                CalcSingleModel.IsHandAdd = cptCalc.IsHandAdd
                CalcSingleModel.Multiple = cptCalc.Multiple
                CalcSingleModel.OrderID = cptCalc.OrderID
                CalcSingleModel.ParentId = cptCalc.ParentId
                CalcSingleModel.Speciality = cptCalc.Speciality
                CalcSingleModel.TypeName = cptCalc.TypeName
                _cptCalcSingleDic.Add(CalcSingleModel.Id, CalcSingleModel)
            End If
        End Sub

        ''' <summary>
        ''' The rules are read from the database at most once. Later calls do nothing until
        ''' isLoadBillQuotaRules is reset, even if the database has changed.
        ''' </summary>
        Public Sub LoadBillQuotaRules()
            If Not isLoadBillQuotaRules Then
                _billQuotaRulseDic = ReadDBToSingleBillQuotaRules()
                isLoadBillQuotaRules = True
            End If

        End Sub

        ''' <summary>
        ''' The stored rule is replaced only when Equals reports a difference, and an unknown PKKey
        ''' is added.
        ''' </summary>
        Public Sub AddOrUpdateBillQuotaRules(m As BillQuotaRules)
            If _billQuotaRulseDic.ContainsKey(m.PKKey) Then
                Dim quotaRules = _billQuotaRulseDic(m.PKKey)
                If Not quotaRules.Equals(m) Then
                    _billQuotaRulseDic(m.PKKey) = m
                End If
            Else
                _billQuotaRulseDic.Add(m.PKKey, m)
            End If
        End Sub

        ''' <summary>
        ''' Both output tables are emptied first, so the database afterwards holds exactly the
        ''' current in-memory bill and quota outputs. An empty collection leaves its table empty.
        ''' </summary>
        Public Sub SaveCompuationRulesByDataBase()
            Dim updatelist As New List(Of Proj_CalculationProjectOutput)()
            _projecOperation.DeleteAllProj_CalculationProjectOutput(True, "")
            _projecOperation.DeleteAllProj_CalculationProjectOutput(False, "")
            Dim proj As Proj_CalculationProjectOutput
            '' 保存工程信息
            Dim billName As String = ProjectInfo.BillName
            Dim quotaProvinceName As String = ProjectInfo.QuotaName
            ' If either name is missing, both are replaced by the fixed fallback pair, even when
            ' the other name was present.
            If String.IsNullOrEmpty(billName) OrElse String.IsNullOrEmpty(quotaProvinceName) Then
                billName = "全国(2013)"
                quotaProvinceName = "福建(2012)"
            End If
            If CalcuRulesParametersData.BillCalculationProjectOutputData.Count > 0 Then '' 修改
                ' The province name and year are derived once from the bill name and stamped on
                ' every bill output row.
                Dim tuplebillprovinceinfo = GetProvinceNameAndYear(billName)
                For Each projinfo As CalculationProjectOutputModel In CalcuRulesParametersData.BillCalculationProjectOutputData
                    proj = projinfo.ToProj_CalculationProjectOutput()
                    proj.ProvinceName = tuplebillprovinceinfo.Item1
                    proj.Year = tuplebillprovinceinfo.Item2
                    updatelist.Add(proj)

                Next
                _projecOperation.AddProj_CalculationProjectOutput(True, updatelist)
            End If
            If CalcuRulesParametersData.QuotaCalculationProjectOutputData.Count > 0 Then '' 修改 定额
                ' The list built for bill rows is reused here, so it is cleared before the quota
                ' rows are added.
                updatelist.Clear()
                Dim tupleQuotaprovinceinfo = GetProvinceNameAndYear(quotaProvinceName)
                For Each projinfo As CalculationProjectOutputModel In CalcuRulesParametersData.QuotaCalculationProjectOutputData
                    proj = projinfo.ToProj_CalculationProjectOutput()
                    proj.ProvinceName = tupleQuotaprovinceinfo.Item1
                    proj.Year = tupleQuotaprovinceinfo.Item2
                    updatelist.Add(proj)
                Next
                _projecOperation.AddProj_CalculationProjectOutput(False, updatelist)
            End If

        End Sub
        ''' <summary>
        ''' Rewrites everything from memory: all property and result tables are emptied, then every
        ''' property and every bill/quota formula row is inserted again.
        ''' </summary>
        <Obsolete("弃用")>
        Public Sub SaveAllCptBillQuotaRuesAndPropertyByDataBase()

            _projecOperation.DeleteAllProj_Property("")
            _projecOperation.DeleteAllProj_PropertyStr("")
            _projecOperation.DeleteAllProj_AllCalc_Result(True, "")
            _projecOperation.DeleteAllProj_AllCalc_Result(False, "")
            If CptPropertyDic.Count > 0 Then
                _projecOperation.AddProj_PropertyStrList(CptPropertyDic)
            End If
            If BillQuotaRulseDic.Count > 0 Then
                Dim updatelistQd As New List(Of Proj_AllCalc_Result)()
                Dim updatelistDe As New List(Of Proj_AllCalc_Result)()
                Dim updateallcalcresut As Proj_AllCalc_Result
                ' Bill and quota rows are numbered independently. Each series starts at its
                ' table's next Id and rises by one per formula.
                Dim id_Qd As Integer = _projecOperation.GetTableNextIDProj_AllCalc_Result(True)
                Dim id_De As Integer = _projecOperation.GetTableNextIDProj_AllCalc_Result(False)
                For Each quota As KeyValuePair(Of String, BillQuotaRules) In BillQuotaRulseDic
                    For Each quotaRules In quota.Value.QdRulesFormulaList
                        updateallcalcresut = quotaRules.ToProj_AllCalc_Result()
                        updateallcalcresut.Id = id_Qd
                        updateallcalcresut.IsQd = True
                        updatelistQd.Add(updateallcalcresut)
                        id_Qd += 1
                    Next
                    For Each _DerulesFormula In quota.Value.DeRulesFormulaList
                        updateallcalcresut = _DerulesFormula.ToProj_AllCalc_Result()
                        updateallcalcresut.IsQd = False
                        updateallcalcresut.Id = id_De
                        updatelistDe.Add(updateallcalcresut)
                        id_De += 1
                    Next
                Next
                _projecOperation.AddProj_AllCalc_ResultList_Qd(updatelistQd)
                _projecOperation.AddProj_AllCalc_ResultList_De(updatelistDe)
                updatelistQd.Clear()
                updatelistDe.Clear()
                updatelistQd = Nothing
                updatelistDe = Nothing
            End If
        End Sub
        ''' <summary>
        ''' When isDelAll is False, existing property rows are kept, and only hash codes not yet
        ''' stored are inserted, so repeated calls do not duplicate rows.
        ''' </summary>
        Public Sub SaveAllCptPropertyByDataBase(isDelAll As Boolean)
            If isDelAll Then
                _projecOperation.DeleteAllProj_Property("")
                _projecOperation.DeleteAllProj_PropertyStr("")
            End If

            If CptPropertyDic.Count > 0 Then
                ' The stored hash codes are fetched once, and each in-memory entry is checked
                ' against them.
                Dim sqlcreteDic = _projecOperation.GetProj_PropertyStrByHashCodeList()
                Dim updatelistQd As IDictionary(Of Integer, IDictionary(Of String, String)) = New Dictionary(Of Integer, IDictionary(Of String, String))()
                For Each m As KeyValuePair(Of Integer, IDictionary(Of String, String)) In CptPropertyDic.Where(
                    Function(x As KeyValuePair(Of Integer, IDictionary(Of String, String)))
                        Return sqlcreteDic.Contains(x.Key) = False
                    End Function)
                    updatelistQd.Add(m.Key, m.Value)
                Next
                _projecOperation.AddProj_PropertyStrList(updatelistQd)
            End If
        End Sub
        ''' <summary>
        ''' All property rows are deleted, but among result rows only those with IsHandAdd 'True'
        ''' are deleted, so automatically calculated results survive. The given rules and properties
        ''' are then inserted.
        ''' </summary>
        Public Sub SaveHandCptBillQuotaRuesAndPropertyByDataBase(billQuotaList As List(Of BillQuotaRules), dic As IDictionary(Of Integer, IDictionary(Of String, String)))
            _projecOperation.DeleteAllProj_Property("")
            _projecOperation.DeleteAllProj_AllCalc_Result(True, "IsHandAdd='True'")
            _projecOperation.DeleteAllProj_AllCalc_Result(False, "IsHandAdd='True'")
            SaveCptBillQuotaRuesAndPropertyByDataBase(billQuotaList, dic)
        End Sub

        '''<summary>
        '''保存一个构件
        ''' </summary>
        ''' <param name="billQuotaList"></param>
        ''' <param name="dic"></param>
        Public Sub SaveCptBillQuotaRuesAndPropertyByDataBase(billQuotaList As List(Of BillQuotaRules), dic As IDictionary(Of Integer, IDictionary(Of String, String)))
            ' Properties are inserted as given with no check against stored hash codes; callers
            ' that need that use SaveAllCptPropertyByDataBase.
            If dic.Count > 0 Then
                _projecOperation.AddProj_PropertyStrList(dic)
            End If
            If billQuotaList.Count > 0 Then
                Dim updatelistQd As New List(Of Proj_AllCalc_Result)()
                Dim updatelistDe As New List(Of Proj_AllCalc_Result)()
                Dim updateallcalcresut As Proj_AllCalc_Result
                Dim id_Qd As Integer = _projecOperation.GetTableNextIDProj_AllCalc_Result(True)
                Dim id_De As Integer = _projecOperation.GetTableNextIDProj_AllCalc_Result(False)
                For Each quotaRules As BillQuotaRules In billQuotaList
                    For Each rulesFormula In quotaRules.QdRulesFormulaList
                        updateallcalcresut = rulesFormula.ToProj_AllCalc_Result()
                        updateallcalcresut.Id = id_Qd
                        updateallcalcresut.IsQd = True
                        updateallcalcresut.UniqueId = quotaRules.UniqueId
                        updateallcalcresut.RevitDocName = quotaRules.RevitDocName
                        updateallcalcresut.IndividualName = quotaRules.IndividualName
                        updateallcalcresut.IsRevitLineDoc = quotaRules.IsRevitLineDoc
                        updatelistQd.Add(updateallcalcresut)
                        id_Qd += 1
                    Next
                    For Each _DerulesFormula In quotaRules.DeRulesFormulaList
                        updateallcalcresut = _DerulesFormula.ToProj_AllCalc_Result()
                        updateallcalcresut.IsQd = False
                        updateallcalcresut.Id = id_De
                        updateallcalcresut.UniqueId = quotaRules.UniqueId
                        updateallcalcresut.RevitDocName = quotaRules.RevitDocName
                        updateallcalcresut.IndividualName = quotaRules.IndividualName
                        updateallcalcresut.IsRevitLineDoc = quotaRules.IsRevitLineDoc
                        updatelistDe.Add(updateallcalcresut)
                        id_De += 1
                    Next
                Next
                _projecOperation.AddProj_AllCalc_ResultList_Qd(updatelistQd)

                _projecOperation.AddProj_AllCalc_ResultList_De(updatelistDe)
                updatelistQd.Clear()
                updatelistDe.Clear()
                ' The caller's list is emptied after saving, so the caller sees an empty list
                ' afterwards. This happens only when it held rules, and a forced garbage
                ' collection follows.
                billQuotaList.Clear()
                updatelistQd = Nothing
                updatelistDe = Nothing
                billQuotaList = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If
        End Sub


    End Class
End Namespace
