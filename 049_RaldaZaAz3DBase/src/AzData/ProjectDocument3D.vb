' Extends the base project document with 3D data: the electrical, plumbing and HVAC system
' managers taken from the base class, per-component calculation items, node hand-calculation
' lists, property-name formats, clear-height settings and project information. The constructor
' taking arguments builds calculation rules from the bill and quota names and saves them to the
' database. The XML constructor lets the base load first and then calls ReadFromXml. The third
' constructor chains to the first and copies the caller's collections. ExportToXml extends the
' base XML under /ProjectData, stamps Version3D and then hands the document to
' ExportXmlToCompuationRulseParamete.
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.Az3D.Base.Job
Imports RaldaZa.Az3D.Base.Model
Imports System.Data.SQLite
Imports System.Xml
Imports Newtonsoft.Json
Imports RaldaZa.NetExtension.Data
Imports RaldaZa.AzBase3D.BaseUtility
Imports RaldaZa.AzBase3D.Document

Namespace AzData
    Partial Public Class ProjectDocument3D
        Inherits RaldaZa.AzCommon3D.AzData.ProjectDocument

        ''' <summary>
        ''' Database the document works against; _projecOperation wraps it and is rebuilt whenever
        ''' ProjectDB is set, so the two always refer to the same database.
        ''' </summary>
        Private _projectDb As RaldaZa.NetExtension.Interface.ISqlDB
        Private _tempMainDB As RaldaZa.NetExtension.Interface.ISqlDB

        ''' <summary>
        ''' Keyed by an integer. ExportToXml writes only each value's own fields, not the key, so Id
        ''' and HashID on the item are what identify it in the XML.
        ''' </summary>
        Private _cptCalcSingleDic As Dictionary(Of Integer, Cpt_CalcSingle)
        ''' <summary>
        ''' Bill and quota rules keyed by a string; every constructor starts it as an empty
        ''' dictionary.
        ''' </summary>
        Private _billQuotaRulseDic As Dictionary(Of String, BillQuotaRules)



        ''' <summary>
        ''' Each of the three managers is the same instance the base class exposes at construction
        ''' time. Export and read both handle them in the order electrical, plumbing, HVAC.
        ''' </summary>
        Private _elecSystemManager As AzSystemManager
        Private _plumSystemManager As AzSystemManager
        Private _hvacSystemManager As AzSystemManager
        ''' <summary>
        ''' Created in both base constructors and in the ProjectDB setter, each time over the
        ''' current _projectDb.
        ''' </summary>
        Private _projecOperation As ProjDBOperation

        ''' <summary>
        ''' Written as the Version3D attribute on the ProjectData element; CStr(1.0) produces "1".
        ''' </summary>
        Private Const CurVersion As Double = 1

        Private _handSingleCptMaxId As Integer = 0

        ''' <summary>
        ''' 构件属性词典
        ''' </summary>
        ''' <remarks></remarks>
        Private _cptPropertyDic As IDictionary(Of Integer, IDictionary(Of String, String))

        ''' <summary>
        ''' 节点手动计算项列表
        ''' </summary>
        ''' <remarks></remarks>
        Private _nodeHandCalcuList As List(Of NodeHandCalculaModel)

        ''' <summary>
        ''' 属性名称类型属性
        ''' </summary>
        ''' <remarks></remarks>
        Private _propertyNameSetting As New Dictionary(Of String, String)

        ''' <summary>
        ''' 净空高度配置数据
        ''' </summary>
        ''' <remarks></remarks>
        Private _clearHightData As New ClearHightSetting
        ''' <summary>
        ''' ExportToXml reads five collections from this object, so a value assigned here must have
        ''' those collections populated or at least non-null.
        ''' </summary>
        Public Property ClearHightData() As ClearHightSetting
            Get
                Return _clearHightData
            End Get
            Set(ByVal value As ClearHightSetting)
                _clearHightData = value
            End Set
        End Property
        Public Property PropertyNameSetting As Dictionary(Of String, String)
            Get
                Return _propertyNameSetting
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                _propertyNameSetting = value
            End Set
        End Property

        ''' <summary>
        ''' Use this setter rather than assigning the field, because it also rebuilds the database
        ''' operation object over the new connection.
        ''' </summary>
        Public Property ProjectDB() As RaldaZa.NetExtension.Interface.ISqlDB
            Get
                Return _projectDb
            End Get
            Set(ByVal value As RaldaZa.NetExtension.Interface.ISqlDB)
                _projectDb = value
                ' Without this line, _projecOperation would keep working on the previous database
                ' after ProjectDB is replaced.
                _projecOperation = New ProjDBOperation(_projectDb)
            End Set
        End Property

        ''' <summary>
        ''' 节点计算项获取
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NodeHandCalculaModelList() As List(Of NodeHandCalculaModel)
            Get
                Return _nodeHandCalcuList
            End Get
            Set(ByVal value As List(Of NodeHandCalculaModel))
                _nodeHandCalcuList = value
            End Set
        End Property

        ''' <summary>
        ''' Lazily created so callers always receive a usable dictionary, even though the
        ''' constructors already create one.
        ''' </summary>
        Public ReadOnly Property CptPropertyDic() As IDictionary(Of Integer, IDictionary(Of String, String))
            Get
                If _cptPropertyDic Is Nothing Then
                    _cptPropertyDic = New Dictionary(Of Integer, IDictionary(Of String, String))
                End If
                Return _cptPropertyDic
            End Get
        End Property

        ''' <summary>
        ''' Same lazy pattern as CptPropertyDic; the third constructor may replace the instance with
        ''' a copy of the caller's dictionary.
        ''' </summary>
        Public ReadOnly Property CptCalcSingleDic() As Dictionary(Of Integer, Cpt_CalcSingle)
            Get
                If _cptCalcSingleDic Is Nothing Then
                    _cptCalcSingleDic = New Dictionary(Of Integer, Cpt_CalcSingle)
                End If
                Return _cptCalcSingleDic
            End Get
        End Property

        ''' <summary>
        ''' Read-only, so the three managers cannot be swapped after construction; export and XML
        ''' reading both rely on these exact instances.
        ''' </summary>
        Public ReadOnly Property ElecSystemManager() As RaldaZa.AzBase3D.BaseData.AzSystemManager
            Get
                Return _elecSystemManager
            End Get
        End Property

        Public ReadOnly Property PlumSystemManager() As RaldaZa.AzBase3D.BaseData.AzSystemManager
            Get
                Return _plumSystemManager
            End Get
        End Property

        Public ReadOnly Property HvacSystemManager() As RaldaZa.AzBase3D.BaseData.AzSystemManager
            Get
                Return _hvacSystemManager
            End Get
        End Property


        ''' <summary>
        ''' In the code here, only the constructor that takes arguments assigns this, through
        ''' InitialCalcuRulesParametersData.
        ''' </summary>
        Private _calcuRulesParametersData As CompuationRulesDataModel
        Public ReadOnly Property CalcuRulesParametersData() As CompuationRulesDataModel
            Get
                Return _calcuRulesParametersData
            End Get
        End Property

        Private _definitionCalcuRulesParametersData As CompuationRulesDataModel

        Public ReadOnly Property BillQuotaRulseDic As Dictionary(Of String, BillQuotaRules)
            Get
                Return _billQuotaRulseDic
            End Get

        End Property

        ''' <summary>
        ''' Starts as a new instance, so the first constructor can set BillName, QuotaName and
        ''' VentilAccept on it directly.
        ''' </summary>
        Private _projectInfo As New Project3DInfo

        ''' <summary>
        ''' 工程信息
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProjectInfo() As Project3DInfo
            Get
                Return _projectInfo
            End Get
            Set(ByVal value As Project3DInfo)
                _projectInfo = value
            End Set
        End Property

        ''' <summary>
        ''' 初始化
        ''' </summary>
        ''' <param name="docArgs"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal docArgs As ProjectDocumentArgs, ByVal sysBillQuotaManager As BillQuotaManager, ByVal projeDb As RaldaZa.NetExtension.Interface.ISqlDB)
            ' The base constructor runs first so that the base system managers exist before they
            ' are copied into the fields below.
            MyBase.New(docArgs, sysBillQuotaManager)
            _elecSystemManager = MyBase.ElectricSystemManger
            _plumSystemManager = MyBase.PlumSystemManager
            _hvacSystemManager = MyBase.HvacSystemManager
            ' The bill and quota tags must be stored before the rules block below, because
            ' InitialCalcuRulesParametersData is given these two names.
            ProjectInfo.BillName = docArgs.BillTag
            ProjectInfo.QuotaName = docArgs.QuotaTag
            ProjectInfo.VentilAccept = docArgs.VentilationAccept

            _cptCalcSingleDic = New Dictionary(Of Integer, Cpt_CalcSingle)
            _billQuotaRulseDic = New Dictionary(Of String, BillQuotaRules)
            _nodeHandCalcuList = New List(Of NodeHandCalculaModel)
            ' The database and its operation object are set before SaveCompuationRulesByDataBase
            ' runs further down, which depends on this ordering.
            _projectDb = projeDb
            _projecOperation = New ProjDBOperation(_projectDb)
            If _cptPropertyDic Is Nothing Then
                _cptPropertyDic = New Dictionary(Of Integer, IDictionary(Of String, String))
            End If
            ' The field has no initializer, so for a new document this branch runs: rules are
            ' built from the bill and quota names and then saved through the database.
            If _calcuRulesParametersData Is Nothing Then
                _calcuRulesParametersData = InitialCalcuRulesParametersData(ProjectInfo.BillName, ProjectInfo.QuotaName)

                SaveCompuationRulesByDataBase()
            End If
        End Sub

        ''' <summary>
        ''' 导入Xml
        ''' </summary>
        ''' <param name="sysBillQuotaManager"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal xmlProject As XmlDocument, ByVal sysBillQuotaManager As BillQuotaManager, ByVal projeDb As RaldaZa.NetExtension.Interface.ISqlDB)
            ' The base class loads its own part of the XML before the 3D fields are prepared.
            MyBase.New(xmlProject, sysBillQuotaManager)
            _elecSystemManager = MyBase.ElectricSystemManger
            _plumSystemManager = MyBase.PlumSystemManager
            _hvacSystemManager = MyBase.HvacSystemManager
            _cptCalcSingleDic = New Dictionary(Of Integer, Cpt_CalcSingle)
            _billQuotaRulseDic = New Dictionary(Of String, BillQuotaRules)
            _nodeHandCalcuList = New List(Of NodeHandCalculaModel)
            _projectDb = projeDb
            _projecOperation = New ProjDBOperation(_projectDb)
            If _cptPropertyDic Is Nothing Then
                _cptPropertyDic = New Dictionary(Of Integer, IDictionary(Of String, String))
            End If

            ' Called last, after the collections and database operation exist, so that reading has
            ' somewhere to put its data.
            ReadFromXml(xmlProject)

        End Sub

        Public Sub New(ByVal docArgs As ProjectDocumentArgs, ByVal sysBillQuotaManager As BillQuotaManager, ByVal projeDb As NetExtension.Interface.ISqlDB, ByVal cptSingleDic As Dictionary(Of Integer, Cpt_CalcSingle), ByVal nodeCalcList As List(Of NodeHandCalculaModel))
            ' Chaining means calculation rules are already built and saved before the supplied
            ' collections are copied in.
            Me.New(docArgs, sysBillQuotaManager, projeDb)

            If cptSingleDic IsNot Nothing Then
                ' Copies into a new dictionary, so later adds or removes on either side do not
                ' affect the other; the Cpt_CalcSingle objects themselves are shared. A null
                ' argument keeps the empty dictionary from the chained constructor.
                _cptCalcSingleDic = New Dictionary(Of Integer, Cpt_CalcSingle)(cptSingleDic)

            End If
            If _billQuotaRulseDic Is Nothing Then
                _billQuotaRulseDic = New Dictionary(Of String, BillQuotaRules)
            End If

            If nodeCalcList IsNot Nothing Then
                ' Same shallow copy as for the calculation dictionary; a null list leaves the
                ' empty list in place.
                _nodeHandCalcuList = New List(Of NodeHandCalculaModel)(nodeCalcList)
            End If
        End Sub

        ''' <summary>
        ''' 导出Xml
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ExportToXml() As XmlDocument
            ' Requires the base document to have a root ProjectData element; if it were missing,
            ' projectElement would be Nothing and the first AppendChild would throw.
            Dim xmlDoc As XmlDocument = MyBase.ExportToXml()
            Dim projectElement As XmlElement = CType(xmlDoc.SelectSingleNode("/ProjectData"), XmlElement)

            ' All three managers write into one SystemLoops element. ReadSystemLoopForXmlElement
            ' later tells the children apart by their SpecialityCategory attribute.
            Dim systemLoopsElement As XmlElement = xmlDoc.CreateElement("SystemLoops")
            _elecSystemManager.WriteToXml(systemLoopsElement)
            _plumSystemManager.WriteToXml(systemLoopsElement)
            _hvacSystemManager.WriteToXml(systemLoopsElement)
            projectElement.AppendChild(systemLoopsElement)

            ' The element name is spelled exactly as shown, and any reader must use the same
            ' spelling. If _projectInfo is Nothing, no element is written at all.
            Dim projectInfoElement As XmlElement = xmlDoc.CreateElement("Ppeject3DInfo")
            If _projectInfo IsNot Nothing Then
                projectInfoElement.SetAttribute("Address", _projectInfo.Address)
                projectInfoElement.SetAttribute("BillName", _projectInfo.BillName)
                projectInfoElement.SetAttribute("CompileDate", _projectInfo.CompileDate)
                projectInfoElement.SetAttribute("ConstructionOrganization", _projectInfo.ConstructionOrganization)
                projectInfoElement.SetAttribute("ConstructionUnit", _projectInfo.ConstructionUnit)
                projectInfoElement.SetAttribute("CoveredArea", _projectInfo.CoveredArea)
                projectInfoElement.SetAttribute("DecimalPlaces", CStr(_projectInfo.DecimalPlaces))
                projectInfoElement.SetAttribute("DesignOrganization", _projectInfo.DesignOrganization)
                projectInfoElement.SetAttribute("Name", _projectInfo.Name)
                projectInfoElement.SetAttribute("CertificateNumber", _projectInfo.CertificateNumber)
                projectInfoElement.SetAttribute("OrganizationUnit", _projectInfo.OrganizationUnit)
                projectInfoElement.SetAttribute("OrganizePersonnel", _projectInfo.OrganizePersonnel)
                projectInfoElement.SetAttribute("ProjectCategory", _projectInfo.ProjectCategory)
                projectInfoElement.SetAttribute("QuotaName", _projectInfo.QuotaName)
                ' VentilAccept is converted to a Byte before CStr, so it is stored as numeric text
                ' rather than in its own string form.
                projectInfoElement.SetAttribute("VentilAccept", CStr(CByte(_projectInfo.VentilAccept)))
                projectInfoElement.SetAttribute("Province", _projectInfo.Province)
                projectInfoElement.SetAttribute("Width", _projectInfo.Width)
                projectInfoElement.SetAttribute("Level", _projectInfo.Level)
                projectInfoElement.SetAttribute("TuyereCalculation", _projectInfo.TuyereCalculation)
                projectElement.AppendChild(projectInfoElement)
            End If

            Dim calcSinglesElement As XmlElement = xmlDoc.CreateElement("CptCalcSingles")
            ' Items appear in the dictionary's enumeration order, one CptCalcSingleItem per entry.
            For Each calcPair As KeyValuePair(Of Integer, Cpt_CalcSingle) In _cptCalcSingleDic
                Dim calcItemElement As XmlElement = xmlDoc.CreateElement("CptCalcSingleItem")
                Dim calcSingle As Cpt_CalcSingle = calcPair.Value
                calcItemElement.SetAttribute("CalcResult", CStr(calcSingle.CalcResult))
                calcItemElement.SetAttribute("CptName", calcSingle.CptName)
                calcItemElement.SetAttribute("FloorNumber", CStr(calcSingle.FloorNumber))
                calcItemElement.SetAttribute("Formula", calcSingle.Formula)
                calcItemElement.SetAttribute("HashID", CStr(calcSingle.HashID))
                calcItemElement.SetAttribute("Id", CStr(calcSingle.Id))
                calcItemElement.SetAttribute("IsCanle", CStr(calcSingle.IsCanle))
                calcItemElement.SetAttribute("IsHandAdd", CStr(calcSingle.IsHandAdd))
                calcItemElement.SetAttribute("Multiple", CStr(calcSingle.Multiple))
                calcItemElement.SetAttribute("OrderID", CStr(calcSingle.OrderID))
                calcItemElement.SetAttribute("ParentId", CStr(calcSingle.ParentId))
                calcItemElement.SetAttribute("Speciality", calcSingle.Speciality)
                calcItemElement.SetAttribute("TypeName", calcSingle.TypeName)
                calcSinglesElement.AppendChild(calcItemElement)
            Next
            projectElement.AppendChild(calcSinglesElement)

            ' Every node's SingleCPT items are flattened under this one element with no per-node
            ' wrapper, so grouping survives only through each item's ParentId.
            Dim nodeHandCalculaElement As XmlElement = xmlDoc.CreateElement("NodeHandCalcula")
            For Each nodeModel As NodeHandCalculaModel In _nodeHandCalcuList
                For Each handSingle As HandComputation_Single In nodeModel.SingleCPT
                    Dim handItemElement As XmlElement = xmlDoc.CreateElement("HandCalculaSinglenfoItem")
                    handItemElement.SetAttribute("ID", CStr(handSingle.Id))
                    handItemElement.SetAttribute("ParentId", CStr(handSingle.ParentId))
                    handItemElement.SetAttribute("Speciality", handSingle.Speciality)
                    handItemElement.SetAttribute("TypeName", handSingle.TypeName)
                    handItemElement.SetAttribute("CptName", handSingle.CptName)
                    handItemElement.SetAttribute("HashID", CStr(handSingle.HashID))
                    handItemElement.SetAttribute("Formula", handSingle.Formula)
                    handItemElement.SetAttribute("Multiple", CStr(handSingle.Multiple))
                    handItemElement.SetAttribute("CalcResult", CStr(handSingle.CalcResult))
                    handItemElement.SetAttribute("FloorNumber", CStr(handSingle.FloorNumber))
                    handItemElement.SetAttribute("IsCanle", CStr(handSingle.IsCanle))
                    handItemElement.SetAttribute("OrderID", CStr(handSingle.OrderID))
                    nodeHandCalculaElement.AppendChild(handItemElement)
                Next
            Next
            projectElement.AppendChild(nodeHandCalculaElement)

            Dim propertyNameElement As XmlElement = xmlDoc.CreateElement("PropertyNameSetting")
            ' Each pair becomes a PropertyComponentType element, with the key stored as
            ' ComponentType and the value as Format.
            For Each namePair As KeyValuePair(Of String, String) In PropertyNameSetting
                Dim componentTypeElement As XmlElement = xmlDoc.CreateElement("PropertyComponentType")
                componentTypeElement.SetAttribute("ComponentType", namePair.Key)
                componentTypeElement.SetAttribute("Format", namePair.Value)
                propertyNameElement.AppendChild(componentTypeElement)
            Next
            projectElement.AppendChild(propertyNameElement)

            ' The container and its children share the name ClearHightRoomSetting. Heights are
            ' written with CStr, which follows the current culture's decimal separator.
            Dim roomSettingElement As XmlElement = xmlDoc.CreateElement("ClearHightRoomSetting")
            For Each roomPair As KeyValuePair(Of String, Double) In ClearHightData.ClearHightRoomSetting
                Dim roomItemElement As XmlElement = xmlDoc.CreateElement("ClearHightRoomSetting")
                roomItemElement.SetAttribute("RegionName", roomPair.Key)
                roomItemElement.SetAttribute("ClearHight", CStr(roomPair.Value))
                roomSettingElement.AppendChild(roomItemElement)
            Next
            projectElement.AppendChild(roomSettingElement)

            Dim regionKeyWordElement As XmlElement = xmlDoc.CreateElement("ClearHightRegionKeyWordSetting")
            ' Key and value strings are copied as they are, one child per rule, under a container
            ' with the same name.
            For Each regionRule As KeyValuePair(Of String, String) In ClearHightData.lisRegionKeyWordRule
                Dim regionRuleElement As XmlElement = xmlDoc.CreateElement("ClearHightRegionKeyWordSetting")
                regionRuleElement.SetAttribute("Key", regionRule.Key)
                regionRuleElement.SetAttribute("Value", regionRule.Value)
                regionKeyWordElement.AppendChild(regionRuleElement)
            Next
            projectElement.AppendChild(regionKeyWordElement)

            Dim roomKeyWordElement As XmlElement = xmlDoc.CreateElement("ClearHightRoomKeyWordSetting")
            For Each roomRule As KeyValuePair(Of String, String) In ClearHightData.lisRoomKeyWordRule
                Dim roomRuleElement As XmlElement = xmlDoc.CreateElement("ClearHightRoomKeyWordSetting")
                roomRuleElement.SetAttribute("Key", roomRule.Key)
                roomRuleElement.SetAttribute("Value", roomRule.Value)
                roomKeyWordElement.AppendChild(roomRuleElement)
            Next
            projectElement.AppendChild(roomKeyWordElement)

            Dim regionSettingElement As XmlElement = xmlDoc.CreateElement("ClearHightRegionSetting")
            ' Same layout as the room setting: RegionName plus a culture-formatted ClearHight for
            ' each entry.
            For Each regionPair As KeyValuePair(Of String, Double) In ClearHightData.ClearHeightRegionSetting
                Dim regionItemElement As XmlElement = xmlDoc.CreateElement("ClearHightRegionSetting")
                regionItemElement.SetAttribute("RegionName", regionPair.Key)
                regionItemElement.SetAttribute("ClearHight", CStr(regionPair.Value))
                regionSettingElement.AppendChild(regionItemElement)
            Next
            projectElement.AppendChild(regionSettingElement)

            Dim typeSettingElement As XmlElement = xmlDoc.CreateElement("ClearHightTypeSetting")
            ' A plain list of component type names; each item reuses the PropertyComponentType
            ' element name, but carries only the ComponentType attribute.
            For Each componentType As String In ClearHightData.ClearHightTypeSetting
                Dim typeItemElement As XmlElement = xmlDoc.CreateElement("PropertyComponentType")
                typeItemElement.SetAttribute("ComponentType", componentType)
                typeSettingElement.AppendChild(typeItemElement)
            Next
            projectElement.AppendChild(typeSettingElement)

            ' Stamped after all sections have been appended; it marks the 3D part of the format
            ' separately from whatever version the base writes.
            projectElement.SetAttribute("Version3D", CStr(CurVersion))
            ' Receives the finished document last, so anything it adds comes after all sections
            ' above.
            ExportXmlToCompuationRulseParamete(xmlDoc)
            Return xmlDoc
        End Function

        ''' <summary>
        ''' 导出系统回路Xml节点
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExportSystemLoopToXmlElement() As XmlElement
            ' This document exists only to create the element; the element is returned without
            ' being attached. A caller placing it into another XmlDocument must use ImportNode
            ' first.
            Dim xmlDoc As New XmlDocument()
            Dim systemLoopsElement As XmlElement = xmlDoc.CreateElement("SystemLoops")
            _elecSystemManager.WriteToXml(systemLoopsElement)
            _plumSystemManager.WriteToXml(systemLoopsElement)
            _hvacSystemManager.WriteToXml(systemLoopsElement)
            Return systemLoopsElement
        End Function

        ''' <summary>
        ''' 从Xml节点读取系统回路
        ''' </summary>
        ''' <param name="systemLoopManagerXmlElement"></param>
        ''' <remarks></remarks>
        Public Sub ReadSystemLoopForXmlElement(ByVal systemLoopManagerXmlElement As XmlElement)
            ' Each child is matched by its SpecialityCategory attribute against each manager's
            ' category text. Children that match none are skipped, and a repeated category makes
            ' that manager read twice. Every child node must be an XmlElement, or the loop's cast
            ' fails.
            For Each loopElement As XmlElement In systemLoopManagerXmlElement.ChildNodes
                If _elecSystemManager.SpecialityCategory.ToString() = loopElement.GetAttribute("SpecialityCategory") Then
                    _elecSystemManager.ReadFromXml(loopElement)
                ElseIf _plumSystemManager.SpecialityCategory.ToString() = loopElement.GetAttribute("SpecialityCategory") Then
                    _plumSystemManager.ReadFromXml(loopElement)
                ElseIf _hvacSystemManager.SpecialityCategory.ToString() = loopElement.GetAttribute("SpecialityCategory") Then
                    _hvacSystemManager.ReadFromXml(loopElement)
                End If
            Next
        End Sub


        Private isLoadBillQuotaRules As Boolean = False

    End Class

End Namespace
