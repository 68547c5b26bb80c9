' Keeps a string-to-string property dictionary on Revit elements through extensible storage, with
' one map field per entity and a schema keyed by the GUIDs of the ParamType entries in the
' configuration. The constructor indexes those ParamTypes by lowercased GUID and NewGuid.
' GetElemEntityGUID uses the NewGuid index, plus two fixed GUIDs, to pick which entity on an
' element is the managed one, and GetFileName uses the same index to pick between the two map
' field names. Reads go through GetPropertyValueToDictionary; writes merge into that dictionary
' and store it back through SetPropertyValue, and the AddProperty family attaches a fresh entity
' built from a ParamType's defaults. The query methods find elements by the schema a type name
' maps to, optionally narrowed by view, level or the stored "构件类型" value. The write methods change
' the document, so Revit requires an open transaction around them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RaldaZa.Az3D.Base
Imports RevitLib

''' <summary>
''' Holds the current document and the configuration model; every query and write below runs against
''' m_Doc unless a document is passed in.
''' </summary>
Public Class PropertyOperate_Dictionary

    ''' <summary>
    ''' Configured ParamTypes keyed by their GUID in lower case; when two entries share a GUID, the
    ''' first one wins.
    ''' </summary>
    Private mParamTypeDictionary As New Dictionary(Of String, ParamType)
    ''' <summary>
    ''' Configured ParamTypes keyed by their NewGuid in lower case. GetElemEntityGUID and
    ''' GetFileName use it, so only schemas registered here (or the two fixed GUIDs) count as
    ''' managed entities.
    ''' </summary>
    Private mNewParamTypeDictionary As New Dictionary(Of String, ParamType)

    ''' <summary>
    ''' Configuration model whose ParamTypeList drives lookups by type name, the migration in
    ''' UpdateAllProperty and the defaults in FillParamType.
    ''' </summary>
    Private m_CptXmlModel As CptTypeModel = Nothing
    Private m_Doc As Document = Nothing

    ''' <summary>
    ''' Map field names. The "_通节" name is used only for the two type names listed in
    ''' IsSharedCptTypeName; every other type uses DICFIELDNAM.
    ''' </summary>
    Private DICFIELDNAM As String = "数据字典"
    Private DICFIELDNAM_TJ As String = "数据字典_通节"

    ' 2023年12月10日 指令改版 20231030 数据字典合并为1个,通节类型单独1个数据字典

    Private SCHEMANAME As String = "增玻数据字典"

    ''' <summary>
    ''' Schema name for the two shared type names; it is the same text as the DICFIELDNAM_TJ field
    ''' name.
    ''' </summary>
    Private SCHEMANAME_TJ As String = "数据字典_通节" ' 族类型

    ''' <summary>
    ''' Fills both GUID indexes from the configuration. A ParamType whose NewGuid is missing from
    ''' the config would fail on the ToLower call in AddParamTypeNewGuidDictionary.
    ''' </summary>
    Sub New(ByVal configXml As AzXmlConfig3D, doc As Document)
        m_Doc = doc
        m_CptXmlModel = configXml.CptTypeModel
        For Each tempParamType In configXml.CptTypeModel.ParamTypeList
            AddParamTypeDictionary(tempParamType.GUID, tempParamType)
            AddParamTypeNewGuidDictionary(tempParamType.NewGuid, tempParamType)
        Next
    End Sub
    ''' <summary>
    ''' Switches the target document only; the GUID indexes and the configuration model are kept as
    ''' they are.
    ''' </summary>
    Public Sub ChangeDocument(ByVal doc As Document)
        m_Doc = doc
    End Sub
    ''' <summary>
    ''' Builds an entity whose single map field, named fieldName, holds dicVal. It reuses the schema
    ''' registered under the GUID, or registers one with that schema name and field name. The caller
    ''' still has to call SetEntity to attach the result.
    ''' </summary>
    Private Function NewSchemaBuilder_EntityDictionary(doc As Document, ByVal tyepGuid As Guid, ByVal schemaName As String, fieldName As String, ByVal dicVal As Dictionary(Of String, String)) As Entity

        Dim tempSchem_Leve0 As Schema
        Dim tempGuid As Guid = tyepGuid
        ' Schema.Lookup covers every schema loaded in the session, so a schema created earlier,
        ' even for another document, is reused here rather than rebuilt.
        tempSchem_Leve0 = Schema.Lookup(tyepGuid)
        Try
            If tempSchem_Leve0 Is Nothing Then

                Dim tempbooo As Boolean = SchemaBuilder.GUIDIsValid(tempGuid)
                Dim tempSchemaBuilder As SchemaBuilder
                tempSchemaBuilder = New SchemaBuilder(tempGuid)


                tempSchemaBuilder.SetReadAccessLevel(AccessLevel.Public)
                tempSchemaBuilder.SetSchemaName(schemaName) '族数据类型对应的数据字典名称
                ' The schema holds one String-to-String map field, so every stored property is
                ' kept as text inside this single field.
                Dim tempFB_AZTHBZ As FieldBuilder = tempSchemaBuilder.AddMapField(fieldName, GetType(String), GetType(String))
                tempFB_AZTHBZ.SetDocumentation("安装数据对象属性构建【父类】")
                tempSchem_Leve0 = tempSchemaBuilder.Finish()

            End If
        Catch ex As Exception
            ' Any failure while building the schema gives Nothing, and the callers then hand
            ' Nothing on to SetEntity.
            Return Nothing
        End Try

        ' The field is found by name on whatever schema was found or built, so an existing schema
        ' under this GUID must already have a field called fieldName.
        Dim tempEntity As New Entity(tempSchem_Leve0)
        Dim tempField As Field = tempSchem_Leve0.GetField(fieldName)

        tempEntity.[Set](Of IDictionary(Of String, String))(tempField, dicVal)
        Return tempEntity
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match against the two listed type names; these are the types stored
    ''' under the "_通节" schema and field names.
    ''' </summary>
    Private Function IsSharedCptTypeName(ByVal typeName As String) As Boolean
        Dim listStr() As String = {"窗体通节(钢铝)", "门体通节(钢铝)"}
        Return listStr.Contains(typeName)
    End Function

    ''' <summary>
    ''' Chooses the schema and field names from the type name, then delegates to the builder
    ''' overload that takes explicit names.
    ''' </summary>
    Private Function NewSchemaBuilder_EntityDictionary(doc As Document, ByVal tyepGuid As Guid, ByVal dicVal As Dictionary(Of String, String), CptTypeName As String) As Entity

        If IsSharedCptTypeName(CptTypeName) Then
            Return NewSchemaBuilder_EntityDictionary(doc, tyepGuid, SCHEMANAME_TJ, DICFIELDNAM_TJ, dicVal)
        Else
            Return NewSchemaBuilder_EntityDictionary(doc, tyepGuid, SCHEMANAME, DICFIELDNAM, dicVal)
        End If


    End Function
    ''' <summary>
    ''' Builds an entity for a ParamType under its NewGuid and fills the map with
    ''' ParamPropertyToDictionary, so it holds whatever values the model carries at call time.
    ''' </summary>
    Private Function NewSchemaBuilder_EntityDictionary(doc As Document, ByVal paramTypeModel As ParamType) As Entity

        ' New Guid(String) throws on a malformed NewGuid, and that happens before the Try block,
        ' so the exception reaches the caller.
        Dim tempGuid As Guid = New Guid(paramTypeModel.NewGuid)
        Dim tempSchem_Leve0 As Schema = Schema.Lookup(tempGuid)
        Try
            If tempSchem_Leve0 Is Nothing Then

                Dim tempbooo As Boolean = SchemaBuilder.GUIDIsValid(tempGuid)
                Dim tempSchemaBuilder As SchemaBuilder
                tempSchemaBuilder = New SchemaBuilder(tempGuid)

                tempSchemaBuilder.SetReadAccessLevel(AccessLevel.Public)

                ' The shared type names get the "_通节" schema and field names, which keeps the
                ' schema built here consistent with what GetFileName returns below.
                If IsSharedCptTypeName(paramTypeModel.Name) Then

                    tempSchemaBuilder.SetSchemaName(SCHEMANAME_TJ)
                    Dim tempFB_AZTHBZ As FieldBuilder = tempSchemaBuilder.AddMapField(DICFIELDNAM_TJ, GetType(String), GetType(String))
                    tempFB_AZTHBZ.SetDocumentation("安装数据对象属性构建【父类】")
                    tempSchem_Leve0 = tempSchemaBuilder.Finish()

                Else

                    tempSchemaBuilder.SetSchemaName(SCHEMANAME)
                    Dim tempFB_AZTHBZ As FieldBuilder = tempSchemaBuilder.AddMapField(DICFIELDNAM, GetType(String), GetType(String))
                    tempFB_AZTHBZ.SetDocumentation("安装数据对象属性构建【父类】")
                    tempSchem_Leve0 = tempSchemaBuilder.Finish()

                End If

            End If
        Catch ex As Exception
            Return Nothing
        End Try

        ' The field name is decided by the ParamType's name rather than by the schema that was
        ' found, so an older schema under the same GUID must have a field with this name.
        Dim fileNam = GetFileName(paramTypeModel)
        Dim tempEntity As New Entity(tempSchem_Leve0)
        Dim tempField As Field = tempSchem_Leve0.GetField(fileNam)

        tempEntity.[Set](Of IDictionary(Of String, String))(tempField, paramTypeModel.ParamPropertyToDictionary)
        Return tempEntity
    End Function

    ''' <summary>
    ''' Writes fileValue, which must be a Dictionary(Of String, String) or the cast throws, as the
    ''' entity for loopGuid, and always returns True. When isMandatory is set, the loopGuid schema
    ''' and all its entities are erased first, so the element never keeps that schema and the Else
    ''' branch runs.
    ''' </summary>
    Public Function AddOrUpdatePropertyDicStr(elem As Element, ByVal loopGuid As Guid, ByVal fileName As String, ByVal fileValue As Object, ByVal isMandatory As Boolean) As Boolean
        Dim booo As Boolean = False
        If isMandatory Then ClearElementAndType(loopGuid)
        Dim listGuid As IList(Of Guid) = elem.GetEntitySchemaGuids()
        ' Both branches write the same entity. The Else branch first removes the element's
        ' currently recognised managed entity, so the new one does not sit next to a different
        ' managed schema.
        If listGuid.Contains(loopGuid) Then
            Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, loopGuid, SCHEMANAME, fileName, DirectCast(fileValue, Dictionary(Of String, String)))
            elem.SetEntity(tempEntity)
            booo = True
        Else

            ClearProperty(Elem)
            Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, loopGuid, SCHEMANAME, fileName, DirectCast(fileValue, Dictionary(Of String, String)))
            elem.SetEntity(tempEntity)
            booo = True
        End If
        Return booo
    End Function
    ''' <summary>
    ''' Reads one field of type T from the entity stored under schGuid. It returns Nothing when the
    ''' element carries no such entity and default(T) when the field cannot be read.
    ''' </summary>
    Public Function GetPropertyValue(Of T)(elem As Element, ByVal schGuid As Guid, ByVal PropertyName As String) As Object


        Dim tempGuid As Guid = New Guid()
        Dim listGuid As IList(Of Guid) = elem.GetEntitySchemaGuids()
        If listGuid.Contains(schGuid) Then
            tempGuid = schGuid
            Dim tempSchema As Schema = Schema.Lookup(tempGuid)
            Dim tempEntity As Entity = elem.GetEntity(tempSchema)
            ' GetEntity yields an invalid entity rather than Nothing when nothing is stored, so
            ' the check on Schema covers that case as well.
            If tempEntity Is Nothing OrElse tempEntity.Schema Is Nothing Then Return Nothing
            Dim result As T
            result = Nothing
            Dim tempField1 As Field = tempSchema.GetField(PropertyName)
            ' Takes the typed path when the schema defines PropertyName. Otherwise it tries the
            ' lookup by name and keeps default(T) if that throws.
            If tempField1 IsNot Nothing AndAlso tempEntity.RecognizedField(tempField1) Then
                result = tempEntity.Get(Of T)(tempField1)
            Else
                Try
                    result = tempEntity.Get(Of T)(PropertyName)
                Catch ex As Exception

                End Try

            End If
            Return result
        Else
            Return Nothing
        End If


    End Function
    ''' <summary>
    ''' Returns the stored map of the element's managed entity, or an empty dictionary when the
    ''' element has no managed entity or the expected field is missing. Callers such as
    ''' SetPropertyValue mutate the result and write it back.
    ''' </summary>
    Public Function GetPropertyValueToDictionary(elem As Element) As Dictionary(Of String, String)

        Dim DicRTn As New Dictionary(Of String, String)

        If elem.GetEntitySchemaGuids().Count > 0 Then '=1 修改
            ' Only the first recognised GUID counts, so an element with several managed entities
            ' is read through just one of them.
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Return DicRTn
            End If
            Dim tempSchema As Schema = Schema.Lookup(tempGuid)

            Dim tempEntity As Entity = elem.GetEntity(tempSchema)
            If tempEntity Is Nothing OrElse tempEntity.Schema Is Nothing Then

                Return DicRTn
            End If
            ' The field name follows the ParamType registered under this GUID. For the two fixed
            ' GUIDs, which are not in the index, DICFIELDNAM is used.
            Dim fileName = GetFileName(tempGuid)
            For Each field As Field In tempSchema.ListFields

                If fileName = field.FieldName Then
                    If field IsNot Nothing AndAlso tempEntity.RecognizedField(field) Then

                        ' When the field matches, the whole map replaces the empty result; no
                        ' other field contributes.
                        DicRTn = tempEntity.Get(Of IDictionary(Of String, String))(field)
                    End If
                End If

            Next
        End If

        Return DicRTn
    End Function

    ''' <summary>
    ''' Field name for a ParamType: "_通节" for the two shared type names, DICFIELDNAM otherwise.
    ''' </summary>
    Private Function GetFileName(ByVal paramTypeModel As ParamType)
        Dim fileNam = DICFIELDNAM
        If IsSharedCptTypeName(paramTypeModel.Name) Then
            fileNam = DICFIELDNAM_TJ
        End If
        Return fileNam
    End Function

    ''' <summary>
    ''' Field name for a schema GUID, resolved through the NewGuid index. A GUID that is not
    ''' indexed, such as an old GUID or one of the fixed ones, falls back to DICFIELDNAM.
    ''' </summary>
    Private Function GetFileName(ByVal tempGuid As Guid)
        Dim fileNam = DICFIELDNAM
        Dim tempKey As String = tempGuid.ToString.ToLower()
        If mNewParamTypeDictionary.ContainsKey(tempKey) Then
            Dim paramTypeModel = mNewParamTypeDictionary(tempKey)
            If IsSharedCptTypeName(paramTypeModel.Name) Then
                fileNam = DICFIELDNAM_TJ
            End If

        End If

        Return fileNam
    End Function

    ''' <summary>
    ''' Returns the GUID of the element's managed entity, or Guid.Empty when the element has none.
    ''' </summary>
    Public Function GetElementByTypeGuid(elem As Element) As Guid
        Dim guidTemp = Guid.Empty
        If elem.GetEntitySchemaGuids().Count > 0 Then
            guidTemp = GetElemEntityGUID(elem.GetEntitySchemaGuids())
        End If

        Return guidTemp
    End Function

    ''' <summary>
    ''' Single-value read that gives "" both when the key is missing and when there is no managed
    ''' entity, so the two cases cannot be told apart.
    ''' </summary>
    Public Function GetPropertyValue(elem As Element, ByVal proName As String) As String
        Dim tempValue As String = ""

        Dim dic = GetPropertyValueToDictionary(elem)
        If dic.ContainsKey(proName) Then
            tempValue = dic(proName)
        End If
        Return tempValue
    End Function

    ''' <summary>
    ''' Moves one ParamType's stored data onto a freshly built schema under its NewGuid. It works
    ''' only when isMandatory is True and a schema exists under GUID or NewGuid, and its return
    ''' value stays False on every path.
    ''' </summary>
    Public Function UpdateProperty(ByVal tempParamTyp As ParamType, Optional ByVal isMandatory As Boolean = False) As Boolean
        Dim booo As Boolean = False
        If tempParamTyp Is Nothing Then Return booo
        Dim tempGuid As Guid = Guid.Empty
        Dim newGuid As Guid = Guid.Empty

        ' A GUID that fails to parse stays Guid.Empty, and its lookup then finds no schema, so the
        ' search moves on to NewGuid.
        Guid.TryParse(tempParamTyp.GUID, tempGuid)
        Guid.TryParse(tempParamTyp.NewGuid, newGuid)

        Dim isTypeGuid As Boolean = True
        Dim tempSchema As Schema = Schema.Lookup(tempGuid)

        ' isTypeGuid records which GUID the data currently lives under, so FillParamType and the
        ' filters below read from that schema.
        If tempSchema Is Nothing Then

            tempSchema = Schema.Lookup(newGuid)
            isTypeGuid = False

        End If
        Dim exitSchem As Boolean = False

        ' Without isMandatory, exitSchem stays False and the whole migration is skipped.
        If isMandatory Then exitSchem = (tempSchema IsNot Nothing)

        If exitSchem Then

            ' 旧

            Dim tempParamTypeDicTemp As New Dictionary(Of Integer, ParamType)
            Dim tempParamTypeDicTempFiTy As New Dictionary(Of Integer, ParamType)
            Dim tempElemsTemps As List(Of Element)
            Dim tempElemsTempsFiTy As List(Of Element)

            ' Each element's values are copied into a per-element ParamType keyed by its integer
            ' id before the schema is erased, because erasing also removes every entity that holds
            ' the data.
            If isTypeGuid Then

                Dim tempFilTemp As New ExtensibleStorageFilter(tempGuid)
                tempElemsTemps = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempFilTemp).ToElements()

                ' This collector is not limited to instances, so element types appear in both
                ' lists. When the types are re-added from the first list, AddProperty skips them
                ' in the second pass because a managed entity is already attached.
                tempElemsTempsFiTy = New FilteredElementCollector(m_Doc).WherePasses(tempFilTemp).ToElements()
                ' 赋值
                For Each tempElemTemp In tempElemsTemps
                    Dim tempTypeModel = FillParamType(tempElemTemp, tempParamTyp, False)
                    tempParamTypeDicTemp.Add(tempElemTemp.Id.IntegerValue, tempTypeModel)
                    ClearProperty(tempElemTemp)
                Next

                For Each tempElemTempfiTy In tempElemsTempsFiTy
                    Dim tempTypeModel = FillParamType(tempElemTempfiTy, tempParamTyp, False)
                    tempParamTypeDicTempFiTy.Add(tempElemTempfiTy.Id.IntegerValue, tempTypeModel)
                    ClearProperty(tempElemTempfiTy)
                Next
                ' Erasing the schema lets NewSchemaBuilder_EntityDictionary register a new one
                ' under NewGuid with the field layout that fits the current type name.
                DelectSchema(tempGuid)

            Else

                Dim tempFilTemp As New ExtensibleStorageFilter(newGuid)

                tempElemsTemps = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempFilTemp).ToElements()
                tempElemsTempsFiTy = New FilteredElementCollector(m_Doc).WherePasses(tempFilTemp).ToElements()

                '赋值

                For Each tempElemTemp In tempElemsTemps
                    Dim tempTypeModel = FillParamType(tempElemTemp, tempParamTyp, True)

                    tempParamTypeDicTemp.Add(tempElemTemp.Id.IntegerValue, tempTypeModel)
                    ClearProperty(tempElemTemp)

                Next
                For Each tempElemTempFiTy In tempElemsTempsFiTy
                    Dim tempTypeModel = FillParamType(tempElemTempFiTy, tempParamTyp, True)

                    tempParamTypeDicTempFiTy.Add(tempElemTempFiTy.Id.IntegerValue, tempTypeModel)
                    ClearProperty(tempElemTempFiTy)
                Next

                DelectSchema(newGuid)

            End If
            '赋值
            For Each tempElemTemp In tempElemsTemps
                ' Re-attaches each snapshot through AddProperty, which builds the entity under the
                ' ParamType's NewGuid from the values FillParamType copied.
                AddProperty(tempElemTemp, tempParamTypeDicTemp(tempElemTemp.Id.IntegerValue))
            Next

            For Each tempElemTempfiTy In tempElemsTempsFiTy
                AddProperty(tempElemTempfiTy, tempParamTypeDicTempFiTy(tempElemTempfiTy.Id.IntegerValue))
            Next

        End If
        Return booo
    End Function

    ''' <summary>
    ''' Removes the managed entity from every element (types and instances) carrying the tempGuid
    ''' schema, then erases the schema itself. It always returns True.
    ''' </summary>
    Public Function ClearElementAndType(ByVal tempGuid As Guid) As Boolean
        Dim tempFil As New ExtensibleStorageFilter(tempGuid)
        Dim tempElemTypes As IList(Of Element) = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempFil).ToElements()
        Dim tempElems As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempFil).ToElements()
        Dim tempParamTypeDicTemp As New Dictionary(Of Integer, ParamType)
        Dim tempParamTypeDicTempFiTy As New Dictionary(Of Integer, ParamType)

        For Each tempElemTemp In tempElemTypes
            ClearProperty(tempElemTemp)
        Next
        For Each tempElemTempfiTy In tempElems
            ClearProperty(tempElemTempfiTy)
        Next
        ' Erasing the schema runs after the per-element deletes and also removes any entity that
        ' ClearProperty did not resolve as managed.
        DelectSchema(tempGuid)
        Return True
    End Function
    ''' <summary>
    ''' Runs UpdateProperty for each configured ParamType in list order. With the default
    ''' isMandatory=False, each call returns without any change.
    ''' </summary>
    Public Sub UpdateAllProperty(Optional ByVal isMandatory As Boolean = False)
        For Each tempParamType In m_CptXmlModel.ParamTypeList

            UpdateProperty(tempParamType, isMandatory)

        Next

    End Sub


    ''' <summary>
    ''' 变更属性信息
    ''' </summary>
    ''' <param name="elemIdList"></param>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Public Function SetCoverPropertyValue(elemIdList As List(Of ElementId), ByVal dic As Dictionary(Of String, String)) As Integer
        ' Merges dic into each element's stored map and returns how many elements SetPropertyValue
        ' reported as written. Example: stored {A:1,B:2} merged with {B:9,C:3} becomes
        ' {A:1,B:9,C:3}.
        Dim booycount As Integer = 0

        ' GetElement gives Nothing for an id that is not in m_Doc, and
        ' GetPropertyValueToDictionary would then fail on that element.
        For Each elemId As ElementId In elemIdList
            Dim elem = m_Doc.GetElement(elemId)
            Dim tempDic = GetPropertyValueToDictionary(elem)
            For Each kv As KeyValuePair(Of String, String) In dic
                If tempDic.ContainsKey(kv.Key) Then

                    tempDic(kv.Key) = kv.Value

                Else

                    tempDic.Add(kv.Key, kv.Value)

                End If
            Next
            ' SetPropertyValue returns True even for an element with no extensible-storage
            ' entities, so such elements are counted although nothing is written to them.
            If SetPropertyValue(elem, tempDic) Then
                booycount += 1
            End If
        Next
        Return booycount

    End Function

    ''' <summary>
    ''' 变更属性信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Public Function SetCoverPropertyValue(elem As Element, ByVal dic As Dictionary(Of String, String)) As Boolean

        ' Same merge as the list overload: existing keys are overwritten, new keys are added and
        ' unmentioned keys are kept.
        Dim tempDic As Dictionary(Of String, String) = GetPropertyValueToDictionary(elem)

        For Each kv As KeyValuePair(Of String, String) In dic
            If tempDic.ContainsKey(kv.Key) Then
                tempDic(kv.Key) = kv.Value
            Else
                tempDic.Add(kv.Key, kv.Value)
            End If
        Next


        Return SetPropertyValue(elem, tempDic)


    End Function

    ''' <summary>
    ''' Replaces the whole stored map of the element's managed entity with dic. It returns False
    ''' only when no managed entity is recognised or the entity is invalid, and True otherwise,
    ''' including when the element has no entities or the field is not found.
    ''' </summary>
    Public Function SetPropertyValue(elem As Element, ByVal dic As Dictionary(Of String, String)) As Boolean

        ' An element without any schema GUIDs skips the write and falls through to the True
        ' return.
        If elem.GetEntitySchemaGuids().Count > 0 Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Return False
            End If
            Dim tempSchema As Schema = Schema.Lookup(tempGuid)

            Dim tempEntity As Entity = elem.GetEntity(tempSchema)
            If tempEntity Is Nothing OrElse tempEntity.Schema Is Nothing Then
                Return False
            End If
            ' The field name is chosen from the entity's GUID the same way as when reading, so
            ' reads and writes always target the same map field.
            Dim fileName = GetFileName(tempGuid)

            Dim tempField As Field = tempSchema.GetField(fileName)
            If tempField IsNot Nothing Then

                tempEntity.Set(Of IDictionary(Of String, String))(tempField, dic)

                elem.SetEntity(tempEntity)

            End If

        End If
        ' True means nothing failed, not that a value was written.
        Return True

    End Function


    ''' <summary>
    ''' Sets one key through a read-merge-write cycle. On an element without a managed entity the
    ''' merge is built but never stored.
    ''' </summary>
    Public Function SetPropertyValue(elem As Element, ByVal propertyName As String, ByVal propertyValue As String) As Boolean
        Dim booo As Boolean = False
        Dim tempDic = GetPropertyValueToDictionary(elem)
        If tempDic.ContainsKey(propertyName) Then
            tempDic(propertyName) = propertyValue
        Else
            tempDic.Add(propertyName, propertyValue)
        End If

        booo = SetPropertyValue(elem, tempDic)

        Return booo
    End Function

    ''' <summary>
    ''' Attaches a new entity with the defaults of the ParamType named typeName, but only when the
    ''' element has no managed entity yet; it returns False when the name is unknown or an entity is
    ''' already there.
    ''' </summary>
    Public Function AddProperty(elem As Element, typeName As String) As Boolean
        Dim booo As Boolean = False
        ' FirstOrDefault means the first ParamType with this name is used when names repeat.
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)
        If tempTypeModel IsNot Nothing Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempTypeModel)
                elem.SetEntity(tempEntity)
                booo = True
            End If

        End If

        Return booo
    End Function

    ''' <summary>
    ''' Same as the overload above, except that doc is passed to the entity builder; which schema is
    ''' used still depends only on the GUID.
    ''' </summary>
    Public Function AddProperty(doc As Document, elem As Element, typeName As String) As Boolean
        Dim booo As Boolean = False
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)
        If tempTypeModel IsNot Nothing Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(doc, tempTypeModel)
                elem.SetEntity(tempEntity)
                booo = True
            End If

        End If

        Return booo
    End Function
    ''' <summary>
    ''' Like AddProperty by name, but takes the ParamType directly, which is how UpdateProperty
    ''' re-attaches its snapshots.
    ''' </summary>
    Public Function AddProperty(elem As Element, ByVal tempType As ParamType) As Boolean
        Dim booo As Boolean = False
        If tempType IsNot Nothing Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempType)
                elem.SetEntity(tempEntity)
                booo = True
            End If

        End If

        Return booo
    End Function


    ''' <summary>
    ''' 再次添加属性，如果有相同的就清除
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="tempType"></param>
    ''' <returns></returns>
    Public Function AgainAddProperty(elem As Element, ByVal tempType As ParamType) As Boolean
        ' Always writes the ParamType's entity. An existing managed entity is removed first
        ' through ClearProperty, so the element ends with only the new managed entity.
        Dim booo As Boolean = False
        If tempType IsNot Nothing Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempType)
                elem.SetEntity(tempEntity)
                booo = True
            Else
                ClearProperty(Elem)
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempType)
                elem.SetEntity(tempEntity)
                booo = True
            End If

        End If

        Return booo
    End Function

    ''' <summary>
    ''' 再次添加属性，如果有相同的就清除
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="tempType"></param>
    ''' <returns></returns>
    Public Function AgainAddRelativeProperty(elem As Element, ByVal tempType As ParamType) As Boolean
        ' Same result as AgainAddProperty, but it deletes the entity whose GUID was just resolved
        ' instead of going through ClearProperty.
        Dim booo As Boolean = False
        If tempType IsNot Nothing Then
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())
            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempType)
                elem.SetEntity(tempEntity)
                booo = True
            Else
                ' tempGuid is not Empty on this branch, so the lookup is for a schema the element
                ' already carries.
                Dim tempSchema As Schema = Schema.Lookup(tempGuid)
                elem.DeleteEntity(tempSchema)
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempType)
                elem.SetEntity(tempEntity)
                booo = True
            End If

        End If

        Return booo
    End Function

    ''' <summary>
    ''' Deletes only the element's first managed entity and returns the result of DeleteEntity. It
    ''' returns False when the element has no entities or none is managed.
    ''' </summary>
    Public Function ClearProperty(elem As Element) As Boolean
        If Not elem.GetEntitySchemaGuids().Count > 0 Then
            Return False
        Else
            ' Entities under GUIDs that are neither indexed nor one of the two fixed GUIDs are
            ' left in place.
            Dim tempGuid As Guid = GetElemEntityGUID(elem.GetEntitySchemaGuids())

            Dim guidEmp = Guid.Empty
            If guidEmp.Equals(tempGuid) Then
                Return False
            Else
                Dim tempSchema As Schema = Schema.Lookup(tempGuid)

                ' DeleteEntity needs a write transaction, like every Revit write in this class.
                Return elem.DeleteEntity(tempSchema)

            End If


        End If
    End Function

    ''' <summary>
    ''' Copies the managed property map from elemType onto elem, with values in propertyValueDic
    ''' taking precedence. Nothing happens when the type has no managed entity or its GUID matches
    ''' no configured NewGuid.
    ''' </summary>
    Public Sub ElemAddEntity(elem As Element, elemType As Element, ByVal propertyValueDic As Dictionary(Of String, String))

        Dim tempGuid As Guid = GetElemEntityGUID(elemType.GetEntitySchemaGuids())
        Dim guidEmp = Guid.Empty
        If guidEmp.Equals(tempGuid) Then
            Exit Sub
        End If
        Dim tempGuidStr = tempGuid.ToString.ToLower()
        ' A type carrying one of the two fixed GUIDs finds no ParamType here, so nothing is
        ' copied.
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.NewGuid.ToLower() = tempGuidStr)
        If tempTypeModel IsNot Nothing Then

            ' No overrides: the type's values are written into the shared configuration ParamType
            ' and then serialised, so later calls that use that ParamType's defaults see these
            ' values too.
            If propertyValueDic Is Nothing OrElse propertyValueDic.Count = 0 Then

                ' A property missing from the type's map gets "" from GetPropertyValue.
                For Each tempProperty As ParamProperty In tempTypeModel.ParamPropertyList
                    tempProperty.Value = GetPropertyValue(elemType, tempProperty.Name)
                Next

                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempTypeModel)
                elem.SetEntity(tempEntity)
            Else
                ' Overrides path. Only names in ParamPropertyList are stored, so keys of
                ' propertyValueDic outside the list are dropped. Example: list {A,B}, type
                ' {A:1,B:2}, overrides {B:7,X:9} gives {A:1,B:7}.
                Dim dicTemp As New Dictionary(Of String, String)
                For Each tempProperty As ParamProperty In tempTypeModel.ParamPropertyList
                    tempProperty.Value = GetPropertyValue(elemType, tempProperty.Name)
                    ' The type's value is still written into the shared ParamType even when an
                    ' override wins for this element.
                    If propertyValueDic.ContainsKey(tempProperty.Name) Then
                        dicTemp.Add(tempProperty.Name, propertyValueDic(tempProperty.Name))
                    Else
                        dicTemp.Add(tempProperty.Name, tempProperty.Value)
                    End If

                Next
                ' Builds under the type's own GUID; the type name picks the schema and field
                ' names.
                Dim tempEntity As Entity = NewSchemaBuilder_EntityDictionary(m_Doc, tempGuid, dicTemp, tempTypeModel.Name)
                elem.SetEntity(tempEntity)

            End If


        End If

    End Sub


    ''' <summary>
    ''' Element types (not instances) carrying the entity for typeName's NewGuid; an unknown name
    ''' gives an empty list.
    ''' </summary>
    Public Function GetElementType(typeName As String) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        ' OfClass(ElementType) restricts the result to types.
        Dim tempElemTypesTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempElemFilTemp).ToElements()

        Return tempElemTypesTemp

    End Function

    ''' <summary>
    ''' Instances whose type parameter equals type.Id, found through a parameter filter on
    ''' ELEM_TYPE_PARAM.
    ''' </summary>
    Public Function GetElementByType(type As ElementType) As IList(Of Element)
        ' ELEM_TYPE_PARAM is the built-in parameter holding an instance's type id, which the id
        ' rule below compares for equality.
        Dim fv As New ParameterValueProvider(New ElementId(BuiltInParameter.ELEM_TYPE_PARAM))
        Dim fnrule As New FilterNumericEquals
        Dim fvrule As FilterRule = New FilterElementIdRule(fv, fnrule, type.Id)
        Dim tempFil As ElementFilter = New ElementParameterFilter(fvrule)
        Dim tempElemTypesTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempFil).ToElements()

        Return tempElemTypesTemp
    End Function

    ''' <summary>
    ''' Same filter as GetElementByType, returning ids instead of elements.
    ''' </summary>
    Public Function GetElementIdByType(type As ElementType) As List(Of ElementId)


        Dim fv As New ParameterValueProvider(New ElementId(BuiltInParameter.ELEM_TYPE_PARAM))
        Dim fnrule As New FilterNumericEquals
        Dim fvrule As FilterRule = New FilterElementIdRule(fv, fnrule, type.Id)
        Dim tempFil As ElementFilter = New ElementParameterFilter(fvrule)
        Dim tempElemTypesTemp As List(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(tempFil).ToElementIds.ToList()

        Return tempElemTypesTemp
    End Function
    ''' <summary>
    ''' Same as GetElementByType, but takes the type id directly.
    ''' </summary>
    Public Function GetElementByTypeId(typeId As ElementId) As IList(Of Element)
        Dim fv As New ParameterValueProvider(New ElementId(BuiltInParameter.ELEM_TYPE_PARAM))
        Dim fnrule As New FilterNumericEquals
        Dim fvrule As FilterRule = New FilterElementIdRule(fv, fnrule, typeId)
        Dim tempFil As ElementFilter = New ElementParameterFilter(fvrule)
        Dim tempElemTypesTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempFil).ToElements()

        Return tempElemTypesTemp
    End Function
    ''' <summary>
    ''' Id-returning form of GetElementByTypeId.
    ''' </summary>
    Public Function GetElementIdByTypeId(typeId As ElementId) As List(Of ElementId)
        Dim fv As New ParameterValueProvider(New ElementId(BuiltInParameter.ELEM_TYPE_PARAM))
        Dim fnrule As New FilterNumericEquals
        Dim fvrule As FilterRule = New FilterElementIdRule(fv, fnrule, typeId)
        Dim tempFil As ElementFilter = New ElementParameterFilter(fvrule)
        Dim tempElemTypesTemp As List(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(tempFil).ToElementIds.ToList()

        Return tempElemTypesTemp
    End Function

    ''' <summary>
    ''' Instances that carry the typeName entity, found by taking every carrier and removing the
    ''' element types that carry it.
    ''' </summary>
    Public Function GetElementByTypeName(typeName As String) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemTypeIdsTemp As ICollection(Of ElementId) = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempElemFilTemp).ToElementIds()

        ' When no type carries the entity, this returns an empty list even if instances do carry
        ' it.
        If tempElemTypeIdsTemp.Count = 0 Then
            Return New List(Of Element)

        End If

        ' Excluding drops the type ids, so only the remaining carriers (instances) are returned.
        Dim tempElemsTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).Excluding(tempElemTypeIdsTemp).ToElements()

        Return tempElemsTemp
    End Function

    ''' <summary>
    ''' Every element carrying the typeName entity, both types and instances.
    ''' </summary>
    Public Function GetElementListWhereByTypeName(typeName As String) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).ToElements()

        Return tempElemsTemp


    End Function
    ''' <summary>
    ''' Like the overload above, limited to elements visible in view v.
    ''' </summary>
    Public Function GetElementListWhereByTypeName(typeName As String, v As View) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        ' A collector built with a view id only sees elements visible in that view.
        Dim tempElemsTemp As IList(Of Element) = New FilteredElementCollector(m_Doc, v.Id).WherePasses(tempElemFilTemp).ToElements()

        Return tempElemsTemp


    End Function


    ''' <summary>
    ''' Id form: every element carrying the typeName entity, types included.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(typeName As String) As IList(Of ElementId)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of ElementId)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp As IList(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).ToElementIds()

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Id form limited to elements visible in view v.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(typeName As String, v As View) As IList(Of ElementId)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of ElementId)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp As IList(Of ElementId) = New FilteredElementCollector(m_Doc, v.Id).WherePasses(tempElemFilTemp).ToElementIds

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Ids of carriers of the typeName entity that are also associated with the given level.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(typeName As String, level As Level) As IList(Of ElementId)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of ElementId)
        End If

        Dim efNew As ElementQuickFilter
        efNew = New ExtensibleStorageFilter(tempGuid)

        ' ElementLevelFilter matches elements whose level id equals level.Id; IntersectWith keeps
        ' only ids found by both collectors.
        Dim lfcNew As New ElementLevelFilter(level.Id)
        Dim fecNew As New FilteredElementCollector(m_Doc)
        fecNew.WherePasses(lfcNew)
        Dim idList As IList(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(efNew).IntersectWith(fecNew).ToElementIds()

        Return idList


    End Function

    ''' <summary>
    ''' Non-type elements on any of the given levels that carry the typeName entity.
    ''' </summary>
    Public Function GetElementListWhereNotElementTypeByTypeName(typeName As String, levelList As List(Of Level)) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim listElemId As New List(Of ElementId)
        ' Ids are gathered level by level. An element on two listed levels would appear twice in
        ' listElemId, but the collector built from it returns each element once.
        For Each tempLev In levelList
            Dim lfcNew As New ElementLevelFilter(tempLev.Id)
            Dim fecNew As New FilteredElementCollector(m_Doc)

            listElemId.AddRange(fecNew.WherePasses(lfcNew).ToElementIds())
        Next


        ' The id-based collector below is built only from a non-empty set; no levels or no
        ' elements gives an empty list.
        If listElemId.Count = 0 Then Return New List(Of Element)
        ' WhereElementIsNotElementType drops types before the storage filter is applied.
        Dim tempElemsTemp As IList(Of Element) = New FilteredElementCollector(m_Doc, listElemId).WhereElementIsNotElementType.WherePasses(tempElemFilTemp).ToElements()

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Single-level form: non-type carriers of the typeName entity on one level.
    ''' </summary>
    Public Function GetElementListWhereNotElementTypeByTypeName(typeName As String, level As Level) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)


        Dim lfcNew As New ElementLevelFilter(level.Id)
        Dim fecNew As New FilteredElementCollector(m_Doc)
        fecNew.WherePasses(lfcNew)


        ' Combines the instance-only filter, the storage filter and the level collector by
        ' intersection.
        Dim tempElemsTemp As IList(Of Element) = New FilteredElementCollector(m_Doc).WhereElementIsNotElementType.WherePasses(tempElemFilTemp).IntersectWith(fecNew).ToElements()

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Projects the single-level instance query to ids.
    ''' </summary>
    Public Function GetElementIdListWhereNotElementTypeByTypeName(typeName As String, level As Level) As IList(Of ElementId)

        Return GetElementListWhereNotElementTypeByTypeName(typeName, level).Select(Function(x) x.Id).ToList

    End Function

    ''' <summary>
    ''' Ids of every carrier of the typeName entity whose stored "构件类型" equals specName.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(specName As String, typeName As String) As IList(Of ElementId)

        Dim list As IList(Of Element) = GetElementListWhereByTypeName(specName, typeName)
        Dim listId As New List(Of ElementId)
        For Each tempElem In list
            listId.Add(tempElem.Id)
        Next
        Return listId


    End Function

    ''' <summary>
    ''' Ids of carriers on one level whose stored "构件类型" equals specName.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(specName As String, typeName As String, level As Level) As IList(Of ElementId)
        Dim list As IList(Of Element) = GetElementListWhereByTypeName(specName, typeName, level)
        Dim listId As New List(Of ElementId)
        For Each tempElem In list
            listId.Add(tempElem.Id)
        Next
        Return listId
    End Function


    ''' <summary>
    ''' Same level-based collection as above, followed by a per-element read of the whole stored map
    ''' to compare "构件类型" with specName.
    ''' </summary>
    Public Function GetElementListWhereByTypeName(specName As String, typeName As String, level As Level) As IList(Of Element)
        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim lfcNew As New ElementLevelFilter(level.Id)
        Dim fecNew As New FilteredElementCollector(m_Doc)
        fecNew.WherePasses(lfcNew)
        Dim tempElemsTemp1 As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).IntersectWith(fecNew).ToElements()

        Dim tempElemsTemp As New List(Of Element)
        For Each tempElem In tempElemsTemp1

            ' An element without the key gives "", so only an empty specName would match it.
            If specName = GetPropertyValue(tempElem, "构件类型") Then
                tempElemsTemp.Add(tempElem)
            End If

        Next

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Non-type carriers on any listed level, further limited to those whose "构件类型" equals
    ''' specName.
    ''' </summary>
    Public Function GetElementListWhereNotElementTypeByTypeName(specName As String, typeName As String, levelList As List(Of Level)) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim listElemId As New List(Of ElementId)
        For Each tempLev In levelList
            Dim lfcNew As New ElementLevelFilter(tempLev.Id)
            Dim fecNew As New FilteredElementCollector(m_Doc)

            listElemId.AddRange(fecNew.WherePasses(lfcNew).ToElementIds())
        Next

        ' Guard for an empty id set, as in the levelList overload without specName.
        If listElemId.Count = 0 Then Return New List(Of Element)
        Dim Elems1 As IList(Of Element) = New FilteredElementCollector(m_Doc, listElemId).WhereElementIsNotElementType.WherePasses(tempElemFilTemp).ToElements()
        Dim tempElemsTemp As New List(Of Element)

        For Each tempElem In Elems1

            If specName = GetPropertyValue(tempElem, "构件类型") Then
                tempElemsTemp.Add(tempElem)
            End If

        Next


        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Id form of the levelList-and-specName query.
    ''' </summary>
    Public Function GetElementIdListWhereNotElementTypeByTypeName(specName As String, typeName As String, levelList As List(Of Level)) As IList(Of ElementId)

        Dim list = GetElementListWhereNotElementTypeByTypeName(specName, typeName, levelList)

        Dim listId As New List(Of ElementId)
        For Each elem In list
            listId.Add(elem.Id)
        Next
        Return listId


    End Function

    ''' <summary>
    ''' Non-type carriers on one level whose "构件类型" equals specName.
    ''' </summary>
    Public Function GetElementListWhereNotElementTypeByTypeName(specName As String, typeName As String, level As Level) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)


        Dim lfcNew As New ElementLevelFilter(level.Id)
        Dim fecNew As New FilteredElementCollector(m_Doc)
        fecNew.WherePasses(lfcNew)
        Dim tempElemsTemp1 As IList(Of Element) = New FilteredElementCollector(m_Doc).WhereElementIsNotElementType.WherePasses(tempElemFilTemp).IntersectWith(fecNew).ToElements()
        Dim tempElemsTemp As New List(Of Element)

        For Each tempElem In tempElemsTemp1

            If specName = GetPropertyValue(tempElem, "构件类型") Then
                tempElemsTemp.Add(tempElem)
            End If

        Next

        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Id form of the single-level specName query.
    ''' </summary>
    Public Function GetElementIdListWhereNotElementTypeByTypeName(specName As String, typeName As String, level As Level) As IList(Of ElementId)

        Dim list = GetElementListWhereNotElementTypeByTypeName(specName, typeName, level)
        Dim listId As New List(Of ElementId)
        For Each elem In list
            listId.Add(elem.Id)
        Next
        Return listId


    End Function

    ''' <summary>
    ''' Returns which of systemIds occur as the "系统标识码" value on carriers of typeName whose "构件类型"
    ''' equals specName, each listed once in first-seen order. Example: requested {S1,S2,S3} and
    ''' matching elements holding S1, S1 and S3 give {S1,S3}.
    ''' </summary>
    Public Function ExistSystIdWhereByTypeName(specName As String, typeName As String, systemIds As List(Of String)) As IList(Of String)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of String)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp1 As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).ToElements()

        Dim tempElemsTemp As New List(Of String)
        Dim tempSystemId As String = String.Empty
        For Each tempElem In tempElemsTemp1
            ' Each element's map is read twice, once for the system id and once for the type
            ' value.
            tempSystemId = GetPropertyValue(tempElem, "系统标识码")
            If specName = GetPropertyValue(tempElem, "构件类型") AndAlso systemIds.Contains(tempSystemId) Then
                ' Contains keeps the result free of duplicates; this costs a linear scan per
                ' match.
                If Not tempElemsTemp.Contains(tempSystemId) Then
                    tempElemsTemp.Add(tempSystemId)
                End If
            End If

        Next
        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Carriers of typeName (types and instances) whose "构件类型" equals specName, in collector order.
    ''' </summary>
    Public Function GetElementListWhereByTypeName(specName As String, typeName As String) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp1 As IList(Of Element) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).ToElements()

        Dim tempElemsTemp As New List(Of Element)
        For Each tempElem In tempElemsTemp1

            If specName = GetPropertyValue(tempElem, "构件类型") Then
                tempElemsTemp.Add(tempElem)
            End If

        Next
        Return tempElemsTemp


    End Function

    ''' <summary>
    ''' Like the overload above, limited to elements visible in view v.
    ''' </summary>
    Public Function GetElementListWhereByTypeName(specName As String, typeName As String, v As View) As IList(Of Element)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of Element)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemsTemp1 As IList(Of Element) = New FilteredElementCollector(m_Doc, v.Id).WherePasses(tempElemFilTemp).ToElements()

        Dim tempElemsTemp As New List(Of Element)
        For Each tempElem In tempElemsTemp1

            If specName = GetPropertyValue(tempElem, "构件类型") Then
                tempElemsTemp.Add(tempElem)
            End If

        Next
        Return tempElemsTemp


    End Function


    ''' <summary>
    ''' Id form of the view-limited specName query.
    ''' </summary>
    Public Function GetElementIdListWhereByTypeName(specName As String, typeName As String, v As View) As IList(Of ElementId)

        Dim list = GetElementListWhereByTypeName(specName, typeName, v)
        Dim listId As New List(Of ElementId)
        For Each elem In list
            listId.Add(elem.Id)
        Next
        Return listId

    End Function
    ''' <summary>
    ''' Id form of GetElementByTypeName: carriers minus the types that carry the entity, and empty
    ''' when no type carries it.
    ''' </summary>
    Public Function GetElementIdCollByTypeName(typeName As String) As ICollection(Of ElementId)


        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of ElementId)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemTypeIdsTemp As ICollection(Of ElementId) = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempElemFilTemp).ToElementIds()

        ' With no carrying type, no instance ids are returned at all.
        If tempElemTypeIdsTemp.Count = 0 Then
            Return New List(Of ElementId)

        End If

        Dim tempElemsTemp As ICollection(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).Excluding(tempElemTypeIdsTemp).ToElementIds()

        Return tempElemsTemp


    End Function
    ''' <summary>
    ''' Same query as GetElementIdCollByTypeName, returned as an IList.
    ''' </summary>
    Public Function GetElementIdListByTypeName(typeName As String) As IList(Of ElementId)

        Dim tempGuid As Guid = Guid.Empty
        Dim tempTypeModel As ParamType = m_CptXmlModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)

        If tempTypeModel IsNot Nothing Then
            Guid.TryParse(tempTypeModel.NewGuid, tempGuid)

        Else
            Return New List(Of ElementId)
        End If

        Dim tempElemFilTemp As ElementQuickFilter
        tempElemFilTemp = New ExtensibleStorageFilter(tempGuid)

        Dim tempElemTypeIdsTemp As ICollection(Of ElementId) = New FilteredElementCollector(m_Doc).OfClass(GetType(ElementType)).WherePasses(tempElemFilTemp).ToElementIds()

        If tempElemTypeIdsTemp.Count = 0 Then
            Return New List(Of ElementId)

        End If

        Dim tempElemsTemp As List(Of ElementId) = New FilteredElementCollector(m_Doc).WherePasses(tempElemFilTemp).Excluding(tempElemTypeIdsTemp).ToElementIds()

        Return tempElemsTemp
    End Function
    ''' <summary>
    ''' Reads every parameter of elem into a name-to-text map. String parameters use AsString, all
    ''' others AsValueString, and a non-blank falgStr is appended to each name, so "Width" with "_t"
    ''' becomes "Width_t".
    ''' </summary>
    Public Function GetParameterGroupByAsVauleString_KeyFalg(ByVal elem As Element, falgStr As String) As Dictionary(Of String, String)
        Dim dicTemp As New Dictionary(Of String, String)
        Dim pIter As ParameterSetIterator = elem.Parameters.ForwardIterator()

        While pIter.MoveNext()
            Try
                ' A failure on any one parameter, including a null cast here, is swallowed and
                ' that parameter is skipped.
                Dim tempPar As Autodesk.Revit.DB.Parameter = TryCast(pIter.Current, Autodesk.Revit.DB.Parameter)


                Dim paramName As String = tempPar.Definition.Name
                Dim paramValue As String = ""
                ' The GoTo skips the AsValueString fallback, so only String parameters keep their
                ' raw text.
                Select Case tempPar.StorageType
                    Case StorageType.String
                        paramValue = tempPar.AsString()
                        GoTo label001
                End Select
                paramValue = tempPar.AsValueString()
label001:
                ' The suffix is added before the duplicate check, so repeated names are merged by
                ' their suffixed form.
                If Not String.IsNullOrWhiteSpace(falgStr) Then
                    paramName = String.Format("{0}{1}", paramName, falgStr)
                End If

                ' For repeated names the last non-empty value wins; an empty value never
                ' overwrites an earlier one.
                If dicTemp.ContainsKey(paramName) Then
                    If Not String.IsNullOrEmpty(paramValue) Then
                        dicTemp(paramName) = paramValue
                    End If
                Else
                    dicTemp.Add(paramName, paramValue)
                End If

            Catch ex As Exception

            End Try

        End While
        Return dicTemp
    End Function
    ''' <summary>
    ''' Reads elem's ParametersMap into a name-to-text map, with special handling for three names.
    ''' It reads every parameter regardless of pgroupType.
    ''' </summary>
    Public Function GetParameterGroup(ByVal elem As Element, pgroupType As BuiltInParameterGroup) As Dictionary(Of String, String)
        Dim dicTemp As New Dictionary(Of String, String)
        Dim pIter As ParameterMapIterator = elem.ParametersMap.ForwardIterator()

        While pIter.MoveNext()
            Try
                Dim tempPar As Autodesk.Revit.DB.Parameter = TryCast(pIter.Current, Autodesk.Revit.DB.Parameter)


                Dim paramName As String = tempPar.Definition.Name
                Dim paramValue As String = ""

                ' "底标高" uses the display string, while the next two names take the raw double
                ' scaled by 304.8, so 10.0 becomes "3048".
                If paramName = "底标高" Then
                    paramValue = tempPar.AsValueString()
                ElseIf paramName = "顶标高" OrElse paramName = "底偏移" Then
                    ' The product is converted to text when assigned to the String variable.
                    paramValue = tempPar.AsDouble() * 304.8
                Else
                    Select Case tempPar.StorageType
                        Case StorageType.String
                            paramValue = tempPar.AsString()
                            GoTo label001
                    End Select
                    paramValue = tempPar.AsValueString()
label001:
                End If

                If dicTemp.ContainsKey(paramName) Then
                    If Not String.IsNullOrEmpty(paramValue) Then
                        dicTemp(paramName) = paramValue
                    End If
                Else
                    dicTemp.Add(paramName, paramValue)
                End If

            Catch ex As Exception

            End Try

        End While
        Return dicTemp
    End Function

    ''' <summary>
    ''' Reads only parameters that have a value and whose name and parameter group both match an
    ''' entry in pgroupTypeList, converting each value to text by storage type.
    ''' </summary>
    Public Function GetParameterGroup(ByVal elem As Element, pgroupTypeList As List(Of ParameterGroupModel)) As Dictionary(Of String, String)
        Dim dicTemp As New Dictionary(Of String, String)
        Dim pIter As ParameterSetIterator = elem.Parameters.ForwardIterator()

        While pIter.MoveNext()
            Try
                Dim tempPar As Autodesk.Revit.DB.Parameter = TryCast(pIter.Current, Autodesk.Revit.DB.Parameter)
                ' HasValue filters out unset parameters before any conversion.
                If Not tempPar.HasValue Then
                    Continue While
                End If
                Dim paramName As String = tempPar.Definition.Name

                ' Name and group must match together, so a parameter with a listed name but a
                ' different group is skipped.
                Dim chaxun As Boolean = pgroupTypeList.Any(Function(x) x.ParameterName = paramName AndAlso x.ParameterGroup = tempPar.Definition.ParameterGroup)

                If Not chaxun Then
                    Continue While
                End If

                Dim paramValue As String = ""

                If paramName = "底标高" Then
                    paramValue = tempPar.AsValueString()
                Else
                    Select Case tempPar.StorageType
                        Case StorageType.Double
                            ' Doubles are scaled by 304.8 only when
                            ' RevitVersionClass.IsParameterType returns True; otherwise the raw
                            ' double is stored as text.
                            If RevitVersionClass.IsParameterType(tempPar) Then
                                paramValue = tempPar.AsDouble() * 304.8
                            Else
                                paramValue = tempPar.AsDouble()
                            End If

                        Case StorageType.Integer
                            paramValue = tempPar.AsInteger.ToString()

                        Case StorageType.ElementId
                            paramValue = tempPar.AsValueString()

                        Case Else
                            paramValue = tempPar.AsString()
                    End Select

                End If
                ' Add throws on a repeated name and the exception is swallowed, so the first
                ' matching parameter of a name is kept.
                dicTemp.Add(paramName, paramValue)
            Catch ex As Exception

            End Try

        End While

        Return dicTemp
    End Function

    ''' <summary>
    ''' Erases the schema and every entity stored under it, through the RevitLib helper; an
    ''' unregistered GUID does nothing.
    ''' </summary>
    Private Sub DelectSchema(ByVal tempGuid As Guid)

        Dim tempSchema As Schema = Schema.Lookup(tempGuid)

        If tempSchema IsNot Nothing Then
            RevitLib.RevitVersionClass.EraseSchemaAndAllEntities(m_Doc, tempSchema)
        End If

    End Sub

    ''' <summary>
    ''' True only when every field name of the schema matches a property name of parType. A schema
    ''' with no fields gives False because booo starts False.
    ''' </summary>
    Private Function IsSchemaEqually(ByVal schem As Schema, parType As ParamType) As Boolean
        Dim booo As Boolean = False
        For Each tempField As Field In schem.ListFields
            booo = parType.ParamPropertyList.Any(Function(x) x.Name.Equals(tempField.FieldName))
            If booo = False Then Exit For

        Next
        Return booo
    End Function

    ''' <summary>
    ''' Returns a copy of parType whose property values come from elem's entity under GUID or
    ''' NewGuid, falling back to the configured defaults. When that schema is not registered,
    ''' parType itself is returned rather than a copy.
    ''' </summary>
    Private Function FillParamType(elem As Element, parType As ParamType, ByVal isNewGuid As Boolean) As ParamType

        Dim resTemp As New ParamType
        resTemp.GUID = parType.GUID
        resTemp.Name = parType.Name
        resTemp.Id = parType.Id
        resTemp.NewGuid = parType.NewGuid
        Dim tempGuid As Guid = Guid.Empty

        ' isNewGuid picks which GUID the stored data is read from, matching the schema
        ' UpdateProperty found.
        If isNewGuid Then
            Guid.TryParse(parType.NewGuid, tempGuid)
        Else
            Guid.TryParse(parType.GUID, tempGuid)
        End If

        Dim tempSchema As Schema = Schema.Lookup(tempGuid)



        ' The entity may be invalid when elem stores nothing under this schema; the
        ' RecognizedField checks below rely on that.
        If tempSchema IsNot Nothing Then
            Dim tempEntity As Entity = elem.GetEntity(tempSchema)
            resTemp.ParamPropertyList = New List(Of ParamProperty)
            Dim tempValue As ParamProperty = Nothing

            ' An old GUID is not in the NewGuid index, so this gives DICFIELDNAM for it.
            Dim fileName = GetFileName(tempGuid)
            Dim tempField1 As Field = tempSchema.GetField(fileName)
            If tempField1 IsNot Nothing Then
                Dim tempDic As Dictionary(Of String, String)
                If tempEntity.RecognizedField(tempField1) Then
                    tempDic = tempEntity.Get(Of IDictionary(Of String, String))(tempField1)
                Else
                    tempDic = New Dictionary(Of String, String)
                End If


                ' Map layout: a stored value wins unless it is null or empty, in which case the
                ' configured default is used. Example: stored {A:""} with default A="x" gives "x".
                For Each [property] As ParamProperty In parType.ParamPropertyList

                    tempValue = New ParamProperty
                    tempValue.Name = [property].Name
                    tempValue.OldName = [property].OldName
                    tempValue.IsExport = [property].IsExport
                    tempValue.IsEdit = [property].IsEdit
                    tempValue.IsTZ = [property].IsTZ
                    tempValue.ListStr = [property].ListStr
                    tempValue.NumTag = [property].NumTag
                    ' Keys stored on the element but not in the configuration are not carried
                    ' over.
                    If tempDic.ContainsKey(tempValue.Name) Then
                        tempValue.Value = tempDic(tempValue.Name)
                    End If
                    ' This also catches a property that the element's map does not have at all.
                    If String.IsNullOrEmpty(tempValue.Value) Then
                        tempValue.Value = [property].Value
                    End If


                    resTemp.ParamPropertyList.Add(tempValue)
                Next
            Else
                ' Fallback for a schema without the expected map field: each property is read from
                ' a String field of the same name.
                For Each [property] As ParamProperty In parType.ParamPropertyList

                    tempValue = New ParamProperty
                    tempValue.Name = [property].Name
                    tempValue.OldName = [property].OldName
                    tempValue.IsExport = [property].IsExport
                    tempValue.IsEdit = [property].IsEdit
                    tempValue.IsTZ = [property].IsTZ
                    tempValue.ListStr = [property].ListStr
                    tempValue.NumTag = [property].NumTag
                    ' A property with no matching field, or an unrecognised one, keeps Value unset
                    ' instead of taking the default.
                    tempField1 = tempSchema.GetField([property].Name)

                    If tempField1 IsNot Nothing Then

                        If tempEntity.RecognizedField(tempField1) Then
                            tempValue.Value = tempEntity.Get(Of String)(tempField1)
                            If String.IsNullOrEmpty(tempValue.Value) Then
                                tempValue.Value = [property].Value
                            End If
                        End If

                    End If
                    resTemp.ParamPropertyList.Add(tempValue)
                Next
            End If


            tempSchema = Nothing
        Else
            ' Without a schema, the caller gets the shared configuration object itself, so later
            ' changes to it also change the configuration.
            resTemp = parType
        End If
        Return resTemp

    End Function

    ''' <summary>
    ''' Returns the first GUID in the element's list that is a configured NewGuid or one of the two
    ''' fixed GUIDs, or Guid.Empty. The order of guids therefore decides which entity counts when
    ''' several match.
    ''' </summary>
    Private Function GetElemEntityGUID(ByVal guids As List(Of Guid)) As Guid
        Dim tempGuid As Guid = Guid.Empty
        ' The NewGuid index is checked first for each GUID, before the fixed values.
        For Each guidTemp As Guid In guids

            If mNewParamTypeDictionary.ContainsKey(guidTemp.ToString.ToLower) Then
                tempGuid = guidTemp
                Exit For
            ElseIf guidTemp.ToString.ToLower.Contains(("7d49f8bf-d8a8-4c2e-9aa4-f51ce0e8a435").ToLower()) Then '通用信息
                tempGuid = guidTemp
                Exit For
            ElseIf guidTemp.ToString.ToLower.Contains(("e802dbb4-7b47-4146-951f-067ec71fe814").ToLower()) Then '图元普通信息
                tempGuid = guidTemp
                Exit For
            End If
        Next

        Return tempGuid
    End Function

    ''' <summary>
    ''' Keys are lowercased, so later lookups must use GUID.ToString.ToLower, as the rest of the
    ''' class does; a repeated key keeps the first ParamType.
    ''' </summary>
    Private Sub AddParamTypeDictionary(ByVal guid As String, ByVal parType As ParamType)
        If Not mParamTypeDictionary.ContainsKey(guid.ToLower) Then
            mParamTypeDictionary.Add(guid.ToLower, parType)
        End If
    End Sub
    ''' <summary>
    ''' Same rule for the NewGuid index, which GetElemEntityGUID and GetFileName read.
    ''' </summary>
    Private Sub AddParamTypeNewGuidDictionary(ByVal guid As String, ByVal parType As ParamType)
        If Not mNewParamTypeDictionary.ContainsKey(guid.ToLower) Then
            mNewParamTypeDictionary.Add(guid.ToLower, parType)
        End If
    End Sub
End Class
