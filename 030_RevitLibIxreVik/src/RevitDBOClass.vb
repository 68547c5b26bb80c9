' Stores and reads per-element property sets in Revit extensible storage, driven by an XML list of
' named property classes. NewInitProPerties resets the shared caches and reads each Params node.
' For each node it registers the target GUID in GuidList and builds and caches one map-based
' entity per class. It also copies values from old or project-scoped schemas onto the new one,
' then erases those schemas. Readers and writers find an element's property entity through
' GetCXEntitySG, which picks the first attached schema whose GUID is in GuidList, so
' NewInitProPerties must run before values can be read or written. The floor region orders levels
' by elevation and numbers them through the same property access.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports ProjectXmlAndImge
Imports System.Xml
''' <summary>
''' All members are Shared, so these caches are process-wide and shared by every document that calls
''' in. NewInitProPerties replaces EntityCol, pColClassList, GuiDic and m_GJGuidColl, but GuidList
''' and m_GJPropertyColl are only ever added to. Every method here that calls SetEntity or
''' DeleteEntity changes the document, so the caller must already have a transaction open; the
''' public SetEntityValue is the only method that opens its own.
''' </summary>
Public Class RevitDBOClass

    ''' <summary>
    ''' Migration record built in NewInitProPerties. eleList holds the found types followed by the
    ''' found instances. guid is the old schema GUID the values are read from, ClassName is the Name
    ''' attribute with parentheses removed, and pCol is the configured property collection.
    ''' </summary>
    Public Class ProperDataClass
        Public guid As String = ""
        Public eleList As List(Of Element) = New List(Of Element)
        Public pCol As Collection = New Collection
        Public ClassName As String = ""
    End Class

    ''' <summary>
    ''' Pairs a GUID string with separate lists of type elements and instance elements.
    ''' </summary>
    Public Class EntityObjClass
        Public guid As String = ""
        Public eleTypeList As List(Of Element) = New List(Of Element)
        Public eleList As List(Of Element) = New List(Of Element)
    End Class
    ''' <summary>
    ''' Sentinel returned by GetCXEntitySG when none of an element's schema GUIDs is registered;
    ''' every caller compares against it before calling Schema.Lookup.
    ''' </summary>
    Public Shared m_DfGuid As System.Guid = New System.Guid("00000000-0000-0000-0000-000000000000")
    ''' <summary>
    ''' Lower-case NewGuid strings from the XML. Membership in this set is what marks an attached
    ''' schema as the property entity that GetCXEntitySG selects.
    ''' </summary>
    Public Shared GuidList As New HashSet(Of String)
    ''' <summary>
    ''' Maps each configured class Name to the Guid parsed from its NewGuid attribute; only the
    ''' first registration per name is kept.
    ''' </summary>
    Public Shared m_GJGuidColl As New Collection
    ''' <summary>
    ''' Because this is never cleared, the first definition loaded for a class name stays in force
    ''' for the whole process. GetPropertyValue reads defaults from it, and SetEntityValue reads
    ''' bBelong from it.
    ''' </summary>
    Public Shared m_GJPropertyColl As New Dictionary(Of String, Collection) '所有广联达属性集名称及属性集集合class列表,list中的每个属性集合
    Public Shared m_WallClassNames() As String =
        New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "砖基础", "幕墙", "间壁墙"}
    Public Shared m_BeamClassNames() As String =
                New String() {"框架梁", "独立梁", "次梁", "连梁", "暗梁", "楼梯梁"}
    Public Shared m_OpeningClassNames() As String =
            New String() {"门", "窗", "洞", "飘窗", "转角飘窗", "门联窗"}

    Public Shared m_DecorateClassNames() As String =
    New String() {"踢脚线",
"内墙面",
"墙裙",
"外墙面",
"独立柱面",
"梁侧装饰",
"电梯井壁",
"屋面起卷",
"砼墙保温",
"砖墙保温",
"柱保温",
"梁保温",
"外墙脚手架",
"外墙防水",
"天棚",
"楼地面",
"屋面装饰",
"楼地面起卷"}
    Private Shared m_bUpdateProperty As Boolean = False
    ''' <summary>
    ''' Builds a project-scoped GUID string by joining the first three '-' parts of the project's
    ''' UniqueId with the last two parts of guidStr. For example, project id "A-B-C-D-E" and guidStr
    ''' "p-q-r-s-t" give "A-B-C-s-t". Without ProjectInformation, guidStr is returned unchanged.
    ''' </summary>
    Public Shared Function GetNewGuid(doc As Document, guidStr As String) As String
        If doc.ProjectInformation Is Nothing Then
            Return guidStr
        End If
        Dim projectIdexStr As String = doc.ProjectInformation.UniqueId
        Dim Projectlist As List(Of String) = projectIdexStr.Split("-"c).ToList
        Dim strTemp As String = ""

        ' Takes at most three parts, and each part is followed by a '-', so a UniqueId with fewer
        ' parts still leaves a trailing separator before the guidStr parts.
        For i As Integer = 0 To Projectlist.Count - 1
            strTemp = strTemp + Projectlist(i) + "-"
            If i = 2 Then
                Exit For
            End If
        Next
        ' Starts at Count - 2, so guidStr must contain at least one '-'; with a single part the
        ' index is -1 and the list indexer throws.
        Dim oldGuidStrlist As List(Of String) = guidStr.Split("-"c).ToList
        For i As Integer = oldGuidStrlist.Count - 2 To oldGuidStrlist.Count - 1
            strTemp = strTemp + oldGuidStrlist(i)
            If i <> oldGuidStrlist.Count - 1 Then
                strTemp = strTemp + "-"
            End If
            If i = oldGuidStrlist.Count - 1 Then
                Exit For
            End If
        Next
        Return strTemp
    End Function

    Public Shared Sub Init(doc As Document)
        RevitFloorClass.ClearFloorLevels()
    End Sub
    ''' <summary>
    ''' EntityCol caches one Entity per class name and is overwritten on each NewGetEntity.
    ''' pColClassList and GuiDic keep the first collection and upper-case GUID seen per name.
    ''' </summary>
    Public Shared EntityCol As New Dictionary(Of String, Entity)
    Public Shared pColClassList As New Dictionary(Of String, Collection)
    Public Shared GuiDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Returns the cached entity when ClassName is already in EntityCol, even if that cached value
    ''' is Nothing; pCol and guidstr are then ignored. Otherwise a new map-based entity is built and
    ''' cached.
    ''' </summary>
    Public Shared Function GetEntity(ClassName As String, m_doc As Document, Optional pCol As Collection = Nothing, Optional guidstr As String = "") As Entity
        Dim pEntity As Entity = Nothing
        If EntityCol.ContainsKey(ClassName) Then
            pEntity = EntityCol(ClassName)
            Return pEntity
        End If
        Return NewGetEntity(ClassName, m_doc, pCol, guidstr)
    End Function
    ''' <summary>
    ''' Records the collection and GUID for the name only on its first use, but always rebuilds the
    ''' entity and replaces the cache entry. A failed build is stored as Nothing.
    ''' </summary>
    Private Shared Function NewGetEntity(ClassName As String, m_doc As Document, pCol As Collection, guidstr As String) As Entity
        Dim pEntity As Entity = Nothing
        If Not pColClassList.ContainsKey(ClassName) Then
            pColClassList.Add(ClassName, pCol)
        End If
        If Not GuiDic.ContainsKey(ClassName) Then
            GuiDic.Add(ClassName, guidstr.ToUpper)
        End If
        ' Arguments in the order GUID, then collection select the overload that builds the
        ' single-map "CXProperty" schema, not the per-field one.
        pEntity = NewSchemaBuilder(m_doc, guidstr, pCol)
        If EntityCol.ContainsKey(ClassName) Then
            EntityCol.Remove(ClassName)
        End If
        EntityCol.Add(ClassName, pEntity)
        If EntityCol.ContainsKey(ClassName) Then
            pEntity = EntityCol(ClassName)
        End If
        Return pEntity
    End Function
    ''' <summary>
    ''' Builds an "ExtensibleProperty" schema with one string field per property, map fields for
    ''' valueType 2 and simple fields otherwise, and returns an entity holding the simple values. If
    ''' a schema with this GUID is already loaded, its fields are merged in so none are dropped.
    ''' </summary>
    Public Shared Function NewSchemaBuilder(ByVal doc As Document, ByVal propertys As Collection, ByVal guidstr As String) As Entity
        Dim schemaGuid As System.Guid = New Guid(guidstr)
        Dim schemaBuilder As SchemaBuilder = New SchemaBuilder(schemaGuid)
        schemaBuilder.SetReadAccessLevel(AccessLevel.Public)
        schemaBuilder.SetWriteAccessLevel(AccessLevel.Public)
        schemaBuilder.SetSchemaName("ExtensibleProperty")
        ' Existing fields are collected keyed by name with empty values, and map fields are
        ' flagged as valueType 2 so they are rebuilt with the same container type.
        Dim sch As Schema = Schema.Lookup(schemaGuid)
        Dim allproperty As New Collection
        If sch IsNot Nothing Then
            For i As Integer = 0 To sch.ListFields.Count - 1
                If allproperty.Contains(sch.ListFields(i).FieldName) Then
                    Continue For
                End If
                Dim propertyData As New PropertyData
                propertyData.propertyName = sch.ListFields(i).FieldName
                propertyData.propertyValue = ""
                If sch.ListFields(i).ContainerType = ContainerType.Map Then
                    propertyData.valueType = 2
                End If
                allproperty.Add(propertyData, sch.ListFields(i).FieldName)
            Next
        End If

        For Each property1 As PropertyData In propertys
            ' A configured property overrides the existing field of the same name, so that field
            ' is dropped from the carry-over set and added once from the configuration.
            If allproperty.Contains(property1.propertyName) Then
                allproperty.Remove(property1.propertyName)
            End If
            Dim pField As FieldBuilder = Nothing
            If property1.valueType = 2 Then
                pField = schemaBuilder.AddMapField(property1.propertyName, GetType(System.String), GetType(System.String))
            Else
                pField = schemaBuilder.AddSimpleField(property1.propertyName, GetType(System.String))
            End If
            pField.SetDocumentation("Property Name")
        Next

        For Each property1 As PropertyData In allproperty
            ' Fields only found in the existing schema are appended to the caller's propertys
            ' collection, so the caller sees the full merged list after this returns.
            propertys.Add(property1)
            Dim pField As FieldBuilder = Nothing
            If property1.valueType = 2 Then
                pField = schemaBuilder.AddMapField(property1.propertyName, GetType(System.String), GetType(System.String))
            Else
                pField = schemaBuilder.AddSimpleField(property1.propertyName, GetType(System.String))
            End If
            pField.SetDocumentation("Property Name")
        Next

        Dim sch1 As Schema = Nothing
        ' Any failure in Finish, for example an invalid field definition, makes the method return
        ' Nothing instead of throwing.
        Try
            sch1 = schemaBuilder.Finish()
        Catch e As Exception
            Return Nothing
        End Try

        Dim pEntity As New Entity(sch1)
        For Each property1 As PropertyData In propertys
            Dim pField As Field = sch1.GetField(property1.propertyName)
            ' Only simple fields get values; map fields are left at the entity's default contents.
            If property1.valueType <> 2 Then
                pEntity.[Set](Of System.String)(pField, property1.propertyValue)
            End If
        Next

        For Each property1 As PropertyData In allproperty
            Dim pField As Field = sch1.GetField(property1.propertyName)
            If property1.valueType <> 2 Then
                pEntity.[Set](Of System.String)(pField, property1.propertyValue)
            End If
        Next
        Return pEntity
    End Function

    ''' <summary>
    ''' Builds a "CXProperty" schema whose only field is the string-to-string map "数据集合", and stores
    ''' every property there by name. The per-property valueType is ignored.
    ''' </summary>
    Public Shared Function NewSchemaBuilder(doc As Document, guidstr As String, propertys As Collection) As Entity
        Dim schemaGuid As System.Guid = New Guid(guidstr)
        Dim schemaBuilder As SchemaBuilder = New SchemaBuilder(schemaGuid)
        schemaBuilder.SetReadAccessLevel(AccessLevel.Public)
        schemaBuilder.SetWriteAccessLevel(AccessLevel.Public)
        schemaBuilder.SetSchemaName("CXProperty")
        Dim fieldBuilder1 As FieldBuilder = schemaBuilder.AddMapField("数据集合", GetType(System.String), GetType(System.String))
        fieldBuilder1.SetDocumentation("Property Name")
        Dim sch As Schema = Nothing
        Try
            sch = schemaBuilder.Finish()
        Catch e As Exception
            Return Nothing
        End Try

        ' If a name occurs twice, the first value wins. For example, items X=1 and X=2 leave X=1
        ' in the map.
        Dim pDic As New Dictionary(Of String, String)
        For Each property_data As PropertyData In propertys
            If pDic.ContainsKey(property_data.propertyName) = False Then
                pDic.Add(property_data.propertyName, property_data.propertyValue)
            End If
        Next

        Dim pEntity As New Entity(sch)
        Dim pField As Field = sch.GetField("数据集合")
        pEntity.[Set](Of IDictionary(Of String, String))(pField, pDic)
        Return pEntity
    End Function

    ''' <summary>
    ''' Reads the properties stored under guidValue for every non-null instance and type element,
    ''' records each id in listEleId, and adds one guidValue entry to dic. The entry is added even
    ''' when no elements were given, and only the first list per element id is kept.
    ''' </summary>
    Private Shared Sub UpdateProperty(
                                eleList As IList(Of Element),
                                eleTypeList As IList(Of Element),
                                guidValue As String,
                                ByRef dic As Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData))),
                                ByRef listEleId As HashSet(Of ElementId))
        Dim allEleList As New List(Of Element)
        If eleList IsNot Nothing AndAlso eleList.Count > 0 Then
            allEleList.AddRange(eleList.ToList())
        End If
        If eleTypeList IsNot Nothing AndAlso eleTypeList.Count > 0 Then
            allEleList.AddRange(eleTypeList.ToList())
        End If
        Dim dic1 As New Dictionary(Of ElementId, List(Of PropertyData))
        If allEleList IsNot Nothing AndAlso allEleList.Count > 0 Then
            For Each ele As Element In allEleList
                If ele Is Nothing Then
                    Continue For
                End If
                listEleId.Add(ele.Id)
                Dim ProList As List(Of PropertyData) = GetProperties(ele, guidValue)
                If Not dic1.ContainsKey(ele.Id) Then
                    dic1.Add(ele.Id, ProList)
                End If
            Next
        End If
        ' Dictionary.Add throws ArgumentException if dic already holds guidValue.
        dic.Add(guidValue, dic1)
    End Sub
    Public Shared m_bUpdateProperty_5D As Boolean = False
    ''' <summary>
    ''' Builds a per-field "ExtensibleProperty" entity and registers it in m_Init5DEntity under
    ''' ClassName on that name's first call only. A fresh entity is returned every time, even when
    ''' it is not registered.
    ''' </summary>
    Public Shared Function GetEntity5D(ClassName As String, m_doc As Document, pCol As Collection, guidstr As String) As Entity
        Dim pEntity As Entity
        pEntity = NewSchemaBuilder(m_doc, pCol, guidstr)
        If pEntity IsNot Nothing AndAlso ClassName <> "" Then
            If Not m_Init5DEntity.Contains(ClassName) Then
                m_Init5DEntity.Add(pEntity, ClassName)
            End If
        End If
        Return pEntity
    End Function
    ''' <summary>
    ''' Entities keyed by class name; Add5DProjectProperty expects the "场布族库" key to be registered
    ''' through GetEntity5D before it runs.
    ''' </summary>
    Public Shared m_Init5DEntity As New Collection
    ''' <summary>
    ''' Gathers the properties stored under guidValue for each instance and then each type, keyed by
    ''' the Element object. The guidValue entry is added to refdic only when at least one element
    ''' was given. A repeated element makes Dictionary.Add throw.
    ''' </summary>
    Private Shared Sub UpdatOldEntityGuid(
                                ByVal eleList As IList(Of Element),
                                ByVal eleTypeList As IList(Of Element),
                                 ByVal guidValue As String,
                                 ByRef refdic As Dictionary(Of String, Dictionary(Of Element, List(Of PropertyData))),
                                propertys As Collection)
        Dim pColnew As New Collection
        For Each property_data As PropertyData In propertys
            If Not pColnew.Contains(property_data.propertyName) Then
                pColnew.Add(property_data, property_data.propertyName)
            End If
        Next

        Dim dic As New Dictionary(Of Element, List(Of PropertyData))
        If eleList IsNot Nothing AndAlso eleList.Count > 0 Then
            For Each ele As Element In eleList
                Dim ProList As List(Of PropertyData) = GetProperties(ele, guidValue)
                dic.Add(ele, ProList)
            Next
        End If
        If eleTypeList IsNot Nothing AndAlso eleTypeList.Count > 0 Then
            For Each ele As Element In eleTypeList
                Dim ProList As List(Of PropertyData) = GetProperties(ele, guidValue)
                dic.Add(ele, ProList)
            Next
        End If
        If dic.Count = 0 Then
            Return
        End If
        refdic.Add(guidValue, dic)
    End Sub
    ''' <summary>
    ''' Collects the stored properties under guidValue for all elements and adds them to dic, unless
    ''' an element's stored set already matches the configured set.
    ''' </summary>
    Private Shared Sub UpdateProperty(
                                eleList As IList(Of Element),
                                eleTypeList As IList(Of Element),
                                doc As Document,
                                ClassName As String,
                                guidValue As String,
                                propertys As Collection,
                                ByRef dic As Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData))))
        Dim pColOld As New Collection
        Dim pColnew As New Collection

        Dim allEleList As New List(Of Element)
        If eleList IsNot Nothing AndAlso eleList.Count > 0 Then
            allEleList.AddRange(eleList.ToList())
        End If
        If eleTypeList IsNot Nothing AndAlso eleTypeList.Count > 0 Then
            allEleList.AddRange(eleTypeList.ToList())
        End If
        If allEleList.Count = 0 Then
            Return
        End If
        Dim dic1 As New Dictionary(Of ElementId, List(Of PropertyData))
        If allEleList IsNot Nothing AndAlso allEleList.Count > 0 Then
            Dim bUpdate As Boolean = False
            Dim pReColl As New Collection
            ' Configured properties are keyed by name, keeping the first per name, for the
            ' per-element comparison below.
            For Each property_data As PropertyData In propertys
                If Not pReColl.Contains(property_data.propertyName) Then
                    pReColl.Add(property_data, property_data.propertyName)
                End If
            Next
            For Each ele As Element In allEleList
                If ele Is Nothing Then
                    Continue For
                End If
                Dim ProList As List(Of PropertyData) = GetProperties(ele, guidValue)
                ' bUpdate is set True for each stored property whose name is found in pReColl and
                ' compares equal; the first stored name that does not match exits with bUpdate
                ' False.
                For Each proData As PropertyData In ProList
                    bUpdate = False
                    Dim pData As New PropertyData
                    If pReColl.Contains(proData.propertyName) Then
                        pData = pReColl(proData.propertyName)
                    End If
                    If proData.propertyName = pData.propertyName Then
                        bUpdate = True
                    Else
                        Exit For
                    End If
                Next
                ' When an element's stored names all match and its count equals the configured
                ' count, the whole sub returns. dic then gets no entry for this GUID, even for
                ' elements gathered earlier.
                If ProList.Count = propertys.Count AndAlso bUpdate = True Then
                    Return '属性个数相同时，遍历属性集中单条数据是否相同
                End If
                For Each proData As PropertyData In ProList
                    Dim pData As New PropertyData
                    If pReColl.Contains(proData.propertyName) Then
                        pData = pReColl(proData.propertyName)
                    End If
                Next
                If Not dic1.ContainsKey(ele.Id) Then
                    dic1.Add(ele.Id, ProList)
                End If
            Next
        End If
        If dic1.Count = 0 Then
            Return
        End If
        dic.Add(guidValue, dic1)
    End Sub
    ''' <summary>
    ''' Loads the XML property configuration and rebuilds all entity caches. Elements whose values
    ''' still sit under a legacy GUID (the XML GUID or its project-scoped form) get the new entity
    ''' and a copy of those values, and the legacy schemas are then erased. The XML must have Params
    ''' nodes with GUID, NewGuid and Name attributes.
    ''' </summary>
    Public Shared Sub NewInitProPerties(doc As Document, propertyXmlPath As String)

        ' Resets the per-load caches so entities from an earlier load are rebuilt against this
        ' configuration.
        m_bUpdateProperty = False
        m_GJGuidColl = New Collection
        EntityCol = New Dictionary(Of String, Entity)
        pColClassList = New Dictionary(Of String, Collection)
        GuiDic = New Dictionary(Of String, String)

        Dim xml As New docConfigLib
        Dim xmlDoc = xml.loadXml(propertyXmlPath)
        ' A load that yields no XmlDocument ends the call before any document change is made.
        If xmlDoc Is Nothing Then
            Return
        End If
        Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
        Dim xmlList As XmlNodeList = xmlRoot.GetElementsByTagName("Params")
        If xmlList Is Nothing Then
            Return
        End If
        Dim bExistFloorLevels As Boolean = False
        Dim allPropertys As New Collection
        '先删除所有revit的已有pgroup值
        Dim m_Transaction = New Transaction(doc, "Everything")
        Try
            m_Transaction.Start()
            Dim listgrouptype As List(Of ElementId) = New FilteredElementCollector(doc).OfClass(GetType(GroupType)).ToElementIds().ToList()

            Dim listgroup As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Group)).ToElements().ToList()

            ' A type id is removed from the delete list as soon as one placed group uses it.
            For Each ele In listgroup
                If listgrouptype.Contains(ele.GetTypeId()) Then
                    listgrouptype.Remove(ele.GetTypeId())
                End If
            Next
            doc.Delete(listgrouptype)
            m_Transaction.Commit()
        Catch ex As Exception
            m_Transaction.RollBack()
        End Try

        Dim dic As New Dictionary(Of String, EntityObjClass)
        Dim pDic1 As New Dictionary(Of String, String)
        Dim refdic As New Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData)))
        Dim refCol As New Collection
        Dim refeleid As New HashSet(Of ElementId)
        Dim listref As New Dictionary(Of String, ProperDataClass)
        Dim guidListref As New List(Of String)
        ' Each Params node describes one property class; its child nodes become the class's
        ' PropertyData collection via CollectionAdd.
        For i As Integer = 0 To xmlList.Count - 1
            Dim params1 As XmlNode = xmlList.Item(i)
            allPropertys = CollectionAdd(params1)
            ' Both the XML GUID and its project-scoped variant are collected so their schemas can
            ' be erased after migration.
            Dim strguid As String = params1.Attributes.GetNamedItem("GUID").InnerText
            guidListref.Add(strguid)

            Dim strNewGuid As String = GetNewGuid(doc, strguid)
            guidListref.Add(strNewGuid)
            ' NewGuid is the schema the class is stored under from now on; registering it in
            ' GuidList is what lets GetCXEntitySG recognise the entity later.
            Dim guidValue As String = params1.Attributes.GetNamedItem("NewGuid").InnerText
            GuidList.Add(guidValue.ToLower)
            If guidValue Is Nothing OrElse guidValue = "" Then
                Continue For
            End If
            '修改guidcolor,删除没用的属性集,此处的老guid是id端口端口返回的guid,在此处依次新旧guid赋值,后面需要删除老集合
            Dim oEleListtemp As New List(Of Element)
            Dim oEleTypeListtemp As New List(Of Element)
            Dim nameNew As String = params1.Attributes.GetNamedItem("Name").InnerText
            If Not m_GJGuidColl.Contains(nameNew) Then
                m_GJGuidColl.Add(New System.Guid(guidValue), nameNew)
            End If
            ' Elements are first looked up under the new GUID. Only when none are found does the
            ' lookup fall back to the project-scoped GUID and then the raw XML GUID. The first
            ' fallback that returns elements is recorded for migration, and when the new GUID
            ' already yields elements no migration entry is made.
            GetRevitElementClass.GetUpdateElementType(doc, guidValue, nameNew, oEleTypeListtemp, oEleListtemp)
            If oEleListtemp.Count = 0 AndAlso oEleTypeListtemp.Count = 0 Then
                GetRevitElementClass.GetUpdateElementType(doc, strNewGuid, nameNew, oEleTypeListtemp, oEleListtemp)
                If oEleTypeListtemp.Count > 0 OrElse oEleListtemp.Count > 0 Then
                    Dim newprodata As New ProperDataClass
                    oEleTypeListtemp.AddRange(oEleListtemp)
                    newprodata.eleList = oEleTypeListtemp
                    newprodata.guid = strNewGuid
                    ' Class names lose their parentheses here; for example, "A(B)" is cached later
                    ' as "AB" in EntityCol, while m_GJPropertyColl and m_GJGuidColl keep "A(B)".
                    newprodata.ClassName = nameNew.Replace("(", "").Replace(")", "")
                    newprodata.pCol = allPropertys
                    ' listref.Add throws if two Params nodes that both need migration share the
                    ' same NewGuid, and that error leaves this sub because the loop is outside any
                    ' Try.
                    listref.Add(guidValue, newprodata)
                Else
                    GetRevitElementClass.GetUpdateElementType(doc, strguid, nameNew, oEleTypeListtemp, oEleListtemp)
                    If oEleTypeListtemp.Count > 0 OrElse oEleListtemp.Count > 0 Then
                        Dim newprodata As New ProperDataClass
                        oEleTypeListtemp.AddRange(oEleListtemp)
                        newprodata.eleList = oEleTypeListtemp
                        newprodata.guid = strguid
                        newprodata.ClassName = nameNew.Replace("(", "").Replace(")", "")
                        newprodata.pCol = allPropertys
                        listref.Add(guidValue, newprodata)
                    End If
                End If
            End If
            If Not m_GJPropertyColl.ContainsKey(nameNew) Then
                m_GJPropertyColl.Add(nameNew, allPropertys)
            End If
            ' Builds and caches the map-based entity for this class under its new GUID so later
            ' GetEntity calls by name find it.
            NewGetEntity(nameNew, doc, allPropertys, guidValue)
        Next
        Try


            ' Migration and erasure share one transaction, so a failure anywhere rolls back both
            ' and leaves the legacy entities intact.
            m_Transaction.Start()
            If listref.Count > 0 Then
                Dim num As Integer = 0
                For Each list1 In listref
                    Dim newdata = list1.Value
                    '创建新的5dentity
                    Dim pEntityRefel = NewGetEntity(newdata.ClassName, doc, newdata.pCol, list1.Key)
                    For k As Integer = 0 To newdata.eleList.Count - 1
                        Dim eleNew As Element = newdata.eleList(k)
                        ' Values are read from the legacy schema recorded for this element;
                        ' elements with nothing stored under it are left untouched.
                        Dim lst As List(Of PropertyData) = GetProperties(eleNew, newdata.guid)
                        If lst.Count = 0 Then
                            Continue For
                        End If
                        '添加新的entity
                        AddProperty(eleNew, pEntityRefel)
                        For Each pData In lst
                            SetPropertyValue(eleNew, pData.propertyName, pData.propertyValue, New Guid((list1.Key)), doc)
                        Next
                    Next
                    num += 1
                Next
            End If
            ' Erasure runs only after every copy, because reading the old values needs the old
            ' schemas. Per-schema failures are ignored so one schema cannot block the rest.
            For j As Integer = 0 To guidListref.Count - 1
                Dim schema As Schema = Schema.Lookup(New System.Guid(guidListref(j)))
                If schema Is Nothing Then
                    Continue For
                End If
                Try
                    RevitVersionClass.EraseSchemaAndAllEntities(doc, schema)
                Catch ex As Exception

                End Try
            Next
            m_Transaction.Commit()
        Catch ex As Exception
            ' Shows the message and stack trace to the user, then rolls back the whole migration.
            MsgBox(ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
            m_Transaction.RollBack()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the element's stored properties and first realigns its entity with the "结构类型" value
    ''' of its type. Elements without a type return an empty list.
    ''' </summary>
    Public Shared Function GetListPropeyData(element As Element, doc As Document) As List(Of PropertyData)
        Dim pList As New List(Of PropertyData)
        Dim typeId As ElementId = element.GetTypeId()
        ' An IntegerValue of -1 is InvalidElementId, meaning the element has no type to compare
        ' with.
        If typeId.IntegerValue = -1 Then
            Return pList
        End If
        Dim m_Transaction As Transaction = New Transaction(doc, "start")
        pList = GetProperties(element)
        If pList IsNot Nothing Then
            ' When the instance's "结构类型" differs from its type's, the registered entity is
            ' removed, the entity cached under the type's value is attached, and the list is
            ' re-read. This changes the document, so the caller needs an open transaction.
            Dim Com As String = GetPropertyValue(element, "结构类型", doc)
            Dim type1 As Element = doc.GetElement(typeId)

            Dim Type As String = GetPropertyValue(type1, "结构类型", doc)
            If Com <> Type Then
                Try
                    ' With no pCol or GUID, GetEntity only succeeds for a class already cached.
                    ' Otherwise the GUID parse throws, the catch swallows it, and the element
                    ' keeps its old entity.
                    Dim pNewEntity As Entity = GetEntity(Type, doc)
                    If pNewEntity IsNot Nothing Then
                        ClearProperty(element)
                        AddProperty(element, pNewEntity)
                        pList = GetProperties(element)
                    End If
                Catch ex As Exception
                End Try
            End If

        End If
        If pList Is Nothing Then
            Dim type1 As Element = doc.GetElement(typeId)
            Dim Type As String = GetPropertyValue(type1, "结构类型", doc)
            Try
                AddProperty(element, GetEntity(Type, doc))
                pList = GetProperties(element)
            Catch ex As Exception
            End Try
        End If
        Return pList
    End Function
    ''' <summary>
    ''' Makes sure a TextNoteType named "场布族库" exists and carries the 5D entity, then commits and
    ''' saves the document. The type is created by duplicating the first TextNoteType when missing.
    ''' </summary>
    Public Shared Sub Add5DProjectProperty(doc As Document)
        Dim pTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, "AddProperty")
        pTransaction.Start()
        Dim ele As Element = Nothing
        Try

            Dim eleTypeTextList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToElements.ToList
            ' The named type is looked up through GetRevitElementClass first, then by scanning
            ' TextNoteType names; only the first name match is used.
            Dim ListEleType As IList(Of Element) = GetRevitElementClass.GetElementType(doc, "场布族库")
            If ListEleType.Count = 0 Then
                For Each Ele1 As Element In eleTypeTextList
                    If Ele1.Name = "场布族库" Then
                        ListEleType.Add(Ele1)
                        Exit For
                    End If
                Next

            End If

            ' Duplicating needs at least one TextNoteType; with none, the index throws and the
            ' catch rolls the transaction back.
            If ListEleType.Count = 0 Then
                Dim FamilyType As TextNoteType = CType(eleTypeTextList(0), TextNoteType)
                Dim pNewFamilyType = FamilyType
                Dim type2 As ElementType = CType(pNewFamilyType, ElementType)
                Dim textNoteTypeNew As TextNoteType = Nothing
                textNoteTypeNew = TryCast(type2.Duplicate("场布族库"), TextNoteType)
                ele = textNoteTypeNew
            Else
                ele = ListEleType.ToList()(0)
            End If

            Dim pExtendPro As New List(Of PropertyData)
            pExtendPro = GetProperties(ele)
            ' The 5D entity is attached only when the element has no registered properties;
            ' m_Init5DEntity("场布族库") throws if GetEntity5D has not registered that name, which
            ' also ends in a rollback.
            If pExtendPro Is Nothing Or pExtendPro.Count = 0 Then
                AddProperty(ele, m_Init5DEntity("场布族库"))
            End If
        Catch ex As Exception
            pTransaction.RollBack()
        End Try
        ' Commit runs only if the catch did not already roll back, since a finished transaction
        ' cannot be committed.
        If pTransaction.GetStatus() = TransactionStatus.Started Then
            pTransaction.Commit()
        End If
        ' Only a document that already has a file path is saved; a never-saved document is left as
        ' is.
        If doc.PathName IsNot Nothing AndAlso doc.PathName <> "" Then
            doc.Save()
        End If

    End Sub
    ''' <summary>
    ''' Writes migrated values in two passes. dic1 entries get a project-scoped entity on elements
    ''' not already listed in listEleId. Each dic entry first has its old schema erased and is then
    ''' re-attached under the same GUID. listCol maps a GUID string to a Dictionary of class name to
    ''' property collection.
    ''' </summary>
    Private Shared Sub UpdataProject(dic As Dictionary(Of String, Dictionary(Of ElementId, List(Of PropertyData))), dic1 As Dictionary(Of String, Dictionary(Of Element, List(Of PropertyData))),
                             doc As Document, listCol As Collection, listEleId As HashSet(Of ElementId))
        For Each guidPair As KeyValuePair(Of String, Dictionary(Of Element, List(Of PropertyData))) In dic1
            Dim pDic As Dictionary(Of Element, List(Of PropertyData)) = guidPair.Value
            Dim guid As String = guidPair.Key
            If Not listCol.Contains(guid) Then
                Continue For
            End If
            Dim pCol1 As Dictionary(Of String, Collection) = listCol(guid)
            Dim className As String = ""
            Dim pColr As New Collection
            ' Only the last class name and collection in the inner dictionary are kept, so each
            ' GUID is expected to map to a single class.
            For Each keyvaluePair As KeyValuePair(Of String, Collection) In pCol1
                className = keyvaluePair.Key
                pColr = keyvaluePair.Value
            Next
            ' GetEntity returns any entity already cached under className, so newGuid is used only
            ' when the class has no cache entry.
            Dim newGuid As String = GetNewGuid(doc, guid)
            Dim pEntity As Entity = GetEntity(className, doc, pColr, newGuid)

            If pEntity Is Nothing Then
                Continue For
            End If
            For Each keyvaluePair1 As KeyValuePair(Of Element, List(Of PropertyData)) In pDic
                Dim ele As Element = keyvaluePair1.Key
                ' Elements already recorded by the ElementId-based pass are skipped here so they
                ' are not written twice.
                If listEleId.Contains(ele.Id) Then
                    Continue For
                End If
                Dim plist As List(Of PropertyData) = keyvaluePair1.Value
                AddProperty(ele, pEntity)
                ' The source names are collected first, so a derived name is written only when the
                ' stored list does not already supply that name itself.
                Dim pHashSet As New HashSet(Of String)
                For Each item In plist
                    If Not pHashSet.Contains(item.propertyName) Then
                        pHashSet.Add(item.propertyName)
                    End If
                Next
                For Each item In plist
                    SetPropertyValue(ele, item.propertyName, item.propertyValue, doc)
                    ' For "楼层设置", a name holding "板楼梯" is also written under a "板" variant and a
                    ' "楼梯" variant. For example, "现浇板楼梯X" also sets "现浇板X" and "现浇楼梯X".
                    If className = "楼层设置" AndAlso item.propertyName.Contains("板楼梯") Then
                        Dim name As String = item.propertyName.Replace("板楼梯", "板")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If
                        name = item.propertyName.Replace("板楼梯", "楼梯")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If

                    End If

                    ' "柱抗震等级" and "柱环境类别" are also copied to "框架柱抗震等级" and "框架柱环境类别", unless those
                    ' names are already stored.
                    If className = "楼层设置" AndAlso (item.propertyName = "柱抗震等级" OrElse item.propertyName = "柱环境类别") Then
                        Dim name As String = item.propertyName.Replace("柱", "框架柱")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If

                    End If

                Next
            Next
        Next
        For Each keyvaluePair As KeyValuePair(Of String, Dictionary(Of ElementId, List(Of PropertyData))) In dic

            Dim strguid As String = keyvaluePair.Key

            ' Schemas are matched by case-insensitive GUID text, and every match is erased with
            ' all its entities before the entity is re-attached below.
            Dim schemelist As IList(Of Schema) = Schema.ListSchemas
            If schemelist IsNot Nothing Then
                For Each schema As Schema In schemelist
                    If schema.GUID.ToString.ToUpper = strguid.ToUpper Then
                        RevitVersionClass.EraseSchemaAndAllEntities(doc, schema)
                    End If
                Next
            End If
            Dim pDic As Dictionary(Of ElementId, List(Of PropertyData)) = keyvaluePair.Value
            Dim pCol11 As Dictionary(Of String, Collection) = listCol(strguid)
            Dim className As String = ""
            Dim pColr As New Collection
            For Each keyvaluePair1 As KeyValuePair(Of String, Collection) In pCol11
                className = keyvaluePair1.Key
                pColr = keyvaluePair1.Value
            Next

            ' The entity is taken from the cache when the class name is already there. Otherwise
            ' it is rebuilt under the same GUID whose schema was just erased.
            Dim pEntity As Entity = GetEntity(className, doc, pColr, strguid)

            If pEntity Is Nothing Then
                Continue For
            End If
            For Each keyvaluePair1 As KeyValuePair(Of ElementId, List(Of PropertyData)) In pDic
                Dim ele As Element = doc.GetElement(keyvaluePair1.Key)
                Dim plist As List(Of PropertyData) = keyvaluePair1.Value
                AddProperty(ele, pEntity)
                Dim pHashSet As New HashSet(Of String)
                For Each item In plist
                    If Not pHashSet.Contains(item.propertyName) Then
                        pHashSet.Add(item.propertyName)
                    End If
                Next
                For Each item In plist
                    SetPropertyValue(ele, item.propertyName, item.propertyValue, doc)
                    If className = "楼层设置" AndAlso item.propertyName.Contains("板楼梯") Then
                        Dim name As String = item.propertyName.Replace("板楼梯", "板")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If
                        name = item.propertyName.Replace("板楼梯", "楼梯")
                        ' Unlike the first pass, the "楼梯" variant here also drops "现浇". For
                        ' example, "现浇板楼梯X" gives "现浇板X" and "楼梯X".
                        name = name.Replace("现浇", "")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If

                    End If
                    If className = "楼层设置" AndAlso (item.propertyName = "柱抗震等级" OrElse item.propertyName = "柱环境类别") Then
                        Dim name As String = item.propertyName.Replace("柱", "框架柱")
                        If Not pHashSet.Contains(name) Then
                            SetPropertyValue(ele, name, item.propertyValue, doc)
                        End If

                    End If

                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Turns each child element of a Params node into a PropertyData keyed by its Name attribute;
    ''' missing attributes read as empty strings, so those fields keep their defaults.
    ''' </summary>
    Private Shared Function CollectionAdd(xmlnode As XmlNode) As Collection
        Dim pCol As New Collection
        For i As Integer = 0 To xmlnode.ChildNodes.Count - 1
            Dim item As PropertyData = New PropertyData
            ' Each child is cast to XmlElement, so a comment or text node among the children makes
            ' the cast throw.
            Dim RefParm As XmlElement = xmlnode.ChildNodes(i)
            item.propertyName = RefParm.GetAttribute("Name")
            item.oldPropertyName = RefParm.GetAttribute("OldName")
            item.propertyValue = RefParm.GetAttribute("Value")
            Dim strVauleType As String = RefParm.GetAttribute("ValueType")
            ' ValueType, Extend and Belong are parsed with CInt, so a non-numeric attribute throws
            ' and aborts the whole load.
            If strVauleType <> "" Then
                item.valueType = CInt(strVauleType)
            End If
            Dim strList As String = RefParm.GetAttribute("List")
            If strList <> "" Then
                ' List is split on ';', so List="a;b" gives {"a", "b"}.
                item.valueList = strList.Split(";"c)
            End If
            Dim strExtend As String = RefParm.GetAttribute("Extend")
            If strExtend <> "" Then
                item.bExtend = CInt(strExtend)
            End If
            Dim strBelong As String = RefParm.GetAttribute("Belong")
            If strBelong <> "" Then
                item.bBelong = CInt(strBelong)
            End If
            Dim strIsEntity As String = RefParm.GetAttribute("IsEntity")
            If strIsEntity <> "" Then
            End If
            Dim strType As String = RefParm.GetAttribute("Type")
            If strType <> "" Then
            End If
            ' The first entry per name wins; a repeated Name is ignored.
            If Not pCol.Contains(item.propertyName) Then
                pCol.Add(item, item.propertyName)
            End If
        Next
        Return pCol
    End Function
    ''' <summary>
    ''' Attaches the entity only if the element has no entity of the same schema yet. It returns
    ''' True only when it attached, and False for a missing element or entity or when that schema is
    ''' already present. An existing entity is never overwritten.
    ''' </summary>
    Public Shared Function AddProperty(ByVal element As Element, ByVal entity As Entity) As Boolean
        Dim bResult As Boolean = False
        If element Is Nothing Then
            Return bResult
        End If
        If entity Is Nothing OrElse entity.Schema Is Nothing Then
            Return bResult
        End If
        Dim guids As IList(Of Guid) = element.GetEntitySchemaGuids()
        If guids.Count = 0 Then
            element.SetEntity(entity)
            bResult = True
        Else
            Dim bExit As Boolean = False
            ' The whole list is scanned even after a match; any match is enough to skip attaching.
            For Each guid As Guid In guids
                If guid.Equals(entity.SchemaGUID) Then
                    bExit = True
                End If
            Next
            If bExit = False Then
                element.SetEntity(entity)
                bResult = True
            End If
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Returns the element's registered entity as chosen by GetCXEntitySG, or Nothing when none of
    ''' its schemas is registered.
    ''' </summary>
    Public Shared Function GetPropertyEntity(ByVal element As Element) As Entity
        Dim guids As IList(Of Guid) = element.GetEntitySchemaGuids()
        If guids.Count = 0 Then
            Return Nothing
        End If

        Dim pGuid As Guid = GetCXEntitySG(guids)
        If pGuid.Equals(m_DfGuid) Then
            Return Nothing
        End If
        Dim schema As Schema = Schema.Lookup(pGuid)
        Return element.GetEntity(schema)
    End Function
    ''' <summary>
    ''' Deletes only the registered entity picked by GetCXEntitySG; other schemas on the element
    ''' stay.
    ''' </summary>
    Public Shared Sub ClearProperty(ByVal element As Element)
        Dim guids As IList(Of Guid) = element.GetEntitySchemaGuids()
        If guids.Count = 0 Then
            Return
        End If
        Dim pGuid As Guid = GetCXEntitySG(guids)
        If pGuid.Equals(m_DfGuid) Then
            Return
        End If
        Dim schema As Schema = Schema.Lookup(pGuid)

        Dim eres = element.DeleteEntity(schema)
    End Sub
    ''' <summary>
    ''' Deletes the entity of the given schema whether or not it is registered; guidstr must be a
    ''' valid GUID string or the Guid constructor throws.
    ''' </summary>
    Public Shared Sub NewClearProperty(ByVal element As Element, guidstr As String)
        Dim guids As IList(Of Guid) = element.GetEntitySchemaGuids()
        If guids.Count = 0 Then
            Return
        End If
        Dim pGuid As Guid = New Guid(guidstr)
        Dim schema As Schema = Schema.Lookup(pGuid)
        If schema Is Nothing Then
            Return
        End If
        Dim eres = element.DeleteEntity(schema)
    End Sub


    ''' <summary>
    ''' Returns the first of the element's schema GUIDs whose lower-case text is in GuidList, so
    ''' with several registered schemas the element's own GUID order decides. When none match it
    ''' returns m_DfGuid.
    ''' </summary>
    Public Shared Function GetCXEntitySG(guids As List(Of Guid)) As Guid
        For Each guid As Guid In guids
            If GuidList.Contains(guid.ToString.ToLower) Then
                Return guid
            End If
        Next
        Return m_DfGuid
    End Function
    ''' <summary>
    ''' Resolves a value in order: the schema's own field of that name, then the "数据集合" map entry,
    ''' then the configured default for the class named by the map's "构件类型" entry. If all of these
    ''' fail it returns an empty string.
    ''' </summary>
    Public Shared Function GetPropertyValue(element As Element, name As String, m_doc As Document) As String
        Dim value As String = ""
        If element Is Nothing Then
            Return ""
        End If
        If element.GetEntitySchemaGuids().Count > 0 Then
            Dim guid1 As Guid = New Guid
            guid1 = GetCXEntitySG(element.GetEntitySchemaGuids())
            If guid1.Equals(m_DfGuid) Then
                Return ""
            End If
            Dim pschema = Schema.Lookup(guid1)
            If pschema Is Nothing Then
                Return ""
            End If
            Dim entity As Entity = element.GetEntity(pschema)
            If entity Is Nothing OrElse entity.Schema Is Nothing Then
                Return ""
            End If

            ' A missing name and an empty stored value both come back as an empty string, so
            ' callers cannot tell them apart.
            Dim field As Field = pschema.GetField(name)
            If field Is Nothing Then
                field = pschema.GetField("数据集合")
                If field IsNot Nothing Then
                    Dim pDic As IDictionary(Of String, String) = entity.Get(Of IDictionary(Of String, String))(field)
                    If pDic.ContainsKey(name) Then
                        Return pDic(name)
                    Else
                        ' For example, if the map lacks X but holds 构件类型=Y and Y's configuration
                        ' gives X the Value "0", the result is "0".
                        Dim ClassName As String = ""
                        If pDic.ContainsKey("构件类型") Then
                            ClassName = pDic("构件类型")
                        End If
                        If m_GJPropertyColl.ContainsKey(ClassName) Then
                            Dim pReColl As Collection = m_GJPropertyColl(ClassName)
                            If pReColl.Contains(name) Then
                                Dim pData As PropertyData = pReColl(name)
                                Return pData.propertyValue
                            End If
                        End If
                    End If
                End If
                Return ""
            End If
            value = entity.Get(Of String)(field)
        End If
        Return value
    End Function
    ''' <summary>
    ''' Returns the registered entity's "数据集合" map. Every failure path returns a new empty
    ''' dictionary.
    ''' </summary>
    Public Shared Function GetPropertyDic(element As Element, m_doc As Document) As IDictionary(Of String, String)
        Dim value As String = ""
        If element Is Nothing Then
            Return New Dictionary(Of String, String)
        End If
        If element.GetEntitySchemaGuids().Count > 0 Then
            Dim guid1 As Guid = New Guid
            guid1 = GetCXEntitySG(element.GetEntitySchemaGuids())
            If guid1.Equals(m_DfGuid) Then
                Return New Dictionary(Of String, String)
            End If
            Dim pschema = Schema.Lookup(guid1)
            If pschema Is Nothing Then
                Return New Dictionary(Of String, String)
            End If
            Dim entity As Entity = element.GetEntity(pschema)
            If entity Is Nothing OrElse entity.Schema Is Nothing Then
                Return New Dictionary(Of String, String)
            End If

            Dim field As Field = pschema.GetField("数据集合")
            If field IsNot Nothing Then
                Dim pDic As IDictionary(Of String, String) = entity.Get(Of IDictionary(Of String, String))(field)
                Return pDic
            End If

        End If
        Return New Dictionary(Of String, String)
    End Function

    ''' <summary>
    ''' Adds one entry per numbered floor, keyed by a label built from its number and its own and
    ''' next elevation. The last floor is never added because it has no next floor, and the first
    ''' entry per label is kept.
    ''' </summary>
    Public Shared Sub loadFloorInformation(doc As Document, ByRef rfDic As Dictionary(Of String, FloorDefinition))
        Dim ListFloorDefinition As New List(Of FloorDefinition)
        ListFloorDefinition = GetRevitFloor(doc)

        For i As Integer = 0 To ListFloorDefinition.Count - 2
            Dim pFloor As FloorDefinition = ListFloorDefinition(i)
            If pFloor.Number Is Nothing Or pFloor.Number = "" Then
                Continue For
            End If
            Dim pFloorNext As FloorDefinition = ListFloorDefinition(i + 1)

            ' For example, Number "2" with elevations 3.6 and 7.2 gives "2 (3.600m~7.200m)". The
            ' labels follow the order GetRevitFloor returns.
            Dim QDTC As String = pFloor.Number + " (" + Format(pFloor.mElevation, "0.000") + "m~" + Format(pFloorNext.mElevation, "0.000") + "m)"
            If Not rfDic.ContainsKey(QDTC) Then
                rfDic.Add(QDTC, pFloor)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes to the element's registered entity. Elements without any schema are ignored, and a
    ''' Nothing value is written as an empty string.
    ''' </summary>
    Public Shared Sub SetPropertyValue(ByVal element As Element, name As String, value As String, m_doc As Document)
        If element Is Nothing Then
            Return
        End If
        If value Is Nothing Then
            value = New String(CType(Nothing, Char()))
        End If
        If element Is Nothing OrElse Not element.GetEntitySchemaGuids().Count > 0 Then
            Return
        End If


        Dim pGuid1 As Guid = GetCXEntitySG(element.GetEntitySchemaGuids().ToList)
        SetEntityValue(element, pGuid1, name, value, m_doc)
    End Sub
    ''' <summary>
    ''' Same as the other overload, but writes to the given schema GUID instead of the one
    ''' GetCXEntitySG picks; NewInitProPerties uses it to target the new schema during migration.
    ''' </summary>
    Public Shared Sub SetPropertyValue(ByVal element As Element, name As String, value As String, guid As System.Guid, m_doc As Document)
        If element Is Nothing Then
            Return
        End If
        If value Is Nothing Then
            value = New String(CType(Nothing, Char()))
        End If
        If element Is Nothing OrElse Not element.GetEntitySchemaGuids().Count > 0 Then
            Return
        End If

        SetEntityValue(element, guid, name, value, m_doc)
    End Sub
    ''' <summary>
    ''' Writes one value into the element's entity of the given schema. It returns without writing
    ''' for the sentinel GUID or when the element has no entity of that schema.
    ''' </summary>
    Private Shared Sub SetEntityValue(ByVal element As Element, guid As Guid, name As String, value As String, m_doc As Document)
        If guid.Equals(m_DfGuid) Then
            Return
        End If
        Dim schema As Schema = Schema.Lookup(guid)
        Dim entity As Entity = element.GetEntity(schema)
        If entity Is Nothing OrElse entity.Schema Is Nothing Then
            Return
        End If

        Dim buildingType As String = ""
        Dim bOnlyNoteText As Boolean = False
        ' Only schemas with their own "构件类型" field can redirect writes. A map-only "CXProperty"
        ' schema yields no field here, so its writes always stay on the element.
        Dim typeField As Field = schema.GetField("构件类型")

        If typeField IsNot Nothing Then
            buildingType = entity.Get(Of String)(typeField)
            If m_GJPropertyColl.ContainsKey(buildingType) Then
                Dim pcol As Collection = m_GJPropertyColl(buildingType)
                If pcol.Contains(name) Then
                    Dim pData As PropertyData = pcol(name)
                    If pData.bBelong = 1 Then
                        bOnlyNoteText = True
                    End If
                End If
            End If
        End If

        ' A property configured with bBelong = 1 is stored on the element's type instead of the
        ' element itself, provided the element has a type.
        If bOnlyNoteText Then
            If Not element.GetTypeId() Is Nothing AndAlso Not element.GetTypeId().IntegerValue = -1 Then
                '如果为面积构建和平面没有布置图纸时，建筑面积第一下载图纸范围内判断是否存在文字注释，文字注释内的数据赋值给自己
                If buildingType = "建筑面积" AndAlso TypeOf element Is Group Then
                    ' For a "建筑面积" Group, the target becomes the type of the last TextNote among
                    ' its members. If there is no TextNote, the target stays the group.
                    Dim pIdList As IList(Of ElementId) = CType(element, Group).GetMemberIds()
                    For Each id1 As ElementId In pIdList
                        If TypeOf (m_doc.GetElement(id1)) Is TextNote Then
                            element = m_doc.GetElement(m_doc.GetElement(id1).GetTypeId())
                        End If
                    Next
                Else
                    element = m_doc.GetElement(element.GetTypeId())

                End If
                ' The entity is re-read from the redirect target, and the write is skipped when
                ' that target does not carry this schema.
                entity = element.GetEntity(schema)
                If entity Is Nothing OrElse entity.Schema Is Nothing Then
                    Return
                End If
            End If

        End If

        ' A dedicated field is written directly; otherwise the name becomes a key in the "数据集合"
        ' map.
        Dim field1 As Field = schema.GetField(name)
        If field1 Is Nothing Then
            field1 = schema.GetField("数据集合")

            If field1 IsNot Nothing Then
                Dim pDic As IDictionary(Of String, String) = entity.Get(Of IDictionary(Of String, String))(field1)
                ' Removing before adding makes this an upsert; Add alone would throw on an
                ' existing key. The map is set back on the entity and the entity back on the
                ' element so the change is stored.
                If pDic.ContainsKey(name) Then
                    pDic.Remove(name)
                End If

                pDic.Add(name, value)
                entity.[Set](Of IDictionary(Of String, String))(field1, pDic)
                element.SetEntity(entity)
            End If

        Else
            entity.[Set](Of String)(field1, value)
            element.SetEntity(entity)
        End If
    End Sub
    ''' <summary>
    ''' Opens and commits its own "Update_Entity" transaction, on every path including early
    ''' returns, so it must be called with no other transaction open. Names without their own simple
    ''' field are not written into the map.
    ''' </summary>
    Public Shared Sub SetEntityValue(ByVal element As Element, name As String, value As String, m_doc As Document)
        Dim m_Transaction = New Transaction(m_doc, "Update_Entity")
        Try
            m_Transaction.Start()
            If element Is Nothing Then
                Return
            End If
            If value Is Nothing Then
                value = New String(CType(Nothing, Char()))
            End If
            If element Is Nothing OrElse Not element.GetEntitySchemaGuids().Count > 0 Then
                Return
            End If


            Dim pGuid1 As Guid = GetCXEntitySG(element.GetEntitySchemaGuids().ToList)
            If pGuid1.Equals(m_DfGuid) Then
                Return
            End If
            Dim schema As Schema = Schema.Lookup(pGuid1)
            Dim entity As Entity = element.GetEntity(schema)
            ' Map-only schemas have no field per name, so this returns without a write.
            Dim ListField As Field = schema.GetField(name)
            If ListField Is Nothing Then
                Return
            End If
            entity.[Set](Of String)(ListField, value)
            element.SetEntity(entity)
        Catch ex As Exception
        Finally
            m_Transaction.Commit()
        End Try

    End Sub
    ''' <summary>
    ''' Array fields come back as a list, and a simple field as a one-item list; map fields, missing
    ''' names and unregistered elements give an empty list.
    ''' </summary>
    Public Shared Function GetPropertyArrayValue(ByVal element As Element, name As String) As List(Of String)
        Dim ListValue As New List(Of String)
        If Not element.GetEntitySchemaGuids().Count > 0 Then
            Return ListValue
        End If
        Dim pGuid1 As Guid = GetCXEntitySG(element.GetEntitySchemaGuids())
        If pGuid1.Equals(m_DfGuid) Then
            Return ListValue
        End If
        Dim pschema As Schema = Schema.Lookup(pGuid1)
        Dim objectPtr As Entity = element.GetEntity(pschema)
        If objectPtr Is Nothing OrElse objectPtr.Schema Is Nothing Then
            Return ListValue
        End If

        Dim field As Field = pschema.GetField(name)
        If field Is Nothing Then
            Return ListValue
        End If

        If field.ContainerType = ContainerType.Array Then
            ListValue = objectPtr.Get(Of IList(Of String))(field).ToList()
        ElseIf field.ContainerType = ContainerType.Simple Then
            ListValue.Add(objectPtr.Get(Of String)(field))
        End If
        Return ListValue
    End Function
    ''' <summary>
    ''' An array field takes the whole list and a simple field takes only values(0). With an empty
    ''' list, a simple field keeps its value, though the entity is still set back.
    ''' </summary>
    Public Shared Sub SetPropertyArrayValue(ByVal element As Element, name As String, values As List(Of String))
        If values Is Nothing Then
            Return
        End If
        If Not element.GetEntitySchemaGuids().Count > 0 Then
            Return
        End If
        Dim pGuid As Guid = GetCXEntitySG(element.GetEntitySchemaGuids())
        If pGuid.Equals(m_DfGuid) Then
            Return
        End If
        Dim schema As Schema = Schema.Lookup(pGuid)
        Dim objectPtr As Entity = element.GetEntity(schema)
        If objectPtr Is Nothing OrElse objectPtr.Schema Is Nothing Then
            Return
        End If

        Dim field As Field = schema.GetField(name)
        If field Is Nothing Then
            Return
        End If
        If field.ContainerType = ContainerType.Array Then
            objectPtr.[Set](Of IList(Of String))(field, values)
        ElseIf field.ContainerType = ContainerType.Simple AndAlso values.Count > 0 Then
            objectPtr.[Set](Of String)(field, values(0))
        End If
        element.SetEntity(objectPtr)
    End Sub
    ''' <summary>
    ''' Reads the properties of the registered entity, or returns an empty list when none of the
    ''' element's schemas is registered.
    ''' </summary>
    Public Shared Function GetProperties(element As Element) As List(Of PropertyData)
        Dim list As New List(Of PropertyData)
        If Not element.GetEntitySchemaGuids().Count > 0 Then
            Return list
        End If

        Dim guid As Guid = GetCXEntitySG(element.GetEntitySchemaGuids())
        If guid.Equals(m_DfGuid) Then
            Return list
        End If
        list = GetProperties(element, guid.ToString)
        Return list
    End Function
    ''' <summary>
    ''' Flattens one schema's entity into name/value pairs: each simple field becomes one entry and
    ''' each map key another, while array fields are skipped. An unknown schema or a missing entity
    ''' gives an empty list.
    ''' </summary>
    Public Shared Function GetProperties(element As Element, guidStr As String) As List(Of PropertyData)
        Dim list As New List(Of PropertyData)
        If Not element.GetEntitySchemaGuids().Count > 0 Then
            Return list
        End If
        Dim CXEntityId As Guid = New Guid(guidStr)
        Dim schema As Schema = Schema.Lookup(CXEntityId)
        If schema Is Nothing Then
            Return list
        End If
        Dim entity As Entity = element.GetEntity(schema)
        If entity Is Nothing OrElse entity.Schema Is Nothing Then
            Return list
        End If
        ' For example, a "CXProperty" entity whose map holds a=1 and b=2 yields two entries named
        ' a and b.
        For Each field1 As Field In schema.ListFields
            If field1.ContainerType = ContainerType.Simple Then
                Dim property1 As New PropertyData
                property1.propertyName = field1.FieldName
                property1.propertyValue = entity.Get(Of String)(field1)
                list.Add(property1)
            Else
                If field1.ContainerType = ContainerType.Map Then
                    Dim pDic As IDictionary(Of String, String) = entity.Get(Of IDictionary(Of String, String))(field1)
                    For Each keyvaluePair1 In pDic
                        Dim property1 As New PropertyData
                        property1.propertyName = keyvaluePair1.Key
                        property1.propertyValue = keyvaluePair1.Value
                        list.Add(property1)
                    Next
                End If
            End If
        Next

        Return list
    End Function
    '获取所有GUID的属性集, 旧代码有调用, 请慎用
    Public Shared Function GetProperties1(element As Element) As Dictionary(Of String, List(Of PropertyData))
        ' Unlike GetProperties, this reads every attached schema, registered or not, keyed by the
        ' GUID's ToString text. Schemas that cannot be looked up are skipped.
        Dim rltDic As New Dictionary(Of String, List(Of PropertyData))
        If element.GetEntitySchemaGuids().Count = 0 Then
            Return rltDic
        End If
        ' Each entry flattens simple fields and map keys the same way GetProperties does.
        For Each guid In element.GetEntitySchemaGuids()
            Dim schema As Schema = Schema.Lookup(guid)
            If schema Is Nothing Then
                Continue For
            End If
            Dim pEntity As Entity = element.GetEntity(schema)
            If pEntity Is Nothing OrElse pEntity.Schema Is Nothing Then
                Continue For
            End If
            Dim entityList As New List(Of PropertyData)
            For Each field1 As Field In schema.ListFields
                If field1.ContainerType = ContainerType.Simple Then
                    Dim property1 As New PropertyData
                    property1.propertyName = field1.FieldName
                    property1.propertyValue = pEntity.Get(Of String)(field1)
                    entityList.Add(property1)
                ElseIf field1.ContainerType = ContainerType.Map Then
                    Dim pDic As IDictionary(Of String, String) = pEntity.Get(Of IDictionary(Of String, String))(field1)
                    For Each item As KeyValuePair(Of String, String) In pDic
                        Dim property1 As New PropertyData
                        property1.propertyName = item.Key
                        property1.propertyValue = item.Value
                        entityList.Add(property1)
                    Next
                End If
            Next
            rltDic.Add(guid.ToString, entityList)
        Next

        Return rltDic
    End Function

#Region "楼层信息"
    ''' <summary>
    ''' 标准层号自动生成
    ''' </summary>
    ''' <param name="listLevels"></param>
    Public Shared Function GetRevitFloor(ByVal doc As Document, listLevels As List(Of Element)) As List(Of FloorDefinition)
        ' A non-empty RevitClass.RevitFloorList is returned as is, and listLevels is ignored in
        ' that case.
        If RevitClass.RevitFloorList IsNot Nothing AndAlso RevitClass.RevitFloorList.Count > 0 Then
            Return RevitClass.RevitFloorList
        End If
        If listLevels Is Nothing Then
            Dim pCollector As New FilteredElementCollector(doc)
            ' Without a supplied list, every Level in the document is collected.
            listLevels = CType(pCollector.OfClass(GetType(Level)).ToElements(), List(Of Element))
        End If
        Return GetNewRevitFloor(doc, listLevels)

    End Function
    ''' <summary>
    ''' 获取剩余的层
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listAllLevels"></param>
    ''' <returns></returns>
    Private Shared Function GetNewRevitFloor(ByVal doc As Document, ByVal listAllLevels As IList(Of Element)) As List(Of FloorDefinition)
        ' Builds one FloorDefinition per level and splits them by whether "楼层编号" is set. If any
        ' level has a number, only numbered levels are returned; otherwise all levels are numbered
        ' by elevation. The numbers are finally made consecutive in elevation order.
        Dim FloorInfos As New List(Of FloorDefinition)
        Dim NewListF As New List(Of FloorDefinition)
        If listAllLevels IsNot Nothing Then
            For Each ele As Element In listAllLevels
                Dim pRevitFloor As Level = CType(ele, Level)

                Dim strNumber = GetPropertyValue(ele, "楼层编号", doc)
                Dim PfloorDefination As New FloorDefinition
                ' Level.Elevation is in Revit's internal feet, so it is converted to metres and
                ' rounded to three decimals.
                PfloorDefination.mElevation = Math.Round(pRevitFloor.Elevation * 0.3048, 3)
                PfloorDefination.mName = pRevitFloor.Name
                PfloorDefination.mElementId = pRevitFloor.Id
                If strNumber IsNot Nothing Then
                    If strNumber.Length > 0 Then
                        PfloorDefination.Number = strNumber
                        FloorInfos.Add(PfloorDefination)
                    Else
                        NewListF.Add(PfloorDefination)
                    End If
                Else
                    NewListF.Add(PfloorDefination)
                End If
            Next
        End If
        ' Unnumbered levels are dropped as soon as at least one level carries a number; the
        ' numbered ones are only sorted by elevation.
        If FloorInfos.Count = 0 Then
            BiaoGaoLevelBind(NewListF, False)
            FloorInfos = NewListF
        Else
            BiaoGaoLevelBind(FloorInfos, True)

        End If

        ' Numbers are parsed with CInt, so a non-numeric "楼层编号" throws. The renumbered values are
        ' assigned back by position, and the lowest goes to the lowest level.
        Dim tempList As List(Of Integer) = New List(Of Integer)()
        For Each floor As FloorDefinition In FloorInfos
            tempList.Add(CInt(floor.Number))
        Next
        SortFloorIndex(tempList)
        For i As Integer = 0 To FloorInfos.Count - 1
            FloorInfos(i).Number = tempList(i).ToString
        Next
        Return FloorInfos
    End Function

    ''' <summary>
    ''' Sorts the list, keeps its lowest value and replaces each later value with its predecessor
    ''' plus one, skipping 0. For example, {-2, 1, 5} becomes {-2, -1, 1}, and {3, 3, 9} becomes {3,
    ''' 4, 5}.
    ''' </summary>
    Public Shared Sub SortFloorIndex(ByVal listIndex As List(Of Integer))
        listIndex.Sort()
        For i As Integer = 1 To listIndex.Count - 1
            listIndex(i) = listIndex(i - 1) + 1
            If listIndex(i) = 0 Then
                listIndex(i) = 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same as the two-argument overload with all of the document's levels, including the early
    ''' return of RevitClass.RevitFloorList.
    ''' </summary>
    Public Shared Function GetRevitFloor(ByVal doc As Document) As List(Of FloorDefinition)
        If RevitClass.RevitFloorList IsNot Nothing AndAlso RevitClass.RevitFloorList.Count > 0 Then
            Return RevitClass.RevitFloorList
        End If
        Dim listLevels As IList(Of Element) = Nothing
        Dim pCollector As New FilteredElementCollector(doc)
        listLevels = pCollector.OfClass(GetType(Level)).ToElements()
        Return GetNewRevitFloor(doc, listLevels)
    End Function
    ''' <summary>
    ''' 标高自动注写楼层编号
    ''' </summary>
    ''' <param name="existinglevels">生成xml的楼层</param>
    ''' <param name="b">楼层是否全部标注楼层编号</param>
    Private Shared Sub BiaoGaoLevelBind(ByRef existinglevels As List(Of FloorDefinition), b As Boolean)
        ' Sorts the levels by elevation in place, ascending. When b is False, levels below zero
        ' are numbered from minus their count up to -1 and the rest from 1 upward.
        Dim nDownIndex As Integer = 0
        Dim tempFloor As New FloorDefinition
        If existinglevels.Count > 0 Then
            ' Bubble sort: each outer pass moves the highest remaining elevation to the end, and
            ' equal elevations keep their order.
            For i As Integer = 0 To existinglevels.Count - 1
                For j As Integer = 0 To existinglevels.Count - i - 2
                    If existinglevels(j + 1).mElevation < existinglevels(j).mElevation Then
                        tempFloor = existinglevels(j)
                        existinglevels(j) = existinglevels(j + 1)
                        existinglevels(j + 1) = tempFloor
                        If i = existinglevels.Count - 1 Then
                            tempFloor = existinglevels(j + 1)
                        End If
                    End If
                Next
            Next
        End If
        If b Then
            Return
        End If
        ' nDownIndex ends as minus the number of levels below zero, which is the number given to
        ' the lowest one.
        For i As Integer = 0 To existinglevels.Count - 1
            If existinglevels(i).mElevation < 0 Then
                nDownIndex -= 1
            End If
        Next

        If existinglevels.Count > 0 Then
            Dim index As Integer = 1

            ' For example, elevations -6, -3, 0 and 3.6 get -2, -1, 1 and 2; a level at exactly 0
            ' counts as above ground.
            For i As Integer = 0 To existinglevels.Count - 1
                If existinglevels(i).mElevation >= 0 Then
                    existinglevels(i).Number = index.ToString()
                    index += 1

                Else
                    existinglevels(i).Number = nDownIndex.ToString()
                    nDownIndex += 1
                End If
            Next
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Returns each distinct non-blank "楼层编号" value once, keyed by itself, in the order the level
    ''' collector returns the levels.
    ''' </summary>
    Public Shared Function Get_Revit_AllFloorNumber(doc As Document) As Collection
        Dim collCols As New Collection
        Dim pCollector As New FilteredElementCollector(doc)
        pCollector.OfClass(GetType(Level))
        Dim ListFloorDefinition As New List(Of FloorDefinition)
        For Each ele As Element In pCollector.ToElements
            Dim pRevitFloor As Level = CType(ele, Level)

            Dim strNumber = GetPropertyValue(ele, "楼层编号", doc)
            If Not String.IsNullOrWhiteSpace(strNumber) Then
                If strNumber.Length > 0 Then
                    If Not collCols.Contains(strNumber) Then
                        collCols.Add(strNumber, strNumber)
                    End If

                End If
            End If
        Next
        Return collCols
    End Function
    ''' <summary>
    ''' Returns every ElementType in the document, including all family and system types.
    ''' </summary>
    Public Shared Function GetClassItemTypeAll(ByVal m_doc As Document) As List(Of Element)
        Dim list As New List(Of Element)
        Dim pCollector As FilteredElementCollector = New FilteredElementCollector(m_doc).OfClass(GetType(ElementType))
        Return pCollector.ToElements().ToList
    End Function
    ''' <summary>
    ''' These two wrappers only reorder arguments for GetPropertyValue and SetPropertyValue, so they
    ''' follow the same lookup, default and redirect rules.
    ''' </summary>
    Public Shared Function GetProperValue(element As Element, doc As Document, name As String) As String
        Dim strValue As String = GetPropertyValue(element, name, doc)
        Return strValue
    End Function
    Public Shared Sub SetProperValue(element As Element, doc As Document, name As String, value As String)
        SetPropertyValue(element, name, value, doc)
    End Sub

End Class
