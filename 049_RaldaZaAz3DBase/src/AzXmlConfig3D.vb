' Reads an XML configuration document rooted at AZConfig and turns its sections into typed lists:
' component types with their parameter properties, specialties with classification items, unit
' conversion factors, property formats, classification match keywords, and a
' project/specialty/system hierarchy. Each constructor loads the document, reads the project type,
' builds the component type model, indexes its type entries by Id, and then builds the RuleId map.
' Most other lists are parsed on first property access and cached, while CptTypeModel is parsed
' again on every read. An optional appended XML file merges extra parameter properties into
' matching component types, and it only takes effect on model builds that run after it is loaded.
Imports System.Xml

Public Class AzXmlConfig3D
    ''' <summary>
    ''' Source document that every parser in the class queries, using paths under the AZConfig root.
    ''' </summary>
    Private mXmlDoc As XmlDocument = Nothing

    ''' <summary>
    ''' Typed as Object, so calls on it are late-bound; it stays Nothing until
    ''' AppendCommopentTypeByAZTZFile loads a file, and AddAppendXml returns early while it is
    ''' Nothing.
    ''' </summary>
    Private mAppendXmlDoc As Object = Nothing
    ''' <summary>
    ''' 参数项目列表
    ''' </summary>
    ''' <remarks></remarks>
    Private _CptTypeModel As CptTypeModel = Nothing

    ''' <summary>
    ''' Keeps 产品 only when the root has no ProjectType attribute; GetProjectType overwrites it
    ''' otherwise.
    ''' </summary>
    Private _projectType As ProjectType = ProjectType.产品

    ''' <summary>
    ''' 项目类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProjectType As ProjectType
        Get
            Return _projectType
        End Get
    End Property

    ''' <summary>
    ''' 参数项目列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CptTypeModel() As CptTypeModel
        Get
            ' Each read parses the Root section again and replaces the stored model, so every call
            ' returns a new instance: edits made to an earlier returned model are not seen by
            ' later callers, while an append file loaded after construction is merged into each
            ' new build.
            _CptTypeModel = GetCptTypeModel()
            Return _CptTypeModel
        End Get
    End Property

    Private _CptTypePrerytFormatList As List(Of ClassProertyFormat)
    ''' <summary>
    ''' 参数格式列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CptTypePrerytFormatList() As List(Of ClassProertyFormat)
        Get
            ' Parsed from the document on the first read and cached afterwards, so callers share
            ' one list and their edits persist; UnitList, SpecialtysByCptTypeList,
            ' SystemHierarchyList and RuleIdBySpenClassNameList use the same pattern.
            If _CptTypePrerytFormatList Is Nothing Then
                _CptTypePrerytFormatList = GetCptTypePrerytFormat()
            End If
            Return _CptTypePrerytFormatList
        End Get
    End Property


    Private _UnitList As List(Of Unit)
    ''' <summary>
    ''' 单位列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UnitList() As List(Of Unit)
        Get
            If _UnitList Is Nothing Then
                _UnitList = GetUnitList()
            End If
            Return _UnitList
        End Get
    End Property

    Private _CptTypeMatchKeyList As List(Of ClassificationKey)
    ''' <summary>
    ''' 构件类型分类匹配关键字列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CptTypeMatchKeyList() As List(Of ClassificationKey)
        Get
            If _CptTypeMatchKeyList Is Nothing Then
                _CptTypeMatchKeyList = GetCptTypeMatchKeyList()
            End If
            Return _CptTypeMatchKeyList
        End Get
        Set(ByVal value As List(Of ClassificationKey))
            ' Replaces the cached list; assigning Nothing makes the next read parse
            ' ClassificationKeyConvert again.
            _CptTypeMatchKeyList = value
        End Set
    End Property

    Private _SpecialtysByCptTypeList As List(Of SpecialtyItem)
    ''' <summary>
    ''' 专业列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SpecialtysByCptTypeList() As List(Of SpecialtyItem)
        Get
            If _SpecialtysByCptTypeList Is Nothing Then
                _SpecialtysByCptTypeList = GetSpecialtysByCptTypeList()
            End If
            Return _SpecialtysByCptTypeList
        End Get
    End Property

    Private _SystemHierarchyList As List(Of Speci_System_Project)
    ''' <summary>
    ''' 工程、专业、系统层级列表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SystemHierarchyList() As List(Of Speci_System_Project)
        Get
            If _SystemHierarchyList Is Nothing Then
                _SystemHierarchyList = GetSystemHierarchyList()
            End If
            Return _SystemHierarchyList
        End Get
    End Property

    ''' <summary>
    ''' Maps a RuleId to "specialty|component"; it is filled in the constructor, so the lazy branch
    ''' below only runs if the field is Nothing.
    ''' </summary>
    Private _ruleIdBySpenClassNameList As Dictionary(Of String, String)
    Public ReadOnly Property RuleIdBySpenClassNameList() As Dictionary(Of String, String)
        Get
            If _ruleIdBySpenClassNameList Is Nothing Then
                _ruleIdBySpenClassNameList = GetRuleIdBySpenClassNameList()
            End If
            Return _ruleIdBySpenClassNameList
        End Get
    End Property

    ''' <summary>
    ''' Walks three levels of SystemHierarchy: project elements, their speciality children, and
    ''' those children's system elements. Each For Each casts child nodes to XmlElement, so every
    ''' child at these levels must be an element; a comment or text node would fail the cast.
    ''' </summary>
    Private Function GetSystemHierarchyList() As List(Of Speci_System_Project)
        Dim list As List(Of Speci_System_Project) = New List(Of Speci_System_Project)()
        Dim systemHierarchyNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/SystemHierarchy")
        For Each projectElement As XmlElement In systemHierarchyNode.ChildNodes
            Dim project As Speci_System_Project = New Speci_System_Project()
            project.ID = projectElement.GetAttribute("ID")
            project.Name = projectElement.GetAttribute("Name")
            ' Creates the list only when the new object doesn't already supply one, so the Add
            ' calls below always have a target.
            If project.SpecialityList Is Nothing Then
                project.SpecialityList = New List(Of Speci_System_Speciality)()
            End If

            For Each speElement As XmlElement In projectElement.ChildNodes
                Dim speciality As Speci_System_Speciality = New Speci_System_Speciality()
                speciality.ID = speElement.GetAttribute("ID")
                speciality.Name = speElement.GetAttribute("Name")
                If speciality.SystemList Is Nothing Then
                    speciality.SystemList = New List(Of Speci_System_System)()
                End If

                For Each sysElement As XmlElement In speElement.ChildNodes
                    Dim system As Speci_System_System = New Speci_System_System()
                    ' Missing attributes are read as empty strings by GetAttribute, so an
                    ' incomplete system element still produces an entry.
                    system.ID = sysElement.GetAttribute("ID")
                    system.Code = sysElement.GetAttribute("Code")
                    system.Type = sysElement.GetAttribute("Type")
                    speciality.SystemList.Add(system)
                Next

                project.SpecialityList.Add(speciality)
            Next

            list.Add(project)
        Next

        Return list
    End Function

    ''' <summary>
    ''' 初始化构造
    ''' </summary>
    ''' <param name="filePath">文件路径</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal filePath)
        ' In a new instance the field is still Nothing at this point, so a fresh document is
        ' always created here.
        If mXmlDoc Is Nothing Then
            mXmlDoc = New XmlDocument()
        End If


        ' filePath is untyped, so the Load overload is chosen at run time; a string is taken as a
        ' path or URI. A missing file or malformed XML makes the exception escape the constructor.
        mXmlDoc.Load(filePath)

        ' The order matters: GetdicCptTypeId needs the model, and GetRuleIdBySpenClassNameList
        ' calls GetCPTId, which loops over _dicCptTypeId; with the dictionary still Nothing that
        ' loop would throw. No append file exists yet, so the model built here contains no
        ' appended properties.
        GetProjectType()
        _CptTypeModel = GetCptTypeModel()
        GetdicCptTypeId(_CptTypeModel)

        _ruleIdBySpenClassNameList = GetRuleIdBySpenClassNameList()
    End Sub
    ''' <summary>
    ''' Id-to-name index of the model's type entries (IsType "1"); GetCPTId and GetCPTName read it.
    ''' </summary>
    Dim _dicCptTypeId As Dictionary(Of Integer, String)

    Public Sub New(xmlDoc As XmlDocument)
        ' Keeps the caller's document rather than a copy, so later changes the caller makes to it
        ' reach any lazily parsed list that has not been read yet.
        mXmlDoc = xmlDoc

        GetProjectType()
        _CptTypeModel = GetCptTypeModel()
        GetdicCptTypeId(_CptTypeModel)

        _ruleIdBySpenClassNameList = GetRuleIdBySpenClassNameList()
    End Sub
    Private Sub GetdicCptTypeId(ByVal m As CptTypeModel)
        _dicCptTypeId = New Dictionary(Of Integer, String)()

        ' Only entries whose IsType is "1" are indexed, and for a repeated Id the first name wins:
        ' with Id 5 named "Beam" and then Id 5 named "Column", 5 maps to "Beam", and
        ' GetCPTId("Column") returns 0.
        For Each c In m.ParamTypeList.Where(Function(x) x.IsType = "1").Select(Function(x) New With {.Id = x.Id, .Name = x.Name})

            If Not _dicCptTypeId.ContainsKey(c.Id) Then
                _dicCptTypeId.Add(c.Id, c.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取项目类型
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetProjectType()
        ' The result of SelectSingleNode is converted implicitly to XmlElement; if the document's
        ' root is not AZConfig it is Nothing and the HasAttribute call throws.
        Dim azConfigNode As XmlElement = mXmlDoc.SelectSingleNode("AZConfig")
        If azConfigNode.HasAttribute("ProjectType") Then
            ' The value may be an enum member name or a number. A numeric string parses even if no
            ' member has that value. When parsing fails, TryParse still writes the enum's zero
            ' value into _projectType, which is not necessarily 产品.
            [Enum].TryParse(Of ProjectType)(azConfigNode.GetAttribute("ProjectType"), _projectType)
        End If
    End Sub

    ''' <summary>
    ''' 从xml里面获取单位转换xml
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UnitConvertXml() As Xml.XmlDocument
        Dim doc As Xml.XmlDocument = New XmlDocument()
        ' The new root is spelled AzConfig, not AZConfig as in the source, so code reading the
        ' result must use this spelling.
        Dim azConfigNode As XmlElement = doc.CreateElement("AzConfig")
        doc.AppendChild(azConfigNode)
        Dim oldUnitConvert As XmlElement = mXmlDoc.SelectSingleNode("AZConfig/UnitConvert")
        Dim newUnitConvert As XmlElement = doc.CreateElement("UnitConvert")
        ' Copying through InnerXml serializes the children and parses them into the new document,
        ' so the result shares no nodes with mXmlDoc; if the source has no UnitConvert section,
        ' oldUnitConvert is Nothing and this throws.
        newUnitConvert.InnerXml = oldUnitConvert.InnerXml
        azConfigNode.AppendChild(newUnitConvert)

        ' Empty ComponentData and ComponentTypeMatch sections follow UnitConvert in the returned
        ' document.
        azConfigNode.AppendChild(doc.CreateElement("ComponentData"))
        azConfigNode.AppendChild(doc.CreateElement("ComponentTypeMatch"))
        Return doc

    End Function

    ''' <summary>
    ''' 获取参数项目规则ID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpecialtyItemRuleId(speName As String, cptName As String) As String
        ' The return value is String.Empty when the specialty is not found, but Nothing when the
        ' specialty exists and either has no item list or has no item with that name, because the
        ' null-conditional chain yields Nothing.
        Dim ruleId As String = String.Empty
        Dim specialty As SpecialtyItem = SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = speName)
        If specialty IsNot Nothing Then
            ruleId = specialty.ClassificationItemList?.FirstOrDefault(Function(x) x.Name = cptName)?.RuleId
        End If
        Return ruleId
    End Function

    ''' <summary>
    ''' 根据规则ID获取构件类型名称
    ''' </summary>
    ''' <param name="ruleId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpecialtyItemRuleId(ruleId As String) As String
        ' Looks up the RuleId map: if RuleId "R1" sits under specialty "A" on item "B", the result
        ' is "A|B"; an unknown id gives an empty string.
        Dim retStr As String = String.Empty
        If RuleIdBySpenClassNameList.ContainsKey(ruleId) Then
            retStr = RuleIdBySpenClassNameList(ruleId)
        End If
        Return retStr
    End Function
    Private Function GetRuleIdBySpenClassNameList() As Dictionary(Of String, String)
        ' One entry per distinct RuleId, and the first occurrence in document order wins. Items
        ' without a RuleId attribute all share the key "", so only the first of them is recorded.
        Dim retDic As Dictionary(Of String, String) = New Dictionary(Of String, String)()
        Dim specialtysNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/Specialtys")
        Dim ruleId As String = String.Empty
        Dim cptId As Integer = 0
        Dim speName As String = String.Empty
        Dim cptName As String = String.Empty
        For Each speNode As XmlElement In specialtysNode.ChildNodes
            speName = speNode.GetAttribute("Name")
            For Each cptNode As Xml.XmlElement In speNode.ChildNodes
                cptId = Me.GetCPTId(cptNode.GetAttribute("Name"))
                cptName = cptNode.GetAttribute("Name")
                ruleId = cptNode.GetAttribute("RuleId")
                If Not retDic.ContainsKey(ruleId) Then
                    retDic.Add(ruleId, String.Format("{0}|{1}", speName, cptName))
                End If

            Next
        Next
        Return retDic
    End Function

    ''' <summary>
    ''' One SpecialtyItem per Specialtys child, with its child elements as classification items.
    ''' OrderId goes through CInt, so a missing or non-numeric value throws and stops the whole
    ''' parse.
    ''' </summary>
    Private Function GetSpecialtysByCptTypeList() As List(Of SpecialtyItem)
        Dim list As List(Of SpecialtyItem) = New List(Of SpecialtyItem)()
        Dim specialtysNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/Specialtys")
        For Each speNode As XmlElement In specialtysNode.ChildNodes
            Dim spe As SpecialtyItem = New SpecialtyItem()
            spe.Name = speNode.GetAttribute("Name")
            spe.OrderId = CInt(speNode.GetAttribute("OrderId"))
            Dim nCPTId As Integer = 0
            For Each cptNode As Xml.XmlElement In speNode.ChildNodes

                ' The list is created on the first child, so a specialty with no children keeps
                ' ClassificationItemList as Nothing; the lookup methods below test for that.
                If spe.ClassificationItemList Is Nothing Then
                    spe.ClassificationItemList = New List(Of Base.ClassificationItem)()
                End If
                ' The Id comes from the name-to-Id lookup over type entries; it is 0 when the name
                ' matches no Root entry whose IsType is "1".
                nCPTId = Me.GetCPTId(cptNode.GetAttribute("Name"))
                Dim cptItem As New ClassificationItem
                cptItem.Id = nCPTId
                cptItem.Name = cptNode.GetAttribute("Name")
                cptItem.GroupName = cptNode.GetAttribute("GroupName")
                cptItem.RuleId = cptNode.GetAttribute("RuleId")
                spe.ClassificationItemList.Add(cptItem)
            Next
            list.Add(spe)
        Next
        Return list
    End Function
    Private Function GetCptTypeMatchKeyList() As List(Of ClassificationKey)
        ' Each ClassificationKeyConvert child becomes one keyword entry, with attributes copied as
        ' read and missing ones as empty strings.
        Dim list As List(Of ClassificationKey) = New List(Of ClassificationKey)()
        Dim unitConvertNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/ClassificationKeyConvert")
        For Each unitConvertElement As XmlElement In unitConvertNode.ChildNodes
            Dim cptKey As ClassificationKey = New ClassificationKey()
            cptKey.GroupName = unitConvertElement.GetAttribute("GroupName")
            cptKey.KeyWord = unitConvertElement.GetAttribute("KeyWord")
            cptKey.Name = unitConvertElement.GetAttribute("Name")
            cptKey.OrderId = unitConvertElement.GetAttribute("OrderId")
            cptKey.Speciality = unitConvertElement.GetAttribute("Speciality")

            list.Add(cptKey)
        Next
        Return list

    End Function
    Private Function GetCptTypePrerytFormat() As List(Of ClassProertyFormat)
        ' Three levels under ClassProertyFormatConvert: format groups, their Name/Format items,
        ' and optional logic children that hold Name, Logic and Value.
        Dim list As List(Of ClassProertyFormat) = New List(Of ClassProertyFormat)()
        Dim unitConvertNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/ClassProertyFormatConvert")
        For Each unitConvertElement As XmlElement In unitConvertNode.ChildNodes
            Dim cpf As ClassProertyFormat = New ClassProertyFormat()
            cpf.Name = unitConvertElement.GetAttribute("Name")
            If cpf.ClassProertyFormatItemtList Is Nothing Then
                cpf.ClassProertyFormatItemtList = New List(Of ClassProertyFormatItem)()
            End If
            For Each unitFormatElement As XmlElement In unitConvertElement.ChildNodes
                Dim cpfi As ClassProertyFormatItem = New ClassProertyFormatItem()
                cpfi.Name = unitFormatElement.GetAttribute("Name")
                cpfi.Format = unitFormatElement.GetAttribute("Format")

                ' The logic list is only created when the item has children, so an item without
                ' logic keeps whatever list its constructor gives it.
                If unitFormatElement.ChildNodes.Count > 0 Then  '逻辑关系取值
                    If cpfi.ClassProertyFormatItemLogicItemtList Is Nothing Then
                        cpfi.ClassProertyFormatItemLogicItemtList = New List(Of ClassProertyFormatItemLogic)()
                    End If
                    For Each logicElement As XmlElement In unitFormatElement.ChildNodes
                        Dim cptItemLogic As ClassProertyFormatItemLogic = New ClassProertyFormatItemLogic
                        cptItemLogic.Name = logicElement.GetAttribute("Name")
                        cptItemLogic.Logic = logicElement.GetAttribute("Logic")
                        cptItemLogic.Value = logicElement.GetAttribute("Value")
                        cpfi.ClassProertyFormatItemLogicItemtList.Add(cptItemLogic)
                    Next
                End If
                cpf.ClassProertyFormatItemtList.Add(cpfi)
            Next

            list.Add(cpf)
        Next
        Return list
    End Function
    Private Function GetUnitList() As List(Of Unit)
        ' Each UnitConvert child is a unit, and its children become factors whose Name and Value
        ' are stored exactly as read.
        Dim list As List(Of Unit) = New List(Of Unit)()
        Dim unitConvertNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/UnitConvert")
        For Each unitConvertElement As XmlElement In unitConvertNode.ChildNodes
            Dim unit As Unit = New Unit()
            unit.Name = unitConvertElement.GetAttribute("Name")
            For Each factorElement As XmlElement In unitConvertElement.ChildNodes
                Dim factor As Factor = New Factor()
                factor.Name = factorElement.GetAttribute("Name")
                factor.Value = factorElement.GetAttribute("Value")
                unit.FactorList.Add(factor)
            Next

            list.Add(unit)
        Next
        Return list
    End Function


    ''' <summary>
    ''' 读取构件类型及其参数属性
    ''' </summary>
    ''' <returns>返回构件类型模型</returns>
    ''' <remarks></remarks>
    Private Function GetCptTypeModel() As CptTypeModel
        ' Each Root child becomes a ParamType and each of its children a ParamProperty. Attributes
        ' read unconditionally become empty strings when missing. Attributes tested with
        ' HasAttribute keep the ParamProperty's own default when absent.
        Dim objCptTypeModel As CptTypeModel = New CptTypeModel()
        Dim _RootNode As XmlNode = mXmlDoc.SelectSingleNode("AZConfig/Root")

        ' Child nodes come in as Object and are converted to XmlElement on the next line, so a
        ' non-element child under Root fails there.
        For Each objElement As Object In _RootNode.ChildNodes
            Dim objXML As System.Xml.XmlElement = objElement
            If objCptTypeModel.ParamTypeList Is Nothing Then
                objCptTypeModel.ParamTypeList = New List(Of Base.ParamType)()
            End If

            Dim objCptType As New ParamType
            objCptType.GUID = objXML.GetAttribute("GUID")
            objCptType.NewGuid = objXML.GetAttribute("NewGuid")
            objCptType.Id = objXML.GetAttribute("Id")

            objCptType.IsType = objXML.GetAttribute("IsType")
            objCptType.Name = objXML.GetAttribute("Name")
            ' A property passed ByRef is copied back after the call, so a missing or non-numeric
            ' OrderId sets OrderId to 0.
            Integer.TryParse(objXML.GetAttribute("OrderId"), objCptType.OrderId)
            objCptType.Speciality = objXML.GetAttribute("Speciality")
            objCptType.Unit = objXML.GetAttribute("Unit")

            For Each subElement As XmlElement In objXML.ChildNodes

                If objCptType.ParamPropertyList Is Nothing Then
                    objCptType.ParamPropertyList = New List(Of Base.ParamProperty)()
                End If
                Dim objParamProperty As New ParamProperty
                ' DefaultValue, EditType, IsHandCalcEdit, IsUnVisible, List, IsShow, ValueMode and
                ' the Revit-style mapping fields are optional; IsEdit, IsExport, IsTZ, Name,
                ' NumTag, OldName and Value are always assigned.
                If subElement.HasAttribute("DefaultValue") Then
                    objParamProperty.DefaultValue = subElement.GetAttribute("DefaultValue")
                End If
                If subElement.HasAttribute("EditType") Then
                    objParamProperty.EditType = subElement.GetAttribute("EditType")
                End If

                objParamProperty.IsEdit = subElement.GetAttribute("IsEdit")
                objParamProperty.IsExport = subElement.GetAttribute("IsExport")

                If subElement.HasAttribute("IsHandCalcEdit") Then
                    objParamProperty.IsHandCalcEdit = subElement.GetAttribute("IsHandCalcEdit")
                End If

                objParamProperty.IsTZ = subElement.GetAttribute("IsTZ")

                If subElement.HasAttribute("IsUnVisible") Then
                    objParamProperty.IsUnVisible = subElement.GetAttribute("IsUnVisible")
                End If
                objParamProperty.Name = subElement.GetAttribute("Name")
                objParamProperty.NumTag = subElement.GetAttribute("NumTag")
                objParamProperty.OldName = subElement.GetAttribute("OldName")
                objParamProperty.Value = subElement.GetAttribute("Value")
                If subElement.HasAttribute("List") Then
                    objParamProperty.ListStr = subElement.GetAttribute("List")
                End If
                If subElement.HasAttribute("IsShow") Then
                    objParamProperty.IsShow = subElement.GetAttribute("IsShow")
                End If
                If subElement.HasAttribute("ValueMode") Then
                    objParamProperty.ValueMode = subElement.GetAttribute("ValueMode")
                End If
                If subElement.HasAttribute("ParameterGroup") Then
                    objParamProperty.ParameterGroup = subElement.GetAttribute("ParameterGroup")
                End If
                If subElement.HasAttribute("ParameterName") Then
                    objParamProperty.ParameterName = subElement.GetAttribute("ParameterName")
                End If
                If subElement.HasAttribute("PropertyName") Then
                    objParamProperty.PropertyName = subElement.GetAttribute("PropertyName")
                End If
                If subElement.HasAttribute("GetElementMode") Then
                    objParamProperty.GetElementMode = subElement.GetAttribute("GetElementMode")
                End If
                objCptType.ParamPropertyList.Add(objParamProperty)
            Next
            objCptTypeModel.ParamTypeList.Add(objCptType)
        Next
        ' Merges the appended file into the model just built; it does nothing until
        ' AppendCommopentTypeByAZTZFile has loaded a document.
        AddAppendXml(objCptTypeModel)
        Return objCptTypeModel
    End Function


    ''' <summary>
    ''' 根据构建类型名称 获取构件程序定义的ID
    ''' </summary>
    ''' <param name="cptName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTId(cptName As String) As Integer
        ' Scans the index by value and returns the Id of the first name that matches, or 0 when
        ' none does, so 0 also means "not found".
        Dim retId As Integer = 0
        For Each kvp As KeyValuePair(Of Integer, String) In _dicCptTypeId
            If kvp.Value = cptName Then
                retId = kvp.Key
                Exit For
            End If
        Next

        Return retId
    End Function

    ''' <summary>
    ''' 专业名称获取专业实体
    ''' </summary>
    ''' <param name="speName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpecialty(speName As String) As SpecialtyItem
        ' Returns Nothing when no specialty has that name.
        Dim spe As SpecialtyItem = SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = speName)
        Return spe
    End Function

    ''' <summary>
    ''' 获取构件名称
    ''' </summary>
    ''' <param name="id">编号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTName(id As String) As String
        ' A non-numeric id parses to 0. When the key is missing, TryGetValue sets CPTName to
        ' Nothing, so the result is Nothing rather than "" for unknown ids; "abc" returns Nothing
        ' unless some type entry has Id 0.
        Dim CPTName As String = ""
        Dim ccID As Integer = 0
        Integer.TryParse(id, ccID)
        _dicCptTypeId.TryGetValue(ccID, CPTName)
        Return CPTName
    End Function

    ''' <summary>
    ''' 根据构件名称获取构件
    ''' </summary>
    ''' <param name="cptName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTType(cptName As String) As ParamType
        ' Reading CptTypeModel parses the whole Root section again; the result is the first entry
        ' with that name whatever its IsType, or Nothing.
        Return Me.CptTypeModel.ParamTypeList.Where(Function(x) x.Name = cptName).FirstOrDefault()
    End Function

    ''' <summary>
    ''' 根据专业名称获取构件类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTTypeListBySpecialityName(specName As String) As List(Of String)
        ' Gives an empty list, not Nothing, when the specialty is unknown or has no items.
        Dim retList As List(Of String) = New List(Of String)()
        Dim spe As SpecialtyItem = SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = specName)
        If spe IsNot Nothing AndAlso spe.ClassificationItemList IsNot Nothing Then
            retList = spe.ClassificationItemList.Select(Function(x) x.Name).ToList()
        End If
        Return retList
    End Function

    ''' <summary>
    ''' 根据工程名称获取使用构件
    ''' </summary>
    ''' <param name="specName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTTypeNameListByProjectName(specName As String) As List(Of String)
        Dim retList As List(Of String) = New List(Of String)()
        ' Finds the project by name in the hierarchy, then collects the item names of every
        ' Specialtys entry named by one of that project's specialties. The names are added in
        ' Specialtys order and duplicates are kept.
        Dim project As Speci_System_Project = SystemHierarchyList.FirstOrDefault(Function(x) x.Name = specName)
        If project IsNot Nothing Then
            Dim specList As List(Of String) = project.SpecialityList.Select(Function(x) x.Name).ToList()
            Dim specialtlist As List(Of String) = Nothing
            For Each spe As SpecialtyItem In SpecialtysByCptTypeList.Where(Function(x) specList.Contains(x.Name) AndAlso x.ClassificationItemList IsNot Nothing)
                retList.AddRange(spe.ClassificationItemList.Select(Function(x) x.Name))
            Next
        End If
        Return retList
    End Function

    ''' <summary>
    ''' 根据专业排除列表名称获取构件类型名称列表
    ''' </summary>
    ''' <param name="excludeProjName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCPTTypeNameListByExcludeProjectName(excludeProjName As String) As List(Of String)
        Dim retList As List(Of String) = New List(Of String)()
        ' Builds the names to exclude the same way as the method above, then returns the names of
        ' all type entries (IsType "1") that are not among them. Example: the project lists
        ' specialties A and B, A holds X and Y, and the types are X, Y and Z; the result is [Z].
        Dim project As Speci_System_Project = SystemHierarchyList.FirstOrDefault(Function(x) x.Name = excludeProjName)
        If project IsNot Nothing Then
            Dim specExcludeList As List(Of String) = project.SpecialityList.Select(Function(x) x.Name).ToList()
            Dim excludeNameList As List(Of String) = New List(Of String)()
            For Each spe As SpecialtyItem In SpecialtysByCptTypeList.Where(Function(x) specExcludeList.Contains(x.Name) AndAlso x.ClassificationItemList IsNot Nothing)
                excludeNameList.AddRange(spe.ClassificationItemList.Select(Function(x) x.Name))
            Next
            Dim tempList As List(Of String) = Nothing
            ' The query does not use the loop variable, so every pass computes the same list and
            ' rebuilds the model. The result is that list when the project has at least one
            ' specialty and the list is non-empty; otherwise it is the empty list.
            For Each cptName As String In specExcludeList
                tempList = Me.CptTypeModel.ParamTypeList.Where(Function(x) x.IsType = "1" AndAlso Not excludeNameList.Contains(x.Name)).Select(Function(x) x.Name).ToList()
                If tempList.Count > 0 Then
                    retList = tempList
                End If
            Next
        End If
        Return retList
    End Function

    ''' <summary>
    ''' 加载追加的参数项目文件
    ''' </summary>
    ''' <param name="xmlPath">文件路径</param>
    ''' <remarks></remarks>
    Public Sub AppendCommopentTypeByAZTZFile(xmlPath As String)
        ' A null or empty path returns at once and keeps any earlier appended document.
        If String.IsNullOrEmpty(xmlPath) Then Exit Sub

        mAppendXmlDoc = New XmlDocument()

        ' The Load call is late-bound; load errors propagate. Nothing is merged yet: the next read
        ' of CptTypeModel applies the file, and the model stored by the constructor is unchanged
        ' until then.
        mAppendXmlDoc.Load(xmlPath)
    End Sub

    Private Sub AddAppendXml(ByVal m As CptTypeModel)
        If mAppendXmlDoc Is Nothing Then
            Exit Sub
        End If
        ' Expects Group elements directly under a root element named root; XPath matching is
        ' case-sensitive.
        Dim cptIdList = mAppendXmlDoc.SelectNodes("root/Group")
        Dim ruleId As String = ""
        For Each cptNode As Xml.XmlElement In cptIdList
            Dim cptName As String = cptNode.GetAttribute("Name")

            ' The Group's Name is used as a RuleId, which gives "specialty|component", or an empty
            ' string when the RuleId is unknown, in which case the group is skipped.
            ruleId = GetSpecialtyItemRuleId(cptName)
            If String.IsNullOrEmpty(ruleId) Then
            Else
                ' Keeps the text after the first "|", i.e. the component name: "A|Beam" becomes
                ' "Beam".
                ruleId = ruleId.Substring(ruleId.IndexOfAny("|") + 1)
                ' Groups whose component is not a type in the model are skipped.
                Dim ct = If(m.ParamTypeList Is Nothing, Nothing, m.ParamTypeList.FirstOrDefault(Function(x) x.Name = ruleId))
                If ct Is Nothing Then
                    Continue For
                End If
                If ct.ParamPropertyList Is Nothing Then
                    ct.ParamPropertyList = New List(Of Base.ParamProperty)()
                End If
                For Each Sub_ParamPropertyNode As Xml.XmlElement In cptNode.ChildNodes

                    ' Only children with a non-empty ParameterName are merged; all other children
                    ' are ignored.
                    If Sub_ParamPropertyNode.HasAttribute("ParameterName") Then
                        Dim groupName As String = Sub_ParamPropertyNode.GetAttribute("ParameterName")
                        If String.IsNullOrEmpty(groupName) Then
                            Continue For
                        End If

                        Dim tzPpname As String = Sub_ParamPropertyNode.GetAttribute("Name")
                        ' A property with the same Name is updated in place; otherwise a new
                        ' property is added and marked hidden with IsUnVisible "1".
                        Dim objParamProperty = ct.ParamPropertyList.FirstOrDefault(Function(x) x.Name = tzPpname)
                        If objParamProperty Is Nothing Then
                            objParamProperty = New ParamProperty(tzPpname, "", False, "")
                            objParamProperty.IsUnVisible = "1"
                            ct.ParamPropertyList.Add(objParamProperty)
                        End If
                        objParamProperty.ParameterName = groupName
                        ' The optional attributes overwrite existing values only when present, so
                        ' values parsed from the Root section stay when the append file leaves
                        ' them out.
                        If Sub_ParamPropertyNode.HasAttribute("ValueMode") Then
                            objParamProperty.ValueMode = Sub_ParamPropertyNode.GetAttribute("ValueMode")
                        End If
                        If Sub_ParamPropertyNode.HasAttribute("ParameterGroup") Then
                            objParamProperty.ParameterGroup = Sub_ParamPropertyNode.GetAttribute("ParameterGroup")
                        End If
                        If Sub_ParamPropertyNode.HasAttribute("ParameterName") Then
                            objParamProperty.ParameterName = Sub_ParamPropertyNode.GetAttribute("ParameterName")
                        End If
                        If Sub_ParamPropertyNode.HasAttribute("PropertyName") Then
                            objParamProperty.PropertyName = Sub_ParamPropertyNode.GetAttribute("PropertyName")
                        End If
                        If Sub_ParamPropertyNode.HasAttribute("GetElementMode") Then
                            objParamProperty.GetElementMode = Sub_ParamPropertyNode.GetAttribute("GetElementMode")
                        End If
                    End If
                Next

            End If

            Continue For


        Next
    End Sub


End Class
