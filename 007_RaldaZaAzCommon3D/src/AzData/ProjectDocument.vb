' Holds one project document: a store of component property sets keyed by hash, the ordered list
' of single projects, each component's user bill and quota choices, quota prices and three
' speciality system managers. A new document is built from ProjectDocumentArgs. An opened one is
' built from a ProjectData XML: the constructor first parses the CptPropertys and rule sections,
' then attaches the BillQuotaManager tag handlers and creates the system managers, and then
' ReadFromXml upgrades older versions and loads everything else. ExportToXml writes the same
' layout back, ExportTemplate and ImportTemplate move only reusable settings, and ExportToXls and
' ExportToLORVEVIA hand each single project its share of the output. Changing the bill or quota
' tag on the shared manager resets the matching data of every kind project.
Imports System.Collections.ObjectModel
Imports System.Xml
Imports DevExpress.Spreadsheet
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzEnum
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.EventArg

Namespace AzData
    ''' <summary>
    ''' 工程文档逻辑类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProjectDocument
        Implements IProjectDocument

        ''' <summary>
        ''' Version written into saved project files; ReadFromXml rejects files with a higher
        ''' version and upgrades lower ones in 0.1 steps until they reach this value.
        ''' </summary>
        Private Const CurVersion As Double = 3.1
        ''' <summary>
        ''' Version stamped on exported templates; ReadFromXml also uses it as the Case that runs
        ''' Update3_0To3_1, so a project file at 3.0 is converted to the 3.1 layout.
        ''' </summary>
        Private Const TemplateVersion As Double = 3.0

        ''' <summary>
        ''' 工程下所有的单项工程对象列表(唯一存储单项工程数据的地方)
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly lisSingleProject As New List(Of SingleProject)
        ''' <summary>
        ''' Key为组件属性HahsId，Value为子属性Id数组(如GeneralWiring的Properties)
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly dicSubComponentIdMapping As New Dictionary(Of Integer, Integer())
        ''' <summary>
        ''' 通风验收技术规范
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly ventilationCode As VentilationAccept = VentilationAccept.不需要
        ''' <summary>
        ''' 组件数据集合，主Key为组件属性的HahsId，Value为组件
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly dicComponent As New Dictionary(Of Integer, AzComponent)
        ''' <summary>
        ''' Raw property dictionaries from the CptPropertys section, keyed by HashCodeId.
        ''' ReadPropertyFromXml fills it and ReadSingleBillQuotaRulesFromXml looks entries up in it,
        ''' so it must be loaded first. Cpt3DProperty exposes this same instance.
        ''' </summary>
        Private ReadOnly _dicCptProperty As New Dictionary(Of Integer, Dictionary(Of String, String))
        Private ReadOnly _dicCptElemIdByPropetyId As New Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' RealityModel entries built from SingleBillQuotaRulesItem, one per rule whose PropertyId
        ''' is found in _dicCptProperty; RealityModelItem hands out this live list.
        ''' </summary>
        Private ReadOnly _listRealityModel As New List(Of RealityModel)

        ''' <summary>
        ''' 清单定额结构数据管理类
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _billQuotaManager As BillQuotaManager
        ''' <summary>
        ''' The initializer holds only until a constructor runs, since both constructors assign the
        ''' province from their input.
        ''' </summary>
        Private ReadOnly _province As Province = Province.全国
        Private ReadOnly _projectProperty As New ProjectProperty
        '计算参数数据对象(根据清单与单位工程、分部工程层级关系进行设计)
        Private ReadOnly _calcParamManager As New CalculateParameter(Me)
        Private ReadOnly _optionsShowSumFormula As New OptionsShowSumFormula
        ''' <summary>
        ''' Basic means the three system managers are never created and stay Nothing; the XML
        ''' constructor turns a missing, unparsable or None value into Basic.
        ''' </summary>
        Private ReadOnly _pattern As ProjectDocumentPattern = ProjectDocumentPattern.None
        ''' <summary>
        ''' User choices per component property id: Key is the chosen bill item id, with 0 meaning
        ''' none, and Value is the chosen quota ids or Nothing. An entry is removed once neither is
        ''' set. The field is not ReadOnly because the tag-change handlers swap in a rebuilt
        ''' dictionary.
        ''' </summary>
        Private _userComponentMatchs As New Dictionary(Of Integer, KeyValuePair(Of Integer, Integer()))
        ''' <summary>
        ''' Budget unit price per quota code; GetQuotaItemPrice reports -1 for a code that is not
        ''' stored, so 0 is a valid stored price.
        ''' </summary>
        Private ReadOnly _quotaItemPrice As New Dictionary(Of String, Double)
        ''' <summary>
        ''' Read-only wrapper over lisSingleProject, not a copy: callers see adds, removals and
        ''' swaps as they happen but cannot change the list themselves.
        ''' </summary>
        Private ReadOnly _singleProjectItem As New ReadOnlyCollection(Of SingleProject)(lisSingleProject)

#Region "Events"
        ''' <summary>
        ''' Raised only through the Notify and On methods below, each passing Me as sender;
        ''' NotifyGetRegionName and the two refresh raisers return without raising when given
        ''' Nothing.
        ''' </summary>
        Public Event NeedDeleteGraphics(sender As Object, e As GraphicIdsEventArgs)
        Public Event NeedRegionName(sender As Object, e As NeedRegionNameEventArgs)
        ''' <summary>
        ''' 物理量数据发生变化(包括属性变化)
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Public Event PhysicalQuantityChanged(sender As Object, e As PhysicalQuantityChangedEventArgs)
        '发生属性值改变前事件
        Public Event PhysicalQuantityPropertyChanging(sender As Object, e As PhysicalQuantityPropertyChangingEventArgs)
        '发生属性值改变后事件
        Public Event PhysicalQuantityPropertyChanged(sender As Object, e As PhysicalQuantityPropertyChangedEventArgs)
        Public Event ProjectDocumentExtendEvent(sender As Object, e As ProjectDocumentExtensibleEventArgs)
        Public Event RefreshingPhysicalQuantity(sender As Object, e As RefreshPhysicalQuantityEventArgs)
        Public Event RefreshedPhysicalQuantity(sender As Object, e As RefreshPhysicalQuantityEventArgs)
        Public Event ReportDataChanged(sender As Object, e As ReportDataChangedEventArgs)

#End Region

#Region "Property"

        ''' <summary>
        ''' 工程下所有清单项目数据管理对象
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BillQuotaManager As BillQuotaManager Implements IProjectDocument.BillQuotaManager
            Get
                Return _billQuotaManager
            End Get
        End Property

        ''' <summary>
        ''' 计算参数数据对象
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>计算突出物管、水平长度的参数通过CalcParamType枚举设置</remarks>
        Public ReadOnly Property CalculateParameter As CalculateParameter
            Get
                Return _calcParamManager
            End Get
        End Property

        ''' <summary>
        ''' Returns the live dictionary filled by ReadPropertyFromXml, so changes made by callers
        ''' affect the document directly.
        ''' </summary>
        Public ReadOnly Property Cpt3DProperty As Dictionary(Of Integer, Dictionary(Of String, String)) Implements IProjectDocument.Cpt3DProperty
            Get
                Return _dicCptProperty
            End Get
        End Property

        ''' <summary>
        ''' 是否显示物料机械预算价
        ''' </summary>
        ''' <remarks></remarks>
        Public Property IsDisplayPrice As Boolean Implements IProjectDocument.IsDisplayPrice
        ''' <summary>
        ''' 材料预算价
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MaterialPrice As String Implements IProjectDocument.MaterialPrice

        ''' <summary>
        ''' 机械预算价
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MachineryPrice As String Implements IProjectDocument.MachineryPrice

        Public ReadOnly Property OptionsShowSumFormula As OptionsShowSumFormula
            Get
                Return _optionsShowSumFormula
            End Get
        End Property

        Public Property PasteToGraph As Boolean = True

        Public Property PasteWithSystem As Boolean

        Public ReadOnly Property Pattern As ProjectDocumentPattern Implements IProjectDocument.Pattern
            Get
                Return _pattern
            End Get
        End Property

        ''' <summary>
        ''' 省份
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>要根据省份，获取不同省份的清单(附录Q)及节能清单数据</remarks>
        Public ReadOnly Property Province As Province
            Get
                Return _province
            End Get
        End Property

        Public ReadOnly Property ProjectProperty As ProjectProperty Implements IProjectDocument.ProjectProperty
            Get
                Return _projectProperty
            End Get
        End Property
        ''' <summary>
        ''' Returns the internal list itself, so callers can add or remove rule models directly.
        ''' </summary>
        Public ReadOnly Property RealityModelItem As List(Of RealityModel)
            Get
                Return _listRealityModel
            End Get
        End Property
        ''' <summary>
        ''' 所有单项工程集合
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SingleProjectItem As ReadOnlyCollection(Of SingleProject)
            Get
                Return _singleProjectItem
            End Get
        End Property

        ''' <summary>
        ''' Nothing when the document pattern is Basic, because both constructors create the three
        ''' managers only for other patterns; callers must check before use.
        ''' </summary>
        Protected Friend ReadOnly Property ElectricSystemManger As AzSystemManager
            Get
                Return _electricSystemManager
            End Get
        End Property

        Protected Friend ReadOnly Property HvacSystemManager As AzSystemManager
            Get
                Return _hvacSystemManager
            End Get
        End Property

        Protected Friend ReadOnly Property PlumSystemManager As AzSystemManager
            Get
                Return _plumSystemManager
            End Get
        End Property

#End Region

        ''' <summary>
        ''' 创建新工程文档对象
        ''' </summary>
        ''' <param name="sysBillQuotaManager"></param>
        ''' <remarks></remarks>
        Public Sub New(docArgs As ProjectDocumentArgs, sysBillQuotaManager As BillQuotaManager)
            If docArgs Is Nothing Then Throw New Exception("构造函数参数""docArgs""不能为Nothing(C#为null)！")
            If sysBillQuotaManager Is Nothing Then Throw New Exception("构造函数参数""sysBillQuotaManager""不能为Nothing(C#为null)！")

            ' Pattern, province and ventilation code are fixed here, since these fields are
            ' ReadOnly and only a constructor may assign them.
            _pattern = docArgs.Pattern
            _province = docArgs.Province
            ventilationCode = docArgs.VentilationAccept
            _billQuotaManager = sysBillQuotaManager
            ' Handlers are attached before the tags are assigned below. If assigning a tag raises
            ' its change event, the handlers run while the match dictionary and the single-project
            ' list are still empty, so nothing is lost.
            AddHandler _billQuotaManager.BillTagChanged, AddressOf _billQuoatManager_BillTagChanged
            AddHandler _billQuotaManager.QuotaTagChanged, AddressOf _billQuoatManager_QuotaTagChanged

            '初始化项目文档列表清单意义
            _billQuotaManager.BillTag = docArgs.BillTag
            _billQuotaManager.QuotaTag = docArgs.QuotaTag

            '初始化项目文档的计算参数
            Dim xmlCalcParams As XmlDocument = ConfigFile.GetCalculateParamFile()
            ' Calculation parameters come from the configuration file and are initialised with the
            ' ventilation code; the XML constructor skips this step and relies on the saved
            ' CalculateParameter node instead.
            _calcParamManager.InitByXmlDocument(xmlCalcParams, docArgs.VentilationAccept)
            ' Basic documents get no system managers, so ElectricSystemManger, PlumSystemManager
            ' and HvacSystemManager stay Nothing.
            If _pattern <> ProjectDocumentPattern.Basic Then
                _electricSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.电气工程)
                _plumSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.水暖工程)
                _hvacSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.通风空调)
            End If
        End Sub

        ''' <summary>
        ''' 新建工程对象(并不作为新建的构造函数)
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(xmlProject As XmlDocument, sysBillQuotaManager As BillQuotaManager)
            If xmlProject Is Nothing Then Throw New Exception("构造函数参数""xmlProject""不能为Nothing(C#为null)！")
            If sysBillQuotaManager Is Nothing Then Throw New Exception("构造函数参数""sysBillQuotaManager""不能为Nothing(C#为null)！")

            '先读取组件数据然后解析属性数据成不同的对象
            ReadPropertyFromXml(xmlProject)
            ' Runs after ReadPropertyFromXml because each rule is kept only when its PropertyId
            ' already exists in _dicCptProperty.
            ReadSingleBillQuotaRulesFromXml(xmlProject)

            ' A document without a /ProjectData root gives Nothing here, and the GetAttribute
            ' calls below then throw a NullReferenceException.
            Dim nodeProjectData As XmlElement = xmlProject.SelectSingleNode("/ProjectData")
            ' When parsing fails, Enum.TryParse writes the enum's zero value, which replaces the
            ' Province.全国 initializer.
            [Enum].TryParse(nodeProjectData.GetAttribute("Province"), _province)
            ' A missing or unparsable Pattern attribute, or the value None, becomes Basic, so
            ' files without the attribute open without system managers.
            If ProjectDocumentPattern.TryParse(nodeProjectData.GetAttribute("Pattern"), _pattern) = False OrElse _pattern = ProjectDocumentPattern.None Then
                _pattern = ProjectDocumentPattern.Basic
            End If
            ' On a parse failure TryParse writes the zero value, so the code is reset explicitly
            ' to 不需要 to match the field initializer.
            If [Enum].TryParse(nodeProjectData.GetAttribute("VentilationAccept"), ventilationCode) = False Then
                ventilationCode = VentilationAccept.不需要
            End If

            ' The manager must be set and its handlers attached before ReadFromXml. ReadFromXml
            ' assigns BillTag and QuotaTag first and reads user matches afterwards, so any reset
            ' triggered by a tag change happens before the saved matches are loaded.
            _billQuotaManager = sysBillQuotaManager
            AddHandler _billQuotaManager.BillTagChanged, AddressOf _billQuoatManager_BillTagChanged
            AddHandler _billQuotaManager.QuotaTagChanged, AddressOf _billQuoatManager_QuotaTagChanged

            ' System managers must exist before ReadFromXml, which passes each SystemManagers
            ' child to the manager of the matching speciality.
            If _pattern <> ProjectDocumentPattern.Basic Then
                _electricSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.电气工程)
                _plumSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.水暖工程)
                _hvacSystemManager = New BaseData.AzSystemManager(Me, AzSpecialityCategory.通风空调)
            End If

            ' ReadFromXml returns False only when the file's Version is above CurVersion; other
            ' read errors surface as their own exceptions.
            If Me.ReadFromXml(xmlProject) = False Then Throw New Exception("读取工程文档数据失败，工程文件版本不受支持！")
        End Sub

        ''' <summary>
        ''' 添加供定额的清单工料机对象(只在工程界面载入工程文档数据代客户端请求数据返回时自动调用)
        ''' </summary>
        ''' <param name="quotaCode">定额编号</param>
        ''' <param name="price">预算价</param>
        ''' <remarks></remarks>
        Friend Sub AddQuotaItemPrice(quotaCode As String, price As Double)
            ' Indexer assignment overwrites an existing price for the same code, unlike
            ' ReadQuotaItemPriceDataFromXml, which keeps the first price it sees.
            _quotaItemPrice(quotaCode) = price
        End Sub

        ''' <summary>
        ''' 添加组件属性
        ''' </summary>
        ''' <param name="dicProperty">组件属性集合</param>
        ''' <param name="propertyId">属性HashId，若设置为0，则默认软件自动赋值，非0值则使用传入的Id</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AddComponentProperty(dicProperty As Dictionary(Of String, String), Optional propertyId As Integer = 0) As Integer Implements IProjectDocument.AddComponentProperty
            ' The component is built even when its id turns out to exist already, because its hash
            ' is needed whenever propertyId is 0.
            Dim componentData As AzComponent = ComponentMethod.CreateComponent(dicProperty)
            ' Passing 0 makes the property hash the key. A non-zero id is used as given even if it
            ' differs from the hash, which is the mismatch CorrectErrorComponentProperty
            ' reconciles.
            If propertyId = 0 Then
                propertyId = componentData.GetPropertyHash()
            End If
            ' An existing key is returned without replacing the stored component or its
            ' sub-mapping, so equal property sets share one entry. Example: adding the same
            ' dictionary twice returns the same hash both times and stores it once.
            If dicComponent.ContainsKey(propertyId) Then Return propertyId

            dicComponent.Add(propertyId, componentData)
            ' Compound types also register their parts as separate components and record the
            ' parent-to-part ids.
            AddSubComponentIdMapping(componentData, propertyId)
            Return propertyId
        End Function

        ''' <summary>
        ''' 添加组件属性2
        ''' </summary>
        ''' <param name="dicProperty">组件属性集合</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AddComponentProperty2(dicProperty As Dictionary(Of String, String)) As Integer Implements IProjectDocument.AddComponentProperty2
            Dim componentData As AzComponent = ComponentMethod.CreateComponent(dicProperty)
            Dim propertyId As Integer = componentData.GetPropertyHash()
            ' Unlike AddComponentProperty, an existing entry under the same hash is overwritten
            ' and its sub-mapping is rebuilt.
            dicComponent(propertyId) = componentData
            AddSubComponentIdMapping(componentData, propertyId)
            Return propertyId
        End Function

        ''' <summary>
        ''' 新建一个单项工程
        ''' </summary>
        ''' <param name="singleProjectName">单项工程命名</param>
        ''' <param name="singleProjId">单项工程ID(不填，则默认赋值)</param>
        ''' <returns>返回成功添加的单项工程对象，失败返回Nothing</returns>
        ''' <exception cref="Exception">已存在同名的单项工程</exception>
        Public Overridable Function AddSingleProject(singleProjectName As String, Optional singleProjId As UShort = 0) As SingleProject
            '去除两端空格
            singleProjectName = singleProjectName.Trim()
            ' The name check uses the trimmed name, so " A " collides with an existing "A"; a
            ' duplicate throws instead of returning Nothing.
            If IsSingleProjectExist(singleProjectName) Then Throw New Exception("新建单项工程失败，已存在名为""" & singleProjectName & """的单项工程。")

            ' An ID of 0, or one already in use, is replaced by one above the current maximum, so
            ' a requested ID is used only when it is free. Example: IDs 1 and 4 exist and 4 is
            ' requested, so 5 is assigned.
            If singleProjId = 0 OrElse IsSingleProjectExist(singleProjId) Then
                singleProjId = GetNextSingleProjectId()
            End If

            ' The new project is bound to this document when it is constructed, which the
            ' protected AddSingleProject overload checks before appending it.
            Dim singleProj As New SingleProject(singleProjId, Me)

            singleProj.Name = singleProjectName
            ' Resolves to the Protected overload that takes a SingleProject and appends it to
            ' lisSingleProject.
            AddSingleProject(singleProj)
            Return singleProj
        End Function

        ''' <summary>
        ''' 清楚所有单项工程数据
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearSingleProject()
            ' Each project's Clear runs before the list is emptied, because afterwards the
            ' projects can no longer be reached from this document.
            For Each singleProject In lisSingleProject
                singleProject.Clear()
            Next
            lisSingleProject.Clear()
        End Sub

        ''' <summary>
        ''' 修正组件属性Id错误(用于修改工程文档后台数据)
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CorrectErrorComponentProperty()
            Dim propertyId = 0

            ''将属性ID不一致的组件纠正到正确的属性ID组件
            Dim dicComponentArray() = dicComponent.ToArray
            ' Iterates a snapshot array because the loop writes into dicComponent, and a live
            ' enumeration would fail after that change.
            For i = 0 To dicComponentArray.Length - 1
                Dim kvr = dicComponentArray(i)
                propertyId = kvr.Value.GetPropertyHash()
                ' Entries whose key already equals the current hash are skipped. Otherwise a deep
                ' clone is stored under the recomputed hash and the old key stays; for example, a
                ' component stored under 100 that now hashes to 250 ends up present under both
                ' keys.
                If propertyId = kvr.Key Then Continue For

                '修正已经分配属性Id但不一致时出错
                dicComponent(propertyId) = kvr.Value.DeepClone()
            Next

            ' The second pass rebuilds every parent-to-part mapping from the parent component as
            ' it is now, again over a snapshot because entries are removed and re-added inside the
            ' loop.
            Dim keyValueArray() = dicSubComponentIdMapping.ToArray
            For Each keyValue As KeyValuePair(Of Integer, Integer()) In keyValueArray
                Dim parentId = keyValue.Key
                Dim componentData = dicComponent(keyValue.Key)

                ' The old mapping is removed first so that each branch below can Add the rebuilt
                ' id array without a duplicate-key error.
                dicSubComponentIdMapping.Remove(parentId)

                '新添加ID与子组件属性对的关系
                Select Case componentData.ComponentType
                    ' The pipe and the first wire are registered only when absent; the mapping
                    ' holds two ids, or three when a second wire exists.
                    Case AzComponentType.配线配管
                        Dim wiringPipe = DirectCast(componentData, WiringPipe)

                        Dim pipeId = wiringPipe.Pipe.GetPropertyHash()
                        If dicComponent.ContainsKey(pipeId) = False Then dicComponent.Add(pipeId, wiringPipe.Pipe)

                        Dim conductorWire1Id = wiringPipe.Wiring1.GetPropertyHash()
                        If dicComponent.ContainsKey(conductorWire1Id) = False Then dicComponent.Add(conductorWire1Id, wiringPipe.Wiring1)

                        If wiringPipe.Wiring2 Is Nothing Then
                            dicSubComponentIdMapping.Add(parentId, {pipeId, conductorWire1Id})
                        Else
                            Dim conductorWire2Id = wiringPipe.Wiring2.GetPropertyHash()
                            If dicComponent.ContainsKey(conductorWire2Id) = False Then dicComponent.Add(conductorWire2Id, wiringPipe.Wiring2)
                            dicSubComponentIdMapping.Add(parentId, {pipeId, conductorWire1Id, conductorWire2Id})
                        End If
                    Case AzComponentType.普通配线
                        Dim wiringIdList As New List(Of Integer)(2)

                        Dim generalWiring = DirectCast(componentData, GeneralWiring)
                        ' Both wires go through the same loop and a missing second wire is
                        ' skipped, so the mapping holds one or two ids.
                        Dim conductorWireArray = New Wiring() {generalWiring.Wiring1, generalWiring.Wiring2}
                        For Each conductorWire In conductorWireArray
                            If conductorWire Is Nothing Then Continue For

                            Dim deepClonedData = conductorWire
                            '与生活给排水一致，暂时将竖着穿与不走线隐藏
                            If generalWiring.WiringType = WiringType.电线 AndAlso generalWiring.LayType = WiringLayType.Threading Then
                                ' For 电线 laid as Threading, each part is stored as a clone with
                                ' LayType UnderGround. Its hash therefore differs from the wire
                                ' held inside the parent, and that wire is left unchanged.
                                deepClonedData = conductorWire.DeepClone
                                deepClonedData.LayType = WiringLayType.UnderGround
                            End If
                            Dim conductorWireId = deepClonedData.GetPropertyHash()
                            wiringIdList.Add(conductorWireId)
                            If dicComponent.ContainsKey(conductorWireId) = False Then dicComponent.Add(conductorWireId, deepClonedData)
                        Next
                        dicSubComponentIdMapping.Add(parentId, wiringIdList.ToArray)
                    Case AzComponentType.冷媒管
                        ' Gas pipe first, fluid pipe second, the same order that
                        ' AddSubComponentIdMapping records.
                        Dim cmpData = DirectCast(componentData, AirConditionPipe)
                        Dim gasPipeId = cmpData.GasPipe.GetPropertyHash()
                        If dicComponent.ContainsKey(gasPipeId) = False Then dicComponent.Add(gasPipeId, cmpData.GasPipe)
                        Dim fluidPipeId = cmpData.FluidPipe.GetPropertyHash()
                        If dicComponent.ContainsKey(fluidPipeId) = False Then dicComponent.Add(fluidPipeId, cmpData.FluidPipe)
                        dicSubComponentIdMapping.Add(parentId, {gasPipeId, fluidPipeId})
                    Case AzComponentType.风管堵板
                        Dim cmpData = DirectCast(componentData, AirDuctSealBoard)
                        ' The seal board is represented by the air duct it converts to, stored as
                        ' its single part.
                        Dim airDuctSise = cmpData.ConvertToAirDuct()
                        Dim cmpId = airDuctSise.GetPropertyHash
                        If dicComponent.ContainsKey(cmpId) = False Then dicComponent.Add(cmpId, airDuctSise)
                        dicSubComponentIdMapping.Add(parentId, {cmpId})
                    Case Else
                        ' All other types keep their previous child ids unchanged.
                        dicSubComponentIdMapping.Add(parentId, keyValue.Value)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' 导出工程文档模版数据
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function ExportTemplate(elecKindProj As ElectricKindProject, plumKindProj As PlumbingKindProject, hvacKindProj As HvacKindProject) As XmlDocument
            Dim xmlTemplate As New XmlDocument
            Dim xmlDeclaration = xmlTemplate.CreateXmlDeclaration("1.0", "UTF-8", "yes")
            xmlTemplate.AppendChild(xmlDeclaration)

            Dim nodeTemplate = xmlTemplate.CreateElement("Template")
            ' Pattern and TemplateVersion are stamped on the root; ImportTemplate reads only child
            ' nodes and does not check these attributes.
            nodeTemplate.SetAttribute("Pattern", Pattern.ToString)
            nodeTemplate.SetAttribute("Version", TemplateVersion.ToString)
            xmlTemplate.AppendChild(nodeTemplate)

            '全局计算参数
            _calcParamManager.WriteToXml(nodeTemplate)
            '清单定额匹配数据
            WriteUserMatchDataToXml(nodeTemplate)
            '清单定额预算价匹配数据
            WriteQuotaPriceDataToXml(nodeTemplate)
            '公式显示配置
            _optionsShowSumFormula.WriteToXml(nodeTemplate)

            '工程类别数据
            Dim nodeKindProjectItem As XmlElement = xmlTemplate.CreateElement("KindProjectItem")
            ' Any of the three kind projects may be Nothing and is then skipped, so a template
            ' holds zero to three KindProject nodes.
            Dim hashKindProj As KindProjectBase() = {elecKindProj, plumKindProj, hvacKindProj}
            For Each kindProj As KindProjectBase In hashKindProj
                If kindProj Is Nothing Then Continue For

                Dim nodeKindProj As XmlElement = xmlTemplate.CreateElement("KindProject")
                ' The SpecialityCategory attribute holds the enum name, which ImportTemplate
                ' matches by XPath against 电气工程, 水暖工程 and 通风空调.
                nodeKindProj.SetAttribute("SpecialityCategory", kindProj.SpecialityCategory.ToString())
                '工程类别计算参数
                kindProj.WriteCalcParamToXml(nodeKindProj)
                '工程类别物理量分组统计汇总参数(包括汇总表达式)
                kindProj.PhysicalQuantityItem.WriteGroupSumParam(nodeKindProj)
                '工程类别汇总条件
                kindProj.SumConditionManager.WriteToXml(nodeKindProj)
                '工程类别系统
                kindProj.SystemManager.WriteToXml(nodeKindProj)

                nodeKindProjectItem.AppendChild(nodeKindProj)
            Next
            nodeTemplate.AppendChild(nodeKindProjectItem)

            Return xmlTemplate
        End Function

        ''' <summary>
        ''' 导出工程文档数据(包括清单工程量)
        ''' </summary>
        ''' <param name="hashExportKindProjData">需要清单量的工程类别导出清单工程量、清单单位、工程编号、专项名称等，所有需要导出的工程类别均需要包含其清单组件</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExportToLORVEVIA(Optional hashExportKindProjData As HashSet(Of KindProjectBase) = Nothing) As XmlDocument
            Dim xmlLorvevia = New XmlDocument
            ' Declared as GB2312, while ExportTemplate declares UTF-8; XmlDocument.Save uses the
            ' declared encoding when writing to a file or stream.
            Dim xmlDeclaration = xmlLorvevia.CreateXmlDeclaration("1.0", "GB2312", "yes")
            xmlLorvevia.AppendChild(xmlDeclaration)

            Dim nodeProj = xmlLorvevia.CreateElement("gczjwj")
            With nodeProj
                ' Only the project name varies; the remaining root attributes are constant
                ' strings.
                .SetAttribute("gcmc", ProjectProperty.Name)
                .SetAttribute("ver", "1.0")
                .SetAttribute("jjlx", "工程量清单计价")
                .SetAttribute("bzlb", "预算")
                .SetAttribute("isfirstkzj", "false")
                .SetAttribute("dispzylb", "17安装")
                .SetAttribute("zylb", "安装")
                .SetAttribute("gfyear", "13清单")
            End With

            ' The optional set is passed on as it is, Nothing included, so each single project
            ' decides which kind projects it writes.
            For Each sp In lisSingleProject
                sp.WriteToLORVEVIA(nodeProj, hashExportKindProjData)
            Next

            xmlLorvevia.AppendChild(nodeProj)

            Return xmlLorvevia
        End Function

        ''' <summary>
        ''' 导出工程文档数据
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Function ExportToXml() As XmlDocument
            Dim xmlProject = New XmlDocument
            ' No XML declaration is added; the ProjectData root carries the attributes that the
            ' XML constructor and ReadFromXml parse back.
            Dim eleProjectData = xmlProject.CreateElement("ProjectData")

            eleProjectData.SetAttribute("Province", Province.ToString)
            eleProjectData.SetAttribute("Pattern", Pattern.ToString)
            eleProjectData.SetAttribute("MaterialPrice", MaterialPrice)
            eleProjectData.SetAttribute("MachineryPrice", MachineryPrice)
            eleProjectData.SetAttribute("IsDisplayPrice", IsDisplayPrice.ToString)
            eleProjectData.SetAttribute("BillTag", BillQuotaManager.BillTag.ToString())
            eleProjectData.SetAttribute("QuotaTag", BillQuotaManager.QuotaTag.ToString())
            ' SaveTime is written for information only; ReadFromXml does not read it back.
            eleProjectData.SetAttribute("SaveTime", Date.Now.ToString())
            eleProjectData.SetAttribute("VentilationAccept", ventilationCode.ToString())
            ' Always written as CurVersion, so a file saved after an upgrade is not upgraded again
            ' on the next load.
            eleProjectData.SetAttribute("Version", CurVersion.ToString())

            '工程基本信息
            ProjectProperty.WriteDataToXmlNode(eleProjectData)

            '公式显示选项写入
            _optionsShowSumFormula.WriteToXml(eleProjectData)

            '写入组件数据(专项名称、工程编号、清单工程量、工料机计算结果等存储在实体集合中)
            Dim eleProjCmp = xmlProject.CreateElement("ComponentItem")
            ' Every stored component, parts included, becomes a Component element whose ID is its
            ' dictionary key, not a recomputed hash.
            For Each compeonentItem In dicComponent
                Dim eleCmp = xmlProject.CreateElement("Component")
                eleCmp.SetAttribute("ID", compeonentItem.Key.ToString)

                ' Child ids are joined with a leading comma, which Mid then strips. Example: parts
                ' {12, 34} give ",12,34" and ChildId "12,34". A component without parts gets an
                ' empty ChildId, which ReadFromXml treats as having no mapping.
                If dicSubComponentIdMapping.ContainsKey(compeonentItem.Key) Then
                    Dim strSubPropertyId As String = Nothing
                    For Each subId In dicSubComponentIdMapping(compeonentItem.Key)
                        strSubPropertyId &= "," & subId
                    Next
                    eleCmp.SetAttribute("ChildId", Mid(strSubPropertyId, 2))
                Else
                    eleCmp.SetAttribute("ChildId", "")
                End If

                ' Each property becomes a Name/Value pair, the same shape ReadFromXml collects and
                ' passes to ComponentMethod.CreateComponent.
                Dim dicProperty = compeonentItem.Value.GetComponentProperty()

                For Each pro In dicProperty
                    Dim elePro = xmlProject.CreateElement("Property")
                    elePro.SetAttribute("Name", pro.Key)
                    elePro.SetAttribute("Value", pro.Value)
                    eleCmp.AppendChild(elePro)
                Next
                eleProjCmp.AppendChild(eleCmp)
            Next
            eleProjectData.AppendChild(eleProjCmp)


            '系统专业设置保存
            Dim nodeSysManagers = xmlProject.CreateElement("SystemManagers")

            ' The managers are Nothing in Basic documents, so SystemManagers may be written with
            ' no children.
            If _electricSystemManager IsNot Nothing Then _electricSystemManager.WriteToXml(nodeSysManagers)
            If _plumSystemManager IsNot Nothing Then _plumSystemManager.WriteToXml(nodeSysManagers)
            If _hvacSystemManager IsNot Nothing Then _hvacSystemManager.WriteToXml(nodeSysManagers)

            eleProjectData.AppendChild(nodeSysManagers)
            WriteUserMatchDataToXml(eleProjectData)
            WriteQuotaPriceDataToXml(eleProjectData)
            '全局计算参数
            If CalculateParameter.InitializeComplete Then
                ' Skipped until initialisation has completed; ReadFromXml accepts a file without
                ' this node and keeps the parameters it already holds.
                CalculateParameter.WriteToXml(eleProjectData)
            End If

            '单项工程数据存储
            Dim singleProjectLis = xmlProject.CreateElement("SingleProjectItem")
            ' Single projects are written in list order, so a reorder made with SwopSingleProject
            ' survives a reload.
            For i = 0 To lisSingleProject.Count - 1
                lisSingleProject(i).WriteToXml(singleProjectLis)
            Next
            eleProjectData.AppendChild(singleProjectLis)

            xmlProject.AppendChild(eleProjectData)
            Return xmlProject
        End Function

        ''' <summary>
        ''' 导出工程文档到Excel文档
        ''' </summary>
        ''' <param name="exportArgs"></param>
        ''' <param name="hashExportKindProject">需要导出清单的所有工程类别</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExportToXls(exportArgs As ExportExcelArgs, Optional hashExportKindProject As HashSet(Of KindProjectBase) = Nothing) As Workbook
            Dim excelReportProject As New Workbook
            ' The template workbook is chosen by the requested file version and must contain a
            ' sheet named Cover, which is filled below.
            Dim bytesExcelTemplate As Byte() = ConfigFile.GetExcelReporterTemplate(exportArgs.FileVersion)
            excelReportProject.LoadDocument(bytesExcelTemplate)

            Dim worksheet = excelReportProject.Worksheets("Cover")
            ' Renamed after the lookup by name, so the template must still use the name Cover.
            worksheet.Name = "封面"
            worksheet.Cells("C6").Value = ProjectProperty.Name
            worksheet.Cells("C7").Value = ProjectProperty.DevelopUnit
            worksheet.Cells("C8").Value = ProjectProperty.WriteUnit
            worksheet.Cells("C9").Value = ProjectProperty.Writer
            worksheet.Cells("C10").Value = ProjectProperty.WriteDate

            '单项工程输出
            For Each singleProject In lisSingleProject
                ' Each single project writes its own sheets into the same workbook, optionally
                ' limited to the given kind projects.
                singleProject.WriteToExcel(excelReportProject, exportArgs, hashExportKindProject)
            Next

            ' Each RemoveAt(1) shifts the next sheet down to index 1, so these four calls delete
            ' whatever occupies indexes 1 to 4 once all single projects are written; index 0 is
            ' kept and made active.
            excelReportProject.Worksheets.RemoveAt(1)
            excelReportProject.Worksheets.RemoveAt(1)
            excelReportProject.Worksheets.RemoveAt(1)
            excelReportProject.Worksheets.RemoveAt(1)
            excelReportProject.Sheets.ActiveSheet = excelReportProject.Sheets.Item(0)
            Return excelReportProject
        End Function

        ''' <summary>
        ''' 获取组件数据
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponent(propertyId As Integer) As AzComponent Implements IProjectDocument.GetComponent
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                ' Returns a deep clone so callers cannot change the stored component behind its
                ' hash key; GetComponentById gives the stored instance to friend code.
                Return componentData.DeepClone()
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 获取组件清单特征整合字符串(将ModifySimpleProperty使用的清单子目名称整合)
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponentBillWorkCharacter(propertyId As Integer) As String
            Dim componentData As AzComponent = GetComponentById(propertyId)
            If componentData Is Nothing Then Return Nothing

            ' Types whose configuration has no bill feature names produce Nothing rather than an
            ' empty string.
            Dim cptConfig = BaseConfig.GetComponentConfig(componentData.ComponentType)
            If cptConfig.BillFeatureNames Is Nothing Then Return Nothing

            Dim iNum = 0
            Dim strCharacter As String = Nothing
            Dim dicPropertyItem = GetComponentProperty(propertyId)
            ' Numbering counts only the names present on the component, so a configured name that
            ' is absent leaves no gap in the numbers. Example: names X, Y and Z with Y absent give
            ' "1、X：…" and "2、Z：…".
            For Each name In cptConfig.BillFeatureNames
                If dicPropertyItem.ContainsKey(name) = False Then Continue For

                iNum += 1
                strCharacter &= vbCrLf & iNum & "、" & name & "：" & dicPropertyItem(name)
            Next

            ' Every line was prefixed with vbCrLf, so Trim removes the leading break; Nothing
            ' means none of the configured names were found.
            Return If(strCharacter Is Nothing, Nothing, strCharacter.Trim())
        End Function

        ''' <summary>
        ''' 获取组件名称
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponentName(propertyId As Integer) As String Implements IProjectDocument.GetComponentName
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                Return componentData.Name
            Else
                ' An unknown id gives an empty string, while GetComponent and GetComponentProperty
                ' give Nothing.
                Return ""
            End If
        End Function

        ''' <summary>
        ''' 获取组件属性集合(只读)
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponentProperty(propertyId As Integer) As Dictionary(Of String, String) Implements IProjectDocument.GetComponentProperty
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                Return componentData.GetComponentProperty()
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 获取属性值
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <param name="propertyName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponentPropertyValue(propertyId As Integer, propertyName As String) As String
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                Dim propertyValue As String = Nothing
                Dim dicProperty = componentData.GetComponentProperty
                If dicProperty.TryGetValue(propertyName, propertyValue) Then
                    '至少存在属性名称，则返回它的属性值
                    Return propertyValue
                Else
                    ' A missing property name and an unknown id both give an empty string, so
                    ' callers cannot tell the two apart from the result.
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' 获取组件类型
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComponentType(propertyId As Integer) As AzComponentType Implements IProjectDocument.GetComponentType
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                Return componentData.ComponentType
            Else
                ' AzComponentType.未定义 signals an unknown id.
                Return AzComponentType.未定义
            End If
        End Function

        ''' <summary>
        ''' 获取工程类别根据标识
        ''' </summary>
        ''' <param name="kindProjId">工程类别标识</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetKindProjectById(kindProjId As Byte) As KindProjectBase
            Dim kindProject As KindProjectBase = Nothing
            ' Single projects are searched in list order and the first match wins; the result is
            ' Nothing when no single project has that id.
            For Each singleProject In lisSingleProject
                kindProject = singleProject.GetKindProject(kindProjId)
                If kindProject IsNot Nothing Then
                    Exit For
                End If
            Next

            Return kindProject
        End Function

        ''' <summary>
        ''' 获取单项工程根据单向工程标识
        ''' </summary>
        ''' <param name="singleProjectId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSingleProjectById(singleProjectId As UShort) As SingleProject
            For Each singleProject In lisSingleProject
                If singleProject.ID = singleProjectId Then Return singleProject
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' 获取单项工程根据名称
        ''' </summary>
        ''' <param name="name"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSingleProjectByName(name As String) As SingleProject
            For Each singleProject In lisSingleProject
                ' Compares the name as given, without trimming, while AddSingleProject trims names
                ' before storing them.
                If singleProject.Name = name Then Return singleProject
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' 获取系统类型
        ''' </summary>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSystemType(propertyId As Integer) As AzSystemType
            If dicComponent.ContainsKey(propertyId) Then
                Return dicComponent(propertyId).SystemType
            End If

            ' For an unknown id this returns Nothing, which is converted to the default value of
            ' AzSystemType.
            Return Nothing
        End Function

        ''' <summary>
        ''' 获取用户选择的清单匹配情况
        ''' </summary>
        ''' <param name="propertyId">组件属性Hash值</param>
        ''' <returns>返回BillItemData定额数据对象，如果未应用则返回Nothing(不一定代表提取清单编号没有对应的清单)</returns>
        ''' <remarks></remarks>
        Public Function GetUserBillMatch(propertyId As Integer) As BillItemData Implements IProjectDocument.GetUserBillMatch
            Dim kvr As New KeyValuePair(Of Integer, Integer())
            ' Only a positive bill id counts as a match; entries that hold quotas alone keep key 0
            ' and produce Nothing.
            If _userComponentMatchs.TryGetValue(propertyId, kvr) AndAlso kvr.Key > 0 Then
                Return _billQuotaManager.GetBillItemById(kvr.Key)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 获取用户选择的清单匹配情况
        ''' </summary>
        ''' <param name="propertyId">组件属性Hash值</param>
        ''' <returns>返回QuotaItemData定额数据对象</returns>
        ''' <remarks></remarks>
        Public Function GetUserQuotaMatch(propertyId As Integer) As QuotaItemData() Implements IProjectDocument.GetUserQuotaMatch
            Dim kvr As New KeyValuePair(Of Integer, Integer())
            ' Each stored quota id is resolved through the BillQuotaManager in stored order; a
            ' missing entry or missing quota ids give an empty array, never Nothing.
            If _userComponentMatchs.TryGetValue(propertyId, kvr) AndAlso kvr.Value IsNot Nothing Then
                Dim cnt As Integer = kvr.Value.Length
                Dim resultList(cnt - 1) As QuotaItemData
                For i = 0 To cnt - 1
                    resultList(i) = _billQuotaManager.GetQuotaItemById(kvr.Value(i))
                Next
                Return resultList
            Else
                Return New QuotaItemData() {}
            End If
        End Function


        ''' <summary>
        ''' 导入工程文档模版数据
        ''' </summary>
        ''' <param name="xmlTemplate">工程文档模版数据</param>
        ''' <param name="importOptions">导入的选项</param>
        ''' <remarks>该版本支持工程文档模版导入</remarks>
        Public Overridable Sub ImportTemplate(xmlTemplate As XmlDocument, importOptions As OptionsTemplateImport)
            Dim nodeGlobalCalcParam As XmlElement
            Dim nodeUserMatchs As XmlNode
            '导入全局计算字段
            If importOptions.GlobalCalcParam Then
                ' Each option flag imports one section independently; sections that are not
                ' selected keep their current values.
                nodeGlobalCalcParam = xmlTemplate.SelectSingleNode("/Template/CalculateParameter")
                _calcParamManager.ReadFromXml(nodeGlobalCalcParam)
            End If

            '导入公式显示配置
            If importOptions.OptionsShowSumFormula Then
                Dim nodeShowFormula As XmlElement = xmlTemplate.SelectSingleNode("/Template/OptionsShowSumFormula")
                _optionsShowSumFormula.ReadFromXml(nodeShowFormula)
            End If

            '导入组件与定额匹配数据
            If importOptions.UserMatchData Then
                nodeUserMatchs = xmlTemplate.SelectSingleNode("/Template/UserMatchItem")
                ' ReadUserMatchDataFromXml clears the existing matches first, so this replaces all
                ' current bill and quota choices instead of merging with them.
                ReadUserMatchDataFromXml(nodeUserMatchs)
            End If

            ' With no kind projects to import into, the per-speciality sections are skipped.
            If importOptions.KindProjectItem.Count = 0 Then Exit Sub

            ' The nodes are looked up once by the SpecialityCategory name that ExportTemplate
            ' writes; a speciality absent from the template yields Nothing, and its kind projects
            ' are skipped.
            Dim nodeElec = xmlTemplate.SelectSingleNode("/Template/KindProjectItem/KindProject[@SpecialityCategory='电气工程']")
            Dim nodePlumb = xmlTemplate.SelectSingleNode("/Template/KindProjectItem/KindProject[@SpecialityCategory='水暖工程']")
            Dim nodeHvac = xmlTemplate.SelectSingleNode("/Template/KindProjectItem/KindProject[@SpecialityCategory='通风空调']")
            For Each importOptionsKindProject In importOptions.KindProjectItem
                Dim nodeKindProject As XmlNode = Nothing
                Select Case importOptionsKindProject.Key.SpecialityCategory
                    Case AzSpecialityCategory.电气工程
                        nodeKindProject = nodeElec
                    Case AzSpecialityCategory.水暖工程
                        nodeKindProject = nodePlumb
                    Case AzSpecialityCategory.通风空调
                        nodeKindProject = nodeHvac
                End Select
                If nodeKindProject Is Nothing Then Continue For

                ' The option key is cast to KindProjectBase to reach the kind-project members; a
                ' key of another type throws InvalidCastException.
                Dim kindProject = DirectCast(importOptionsKindProject.Key, KindProjectBase)
                If importOptionsKindProject.Value.PhysicalGroupParam Then
                    '导入物理量分组汇总数据
                    kindProject.PhysicalQuantityItem.ReadGroupSumParam(nodeKindProject)
                End If
                If importOptionsKindProject.Value.SumCondition Then
                    '导入汇总条件数据
                    Dim nodeSumCondition = nodeKindProject.SelectSingleNode("./SumCondition")
                    ' The node is passed even when it is absent, so
                    ' SumConditionManager.ReadFromXml receives Nothing for a template without
                    ' SumCondition.
                    kindProject.SumConditionManager.ReadFromXml(nodeSumCondition)
                End If
                If importOptionsKindProject.Value.SystemItem Then
                    '导入系统数据
                    Dim nodeSystem = nodeKindProject.SelectSingleNode("./SystemItem")
                    ' Systems are imported only when the template has a SystemItem node.
                    If nodeSystem IsNot Nothing Then kindProject.SystemManager.ImportFromXml(nodeSystem)
                End If

                '导入计算参数数据
                Dim nodeCalcParam = nodeKindProject.SelectSingleNode("./CalculateParameter")
                ' Calculation parameters are read for every matched kind project, with
                ' CalcParamItem choosing which ones; no flag skips this step.
                kindProject.ReadCalcParamFromXml(nodeCalcParam, importOptionsKindProject.Value.CalcParamItem)
            Next
        End Sub

        ''' <summary>
        ''' 根据属性Hash值检查组件是否已经存在
        ''' </summary>
        ''' <param name="propertyId">组件属性Hash值</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsComponentExist(propertyId As Integer) As Boolean Implements IProjectDocument.IsComponentExist
            Return dicComponent.ContainsKey(propertyId)
        End Function

        ''' <summary>
        ''' 是否已预算存在单价价格(匹配了好定额)
        ''' </summary>
        ''' <param name="quotaCode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsExistQuotaPrice(quotaCode As String) As Boolean
            Return _quotaItemPrice.ContainsKey(quotaCode)
        End Function

        ''' <summary>
        ''' 检查单项工程是否已存在
        ''' </summary>
        ''' <param name="singleProjectName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsSingleProjectExist(singleProjectName As String) As Boolean
            For Each singleProj In lisSingleProject
                If singleProj.Name = singleProjectName Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' 删除现有工程中的图元
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub NotifyDeleteGraphic(e As GraphicIdsEventArgs)
            RaiseEvent NeedDeleteGraphics(Me, e)
        End Sub

        ''' <summary>
        ''' 触发获取指定图元ID在平面的范围
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub NotifyGetRegionName(e As NeedRegionNameEventArgs)
            If e Is Nothing Then Exit Sub

            RaiseEvent NeedRegionName(Me, e)
        End Sub

        ''' <summary>
        ''' 删除工程类别(视图专用)
        ''' </summary>
        ''' <param name="kindProject"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RemoveKindProject(kindProject As KindProjectBase) As Boolean
            ' A kind project belonging to another document returns False with no changes; its own
            ' single project carries out the removal.
            If kindProject.SingleProject.ProjectDocument.Equals(Me) = False Then Return False

            Return kindProject.SingleProject.RemoveKindProject(kindProject)
        End Function

        ''' <summary>
        ''' 删除单项工程(视图专用)
        ''' </summary>
        ''' <param name="singleProject"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function RemoveSingleProject(singleProject As SingleProject) As Boolean
            If singleProject.ProjectDocument.Equals(Me) = False Then Return False

            ' The project's data is cleared before removal; the result is whether List.Remove
            ' found it.
            singleProject.Clear()
            Return lisSingleProject.Remove(singleProject)
        End Function

        ''' <summary>
        ''' 交换单项工程(视图删除)
        ''' </summary>
        ''' <param name="singleProject1"></param>
        ''' <param name="singleProjec2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SwopSingleProject(singleProject1 As SingleProject, singleProjec2 As SingleProject) As Boolean
            ' Projects from another document throw, while passing the same project twice, or one
            ' missing from the list, returns False.
            If singleProject1.ProjectDocument.Equals(Me) = False Then Throw New Exception("""singleProject1""不属于当前工程文档！")
            If singleProjec2.ProjectDocument.Equals(Me) = False Then Throw New Exception("""singleProject2""不属于当前工程文档！")
            If singleProject1.Equals(singleProjec2) Then Return False

            Dim index1 = lisSingleProject.IndexOf(singleProject1)
            If index1 < 0 Then Return False
            Dim index2 = lisSingleProject.IndexOf(singleProjec2)
            If index2 < 0 Then Return False

            lisSingleProject.Remove(singleProject1)
            lisSingleProject.Remove(singleProjec2)
            ' Inserting at the lower index first keeps the higher index valid. Example: in
            ' [A,B,C], swapping A and C removes both to give [B], inserts C at 0 for [C,B], then
            ' inserts A at 2 for [C,B,A]. The Else branch does the same when the first argument
            ' sits later in the list.
            If index1 < index2 Then
                lisSingleProject.Insert(index1, singleProjec2)
                lisSingleProject.Insert(index2, singleProject1)
            Else
                lisSingleProject.Insert(index2, singleProject1)
                lisSingleProject.Insert(index1, singleProjec2)
            End If

            Return True
        End Function

        ''' <summary>
        ''' 添加单项工程
        ''' </summary>
        ''' <param name="singleProject"></param>
        ''' <remarks></remarks>
        Protected Sub AddSingleProject(singleProject As SingleProject)
            ' A project built for another document is ignored without an exception or a result.
            If singleProject.ProjectDocument.Equals(Me) Then lisSingleProject.Add(singleProject)
        End Sub

        ''' <summary>
        ''' 根据属性Hash值获取组件
        ''' </summary>
        ''' <param name="propertyId">组件属性Hash值</param>
        ''' <returns>返回Azcomponent对象</returns>
        ''' <remarks></remarks>
        Protected Friend Function GetComponentById(propertyId As Integer) As AzComponent
            Dim componentData As AzComponent = Nothing
            If dicComponent.TryGetValue(propertyId, componentData) Then
                Return componentData
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 根据属性Hash值，获取下一级或最底层的属性Hash值
        ''' </summary>
        ''' <param name="propertyId">组件属性Hash值</param>
        ''' <returns>返回null，表示没有下一级；返回Integer()数组(不为空且Length大于0),为下一级或最底层的属性Hash值(有些组件存在两层属性)</returns>
        ''' <remarks></remarks>
        Protected Friend Function GetComponentSubPropertyId(propertyId As Integer) As Integer()
            Dim subPropertyId As Integer() = Nothing
            ' Returns the stored array itself, so a caller that changes its elements changes the
            ' mapping.
            If dicSubComponentIdMapping.TryGetValue(propertyId, subPropertyId) Then
                Return subPropertyId
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 获取下一个单项工程标识(单项工程唯一)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetNextSingleProjectId() As UShort
            If lisSingleProject.Count = 0 Then Return 1

            ' Starts at 1, takes the largest existing ID and adds one, so gaps are never reused.
            ' Example: IDs 2, 7 and 3 give 8; a lone project with ID 0 gives 2.
            Dim id As UShort = 1
            For Each singleProj In lisSingleProject
                If singleProj.ID > id Then id = singleProj.ID
            Next

            ' The sum is computed as Integer, so when the largest ID is 65535 the conversion back
            ' to UShort throws OverflowException.
            Return CType(id + 1, UShort)
        End Function

        ''' <summary>
        ''' 检查单项工程是否已存在
        ''' </summary>
        ''' <param name="singleProjectId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function IsSingleProjectExist(singleProjectId As UShort) As Boolean
            For Each singleProj In lisSingleProject
                If singleProj.ID = singleProjectId Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' 读取工程文档的物理量数据
        ''' </summary>
        ''' <param name="xmlDoc"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overridable Function ReadFromXml(xmlDoc As XmlDocument) As Boolean
            ' /ProjectData must exist, since every later read in this method uses it or paths
            ' below it.
            Dim eleProjectData As XmlElement = xmlDoc.SelectSingleNode("/ProjectData")
            Dim dblVersion As Double
            ' A missing or unparsable Version skips the version check entirely, and the file is
            ' read as the current layout.
            If Double.TryParse(eleProjectData.GetAttribute("Version"), dblVersion) Then
                ' Rounding to one decimal lets the 0.1 steps below land exactly on 3.0 and 3.1
                ' despite binary floating point. Example: 2.8 steps to 2.9, then 3.0, where
                ' Update3_0To3_1 runs, and stops at 3.1.
                dblVersion = Math.Round(dblVersion, 1)
                ' A file newer than this code returns False, which the XML constructor turns into
                ' an exception.
                If dblVersion > CurVersion Then
                    Return False
                ElseIf dblVersion < CurVersion Then
                    While dblVersion < CurVersion
                        Select Case dblVersion
                            Case TemplateVersion
                                Update3_0To3_1(xmlDoc)
                        End Select

                        dblVersion = Math.Round(dblVersion + 0.1, 1)
                    End While
                End If
            End If

            Dim nodeProjProperty = xmlDoc.SelectSingleNode("/ProjectData/ProjProperty")
            _projectProperty.ReadDataFromXmlNode(nodeProjProperty)

            ' Assigning the tags may raise the BillQuotaManager change events. This happens before
            ' UserMatchItem is read, so any reset made by the handlers cannot wipe the saved
            ' matches.
            _billQuotaManager.BillTag = eleProjectData.GetAttribute("BillTag")
            _billQuotaManager.QuotaTag = eleProjectData.GetAttribute("QuotaTag")
            MaterialPrice = eleProjectData.GetAttribute("MaterialPrice")
            MachineryPrice = eleProjectData.GetAttribute("MachineryPrice")
            ' An unparsable IsDisplayPrice leaves the value False, because Boolean.TryParse writes
            ' False on failure.
            Boolean.TryParse(eleProjectData.GetAttribute("IsDisplayPrice"), IsDisplayPrice)

            '公式配置
            Dim nodeShowFormula = xmlDoc.SelectSingleNode("/ProjectData/OptionsShowSumFormula")
            If nodeShowFormula IsNot Nothing Then
                _optionsShowSumFormula.ReadFromXml(nodeShowFormula)
            End If

            '创建工程的3D组件数据
            Dim dicProperty As New Dictionary(Of String, String)
            ' ComponentItem must be present; each Component child supplies its id, an optional
            ' child id list and its property pairs.
            Dim nodeCmpItem = xmlDoc.SelectSingleNode("/ProjectData/ComponentItem")
            For Each eleCmp As XmlElement In nodeCmpItem.ChildNodes
                ' The saved id is used as the key without recomputing the hash, so a component
                ' saved under a non-hash id keeps that id.
                Dim propertyId As Integer = CInt(eleCmp.GetAttribute("ID"))

                '将存在子组件的Id数据存入集合中
                Dim strChildId As String = eleCmp.GetAttribute("ChildId")
                ' A ChildId of "12,34" becomes the mapping {12, 34}, while an empty ChildId adds
                ' no mapping; a non-numeric entry makes CInt throw.
                If strChildId.Length > 0 Then
                    Dim idArray() As String = strChildId.Split(","c)
                    Dim intIdArray(idArray.Length - 1) As Integer
                    For i = 0 To idArray.Length - 1
                        intIdArray(i) = CInt(idArray(i))
                    Next
                    dicSubComponentIdMapping.Add(propertyId, intIdArray)
                End If

                ' One dictionary is cleared and refilled for each component before that component
                ' is created from it.
                dicProperty.Clear()
                For Each proItem As XmlElement In eleCmp.ChildNodes
                    dicProperty.Add(proItem.GetAttribute("Name"), proItem.GetAttribute("Value"))
                Next
                ' Dictionary.Add throws if two Component elements share an ID.
                dicComponent.Add(propertyId, ComponentMethod.CreateComponent(dicProperty))
            Next

            '系统专业设置读取
            Dim nodeSysManagers = xmlDoc.SelectSingleNode("/ProjectData/SystemManagers")
            If nodeSysManagers IsNot Nothing Then
                ' Children are dispatched by their SpecialityCategory name; names other than the
                ' three specialities are ignored.
                For Each elemSysManager As XmlElement In nodeSysManagers.ChildNodes
                    Dim sysManagerType = elemSysManager.GetAttribute("SpecialityCategory")
                    If sysManagerType = AzSpecialityCategory.电气工程.ToString Then
                        _electricSystemManager.ReadFromXml(elemSysManager)
                    ElseIf sysManagerType = AzSpecialityCategory.水暖工程.ToString Then
                        _plumSystemManager.ReadFromXml(elemSysManager)
                    ElseIf sysManagerType = AzSpecialityCategory.通风空调.ToString Then
                        _hvacSystemManager.ReadFromXml(elemSysManager)
                    End If

                Next
            End If

            '读取用户定额清单匹配数据
            Dim nodeUserMatchs = xmlDoc.SelectSingleNode("/ProjectData/UserMatchItem")
            ' Replaces any matches currently held.
            ReadUserMatchDataFromXml(nodeUserMatchs)
            Dim nodeQuotaPrices = xmlDoc.SelectSingleNode("/ProjectData/QuotaPriceMatchItem")
            ReadQuotaItemPriceDataFromXml(nodeQuotaPrices)

            '读取工程计算参数数据
            Dim nodeCalculateParam = xmlDoc.SelectSingleNode("/ProjectData/CalculateParameter")
            ' Without this node the parameters keep whatever state they already had.
            If nodeCalculateParam IsNot Nothing Then
                _calcParamManager.ReadFromXml(nodeCalculateParam)
            End If

            '读取单项工程数据
            Dim singleProjParams = xmlDoc.SelectSingleNode("/ProjectData/SingleProjectItem")
            For Each emlSignProj As XmlElement In singleProjParams.ChildNodes
                ' Single projects are recreated through AddSingleProject, so names are trimmed and
                ' duplicate names throw; a stored ID that is 0 or already taken is replaced by the
                ' next free one.
                Dim singleProject = AddSingleProject(emlSignProj.GetAttribute("Name"), CUShort(emlSignProj.GetAttribute("ID")))
                singleProject.ReadFromXml(emlSignProj)
            Next

            ' Always True once reading gets this far; the version check is the only source of
            ' False.
            Return True
        End Function

        ''' <summary>
        ''' Explicit interface implementation that forwards to the overridable ReadFromXml, so an
        ''' override in a derived class is also used when called through IProjectDocument.
        ''' </summary>
        Private Function IProjectDocument_ReadFromXml(xmlDoc As XmlDocument) As Boolean Implements IProjectDocument.ReadFromXml
            Return ReadFromXml(xmlDoc)
        End Function

        ''' <summary>
        ''' 读取属性数据
        ''' </summary>
        ''' <param name="xmlDoc"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function ReadPropertyFromXml(xmlDoc As XmlDocument) As Boolean
            Dim nodeCptPropertysItem As XmlElement = xmlDoc.SelectSingleNode("/ProjectData/CptPropertys")
            ' The CptPropertys section is optional; without it the dictionary stays empty and the
            ' method still returns True.
            If nodeCptPropertysItem IsNot Nothing Then
                Dim iHashCodeId = 0
                For Each nodePropertys As XmlElement In nodeCptPropertysItem.ChildNodes
                    iHashCodeId = CInt(nodePropertys.GetAttribute("HashCodeId"))

                    Dim dicCptPros As New Dictionary(Of String, String)
                    For Each nodeProperty As XmlElement In nodePropertys.ChildNodes
                        dicCptPros.Add(nodeProperty.GetAttribute("Name"), nodeProperty.GetAttribute("Value"))
                    Next
                    ' A repeated HashCodeId, or a repeated Name within one entry, throws from
                    ' Dictionary.Add.
                    _dicCptProperty.Add(iHashCodeId, dicCptPros)
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' 读取单个的清单定额工程规则
        ''' </summary>
        ''' <param name="xmlDoc"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function ReadSingleBillQuotaRulesFromXml(xmlDoc As XmlDocument) As Boolean
            Dim nodeSingleBillQuotaRules As XmlElement = xmlDoc.SelectSingleNode("/ProjectData/SingleBillQuotaRulesItem")
            If nodeSingleBillQuotaRules IsNot Nothing Then
                Dim realityModel As RealityModel = Nothing
                Dim dicCptProp As Dictionary(Of String, String) = Nothing
                ' Parses one SingleItem into a ComponentsPartsModel. GraphicId, FloorNum,
                ' SystemId, PropertyId and RegionId are converted with CInt, CSByte and CLng, so a
                ' missing value, or one out of range such as FloorNum 200, throws.
                Dim funcGetComponentsPartsModel = Function(node As XmlElement)
                                                      Dim tempComputeItemName As ComputationalItemType = ComputationalItemType.未知
                                                      ' An unparsable ComputeItemName falls back to
                                                      ' ComputationalItemType.未知.
                                                      [Enum].TryParse(node.GetAttribute("ComputeItemName"), tempComputeItemName)
                                                      Dim componentsPartsModel = New ComponentsPartsModel(CInt(node.GetAttribute("GraphicId")), CSByte(node.GetAttribute("FloorNum")), CInt(node.GetAttribute("SystemId")), CInt(node.GetAttribute("PropertyId")), tempComputeItemName, CLng(node.GetAttribute("RegionId")))
                                                      componentsPartsModel.Formula = node.GetAttribute("Formula")
                                                      Return componentsPartsModel
                                                  End Function
                For Each nodeRules As XmlElement In nodeSingleBillQuotaRules.SelectNodes("./SingleRealityRules")
                    Dim propertyId = nodeRules.GetAttribute("PropertyId")
                    Dim elementId = nodeRules.GetAttribute("ElementId")

                    ' Rules whose PropertyId has no entry from the CptPropertys section are
                    ' skipped without error.
                    If _dicCptProperty.TryGetValue(CInt(propertyId), dicCptProp) Then
                        realityModel = New RealityModel(dicCptProp, CInt(propertyId))
                        For Each real As XmlElement In nodeRules.SelectNodes("./RealityRules")
                            ' A RealityRules node with a Bill attribute feeds the Qd list, and one
                            ' with a Quota attribute feeds the De list; a node with both counts as
                            ' Bill, and a node with neither is ignored.
                            If real.HasAttribute("Bill") Then
                                For Each re As XmlElement In real.SelectNodes("./SingleItem")
                                    realityModel.QdRulesFormulaList.Add(funcGetComponentsPartsModel(re))
                                Next
                            ElseIf real.HasAttribute("Quota") Then
                                For Each re As XmlElement In real.SelectNodes("./SingleItem")
                                    realityModel.DeRulesFormulaList.Add(funcGetComponentsPartsModel(re))
                                Next
                            End If
                        Next
                        ' One RealityModel is added per accepted SingleRealityRules node, even
                        ' when both of its rule lists end up empty.
                        _listRealityModel.Add(realityModel)
                    End If
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' 获取定额相应的预算单价(不存在则返回-1)
        ''' </summary>
        ''' <param name="quotaCode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetQuotaItemPrice(quotaCode As String) As Double
            Dim price As Double = 0
            ' -1 marks an unknown code so that a stored price of 0 can still be told apart.
            If _quotaItemPrice.TryGetValue(quotaCode, price) Then
                Return price
            Else
                Return -1
            End If
        End Function

        Friend Sub OnReportDataChanged(e As ReportDataChangedEventArgs)
            RaiseEvent ReportDataChanged(Me, e)
        End Sub

        Friend Sub OnPhysicalQuantityChanged(e As PhysicalQuantityChangedEventArgs)
            RaiseEvent PhysicalQuantityChanged(Me, e)
        End Sub

        Friend Sub OnPhysicalQuantityPropertyChanging(e As PhysicalQuantityPropertyChangingEventArgs)
            RaiseEvent PhysicalQuantityPropertyChanging(Me, e)
        End Sub

        Friend Sub OnPhysicalQuantityPropertyChanged(e As PhysicalQuantityPropertyChangedEventArgs)
            RaiseEvent PhysicalQuantityPropertyChanged(Me, e)
            ' After the specific event, the general PhysicalQuantityChanged event is also raised
            ' with type PropertyChanged, so subscribers to the general event see property edits
            ' too.
            RaiseEvent PhysicalQuantityChanged(Me, New PhysicalQuantityChangedEventArgs(e.QuantityData, PhysicalQuantityChangedType.PropertyChanged))
        End Sub

        Friend Sub OnRefreshingPhysicalQuantity(e As RefreshPhysicalQuantityEventArgs)
            If e Is Nothing Then Exit Sub

            RaiseEvent RefreshingPhysicalQuantity(Me, e)
        End Sub

        Friend Sub OnRefreshedPhysicalQuantity(e As RefreshPhysicalQuantityEventArgs)
            If e Is Nothing Then Exit Sub

            RaiseEvent RefreshedPhysicalQuantity(Me, e)
        End Sub

        ''' <summary>
        ''' 添加子组件属性Id与子属性Id之间的映射关系
        ''' </summary>
        ''' <param name="componentData"></param>
        ''' <param name="propertyId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function AddSubComponentIdMapping(componentData As AzComponent, propertyId As Integer) As Boolean
            ' Only the five compound types listed here register their parts as separate
            ' components, each under its own hash, and record the parent id against the part ids;
            ' every other type returns False and gets no mapping.
            Select Case componentData.ComponentType
                Case AzComponentType.配线配管
                    Dim wiringPipe = DirectCast(componentData, WiringPipe)

                    Dim pipeId = wiringPipe.Pipe.GetPropertyHash()
                    ' For 配线配管 the pipe and first wire are added only when absent, while the
                    ' second wire is always written; 金属软管配线 overwrites all three.
                    If dicComponent.ContainsKey(pipeId) = False Then dicComponent.Add(pipeId, wiringPipe.Pipe)

                    Dim conductorWire1Id = wiringPipe.Wiring1.GetPropertyHash()
                    If dicComponent.ContainsKey(conductorWire1Id) = False Then dicComponent.Add(conductorWire1Id, wiringPipe.Wiring1)

                    ' The mapping holds [pipe, wire1], or [pipe, wire1, wire2] when a second wire
                    ' exists, and replaces any earlier mapping for this parent.
                    If wiringPipe.Wiring2 Is Nothing Then
                        dicSubComponentIdMapping(propertyId) = {pipeId, conductorWire1Id}
                    Else
                        Dim conductorWire2Id = wiringPipe.Wiring2.GetPropertyHash()
                        dicComponent(conductorWire2Id) = wiringPipe.Wiring2
                        dicSubComponentIdMapping(propertyId) = {pipeId, conductorWire1Id, conductorWire2Id}
                    End If
                Case AzComponentType.金属软管配线
                    Dim wiringPipe = DirectCast(componentData, MetalPipeWiring)

                    Dim pipeId = wiringPipe.Pipe.GetPropertyHash()
                    dicComponent(pipeId) = wiringPipe.Pipe

                    Dim conductorWire1Id = wiringPipe.Wiring1.GetPropertyHash()
                    dicComponent(conductorWire1Id) = wiringPipe.Wiring1

                    If wiringPipe.Wiring2 Is Nothing Then
                        dicSubComponentIdMapping(propertyId) = {pipeId, conductorWire1Id}
                    Else
                        Dim conductorWire2Id = wiringPipe.Wiring2.GetPropertyHash()
                        dicComponent(conductorWire2Id) = wiringPipe.Wiring2
                        dicSubComponentIdMapping(propertyId) = {pipeId, conductorWire1Id, conductorWire2Id}
                    End If
                Case AzComponentType.普通配线
                    Dim wiringIdList As New List(Of Integer)(2)

                    Dim generalWiring = DirectCast(componentData, GeneralWiring)
                    Dim conductorWireArray = New Wiring() {generalWiring.Wiring1, generalWiring.Wiring2}
                    For Each conductorWire In conductorWireArray
                        If conductorWire Is Nothing Then Continue For

                        Dim deepClonedData = conductorWire
                        '与生活给排水一致，暂时将竖着穿与不走线隐藏
                        If generalWiring.WiringType = WiringType.电线 AndAlso generalWiring.LayType = WiringLayType.Threading Then
                            ' A 电线 laid as Threading stores each wire as a clone with LayType
                            ' UnderGround, so the part's hash differs from the wire held by the
                            ' parent, which is not altered. Example: a parent with two such wires
                            ' maps to the ids of two UnderGround clones.
                            deepClonedData = deepClonedData.DeepClone
                            deepClonedData.LayType = WiringLayType.UnderGround
                        End If
                        Dim conductorWireId = deepClonedData.GetPropertyHash()
                        wiringIdList.Add(conductorWireId)
                        dicComponent(conductorWireId) = deepClonedData
                    Next
                    ' Holds one or two ids, depending on whether the second wire is set.
                    dicSubComponentIdMapping(propertyId) = wiringIdList.ToArray
                ' Gas pipe id first, fluid pipe id second.
                Case AzComponentType.冷媒管
                    Dim cmpData = DirectCast(componentData, AirConditionPipe)
                    Dim cmpId = cmpData.GasPipe.GetPropertyHash
                    dicComponent(cmpId) = cmpData.GasPipe
                    Dim cmpId2 = cmpData.FluidPipe.GetPropertyHash
                    dicComponent(cmpId2) = cmpData.FluidPipe
                    dicSubComponentIdMapping(propertyId) = {cmpId, cmpId2}
                Case AzComponentType.风管堵板
                    Dim cmpData = DirectCast(componentData, AirDuctSealBoard)
                    ' The seal board's single part is the air duct it converts to.
                    Dim airDuctSise = cmpData.ConvertToAirDuct()
                    Dim cmpId = airDuctSise.GetPropertyHash
                    dicComponent(cmpId) = airDuctSise
                    dicSubComponentIdMapping(propertyId) = {cmpId}
                Case Else
                    Return False
            End Select

            Return True
        End Function

        ''' <summary>
        ''' 当清单标识发生改变时，重置所有用户对清单进行的匹配
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub _billQuoatManager_BillTagChanged(sender As Object, e As EventArgs)
            '重新设置自定义清单匹配数据，将清单ID重新选择为0，并检查是否存在需要进行删除的定额定额匹配
            Dim hashUserComponentMatchs As New Dictionary(Of Integer, KeyValuePair(Of Integer, Integer()))
            ' Rebuilds the matches, keeping only entries that have quota ids and resetting their
            ' bill id to 0; entries that hold only a bill are dropped. Example: {7:(5,{9})}
            ' becomes {7:(0,{9})}, and {8:(5,Nothing)} disappears.
            For Each kvr In _userComponentMatchs
                If kvr.Value.Value Is Nothing Then Continue For

                hashUserComponentMatchs.Add(kvr.Key, New KeyValuePair(Of Integer, Integer())(0, kvr.Value.Value))
            Next
            _userComponentMatchs.Clear()
            ' The field is replaced with the rebuilt dictionary, which is why it is not ReadOnly.
            _userComponentMatchs = hashUserComponentMatchs

            '删除所有的工程量计算的清单工程量数据对象
            For Each singleProject In lisSingleProject
                ' Every kind project of every single project loses its user bill choices and its
                ' bill/quota quantity data.
                For Each kindProj As KindProjectBase In singleProject.KindProjectItem
                    kindProj.UserComponentBill.Clear()
                    kindProj.BillQuotaQuantityItem.Clear()
                Next
            Next
        End Sub

        ''' <summary>
        ''' 当定额标识(提取清单编号)发生改变时，重置所有用户对清单进行的匹配
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub _billQuoatManager_QuotaTagChanged(sender As Object, e As EventArgs)
            '重新设置自定义清单匹配数据，将清单ID重新选择为0，并检查是否存在需要进行删除的定额定额匹配
            Dim hashUserComponentMatchs As New Dictionary(Of Integer, KeyValuePair(Of Integer, Integer()))
            ' Mirror of the bill handler: entries with a positive bill id are kept with their
            ' quota ids set to Nothing, and all others are dropped. Example: {7:(5,{9})} becomes
            ' {7:(5,Nothing)}, and {8:(0,{9})} disappears.
            For Each kvr In _userComponentMatchs
                If kvr.Value.Key <= 0 Then Continue For

                hashUserComponentMatchs.Add(kvr.Key, New KeyValuePair(Of Integer, Integer())(kvr.Value.Key, Nothing))
            Next
            _userComponentMatchs.Clear()
            _userComponentMatchs = hashUserComponentMatchs

            '删除所有的工程量计算的清单工程量数据对象
            For Each singleProject In lisSingleProject
                ' Clears the user quota choices and the bill/quota quantity data in every kind
                ' project.
                For Each kindProj As KindProjectBase In singleProject.KindProjectItem
                    kindProj.UserComponentQuota.Clear()
                    kindProj.BillQuotaQuantityItem.Clear()
                Next
            Next

        End Sub

        ''' <summary>
        ''' 读取工程文档的定额预算单价匹配数据
        ''' </summary>
        ''' <param name="nodeQuotaPrices"></param>
        ''' <remarks></remarks>
        Private Sub ReadQuotaItemPriceDataFromXml(nodeQuotaPrices As XmlNode)
            If nodeQuotaPrices Is Nothing Then Exit Sub

            For Each nodeQuotaPrice As XmlElement In nodeQuotaPrices.ChildNodes
                ' A code that is already present, whether set earlier in memory or earlier in this
                ' node, keeps its first price; CDbl throws on a non-numeric price.
                If _quotaItemPrice.ContainsKey(nodeQuotaPrice.GetAttribute("QuotaBH")) Then Continue For

                _quotaItemPrice.Add(nodeQuotaPrice.GetAttribute("QuotaBH"), CDbl(nodeQuotaPrice.GetAttribute("QuotaItemPrice")))
            Next
        End Sub

        Private Sub ReadUserMatchDataFromXml(nodeUserMatchs As XmlNode)
            ' Existing matches are discarded before loading.
            _userComponentMatchs.Clear()
            For Each nodeUserMatch As XmlElement In nodeUserMatchs.ChildNodes
                '形成定额的数据
                Dim strQuotaId = nodeUserMatch.GetAttribute("QuotaId")
                Dim quotaIdArray As Integer() = Nothing
                ' An empty QuotaId yields Nothing rather than an empty array, matching the empty
                ' attribute that WriteUserMatchDataToXml writes for Nothing. Example: "3,8" gives
                ' {3, 8}.
                If strQuotaId.Length > 0 Then
                    Dim stringArray() As String = strQuotaId.Split(","c)
                    ReDim quotaIdArray(stringArray.Length - 1)
                    For i = 0 To stringArray.Length - 1
                        quotaIdArray(i) = CInt(stringArray(i))
                    Next
                End If

                ' A duplicate PropertyId throws from Dictionary.Add; BillId 0 is stored as given
                ' and means no bill.
                _userComponentMatchs.Add(CInt(nodeUserMatch.GetAttribute("PropertyId")), New KeyValuePair(Of Integer, Integer())(CInt(nodeUserMatch.GetAttribute("BillId")), quotaIdArray))
            Next
        End Sub

        ''' <summary>
        ''' 存储定额预算单价匹配数据
        ''' </summary>
        ''' <param name="nodeParent"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function WriteQuotaPriceDataToXml(nodeParent As XmlElement) As XmlElement
            ' Builds one PriceMatch per code, in dictionary order, under a QuotaPriceMatchItem
            ' appended to the parent; ReadQuotaItemPriceDataFromXml reads QuotaBH and
            ' QuotaItemPrice back.
            Dim nodeQuotaPriceMatchItem As XmlElement = nodeParent.OwnerDocument.CreateElement("QuotaPriceMatchItem")
            For Each kvr As KeyValuePair(Of String, Double) In _quotaItemPrice
                Dim elemQuotaPriceMatch = nodeParent.OwnerDocument.CreateElement("PriceMatch")
                elemQuotaPriceMatch.SetAttribute("QuotaBH", kvr.Key.ToString)
                elemQuotaPriceMatch.SetAttribute("QuotaItemPrice", kvr.Value.ToString)
                nodeQuotaPriceMatchItem.AppendChild(elemQuotaPriceMatch)
            Next
            nodeParent.AppendChild(nodeQuotaPriceMatchItem)

            Return nodeQuotaPriceMatchItem
        End Function

        ''' <summary>
        ''' 存储用户主动修改的组件与定额匹配关系
        ''' </summary>
        ''' <param name="nodeParent"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function WriteUserMatchDataToXml(nodeParent As XmlElement) As XmlElement
            Dim nodeUserMatchItem As XmlElement = nodeParent.OwnerDocument.CreateElement("UserMatchItem")
            For Each item In _userComponentMatchs
                Dim nodeUserMatch = nodeParent.OwnerDocument.CreateElement("UserMatch")
                nodeUserMatch.SetAttribute("PropertyId", item.Key.ToString)
                nodeUserMatch.SetAttribute("BillId", item.Value.Key.ToString)
                ' Nothing quotas become an empty QuotaId; otherwise the ids are joined with a
                ' leading comma that Mid strips, so {3, 8} gives "3,8".
                If item.Value.Value Is Nothing Then
                    nodeUserMatch.SetAttribute("QuotaId", "")
                Else
                    Dim strQuotaIds As String = Nothing
                    For Each quotaId In item.Value.Value
                        strQuotaIds &= "," & quotaId
                    Next
                    nodeUserMatch.SetAttribute("QuotaId", Mid(strQuotaIds, 2))
                End If

                nodeUserMatchItem.AppendChild(nodeUserMatch)
            Next
            nodeParent.AppendChild(nodeUserMatchItem)

            Return nodeUserMatchItem
        End Function
        ''' <summary>
        ''' 版本3_0=>版本3_1
        ''' </summary>
        ''' <param name="xmlDoc"></param>
        ''' <remarks></remarks>
        Private Sub Update3_0To3_1(xmlDoc As XmlDocument)
            '单项工程节点数据
            Dim nodeSingleProject = xmlDoc.SelectSingleNode("/ProjectData/SingleProjectItem")
            '遍历所有单项工程节点
            For Each elemSingleProj As XmlElement In nodeSingleProject.ChildNodes
                ' Each single project element must contain ProjectKindItem, because its children
                ' are walked without a check.
                Dim nodeKProjItem = elemSingleProj.SelectSingleNode("./ProjectKindItem")

                '遍历所有工程类别中的汇总函数节点
                For Each elemKproject As XmlElement In nodeKProjItem.ChildNodes
                    ' Turns SumItem{F1, F2} into SumItem{QuantityDatas{F1, F2}, MatchDatas{}}: the
                    ' existing children move into a new QuantityDatas node, followed by an empty
                    ' MatchDatas node.
                    Dim nodeSumItem = elemKproject.SelectSingleNode("./SumItem")
                    Dim nodeAddDateItem = xmlDoc.CreateElement("QuantityDatas")
                    ' The children are copied to a list first because AppendChild moves each node
                    ' out of SumItem, which would disturb a live ChildNodes enumeration.
                    Dim listQuantityDatas As New List(Of XmlElement)(nodeSumItem.ChildNodes.Count)
                    For Each elemQuantityFunc As XmlElement In nodeSumItem.ChildNodes
                        listQuantityDatas.Add(elemQuantityFunc)
                    Next
                    For Each elemQuantityData In listQuantityDatas
                        nodeAddDateItem.AppendChild(elemQuantityData)
                    Next
                    nodeSumItem.AppendChild(nodeAddDateItem)
                    Dim nodeMatchItem = xmlDoc.CreateElement("MatchDatas")
                    nodeSumItem.AppendChild(nodeMatchItem)
                Next
            Next
        End Sub


        Public Sub NotifyExecuteExtensibleEvent(e As ProjectDocumentExtensibleEventArgs) Implements IProjectDocument.NotifyExecuteExtensibleEvent
        End Sub

    End Class

End Namespace
