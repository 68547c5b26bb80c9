' Matches a Revit element to a component type in an XML-configured type model by comparing the
' element's "Name" property with each type's Name, then builds a dictionary of that type's
' configured property values. Project-type branches then adjust the values, and the code can
' optionally capture identity-data parameters from the element and its family type. The older
' entry point merges everything into one dictionary. The New entry point returns the type id, the
' configured values, and a separate dictionary of extra parameters. The caller sets IsCaptureRevit
' and CaptureRevitMode before calling, and the last element handled stays in CurrElem.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZExtendProperty.PropertyOperate_Dictionary
Imports AZExtendProperty
Imports PeltaTia
Imports RaldaZa.Az3D.Base

Partial Public Class BaseProperty
    Private mDoc As Autodesk.Revit.DB.Document
    Private _millimeterFactor As Double = 304.8
    Private m_ToFixed As Integer = 3

    '所有的标高
    Private mAllLevelSortDic As SortedDictionary(Of Double, IList(Of Level))
    '所有的族类型楼层标高
    Private mLevelList As List(Of Level)
    '表格标高
    Private mLevelDBModelList As List(Of LevelDBModel)

    Private mPropertyValueDictionary As Dictionary(Of String, String)

    ''' <summary>
    ''' Every type lookup searches this model's ParamTypeList by Name. The constructor fills it from
    ''' the configuration and LoadPropertyXml can replace it. While it is Nothing, the lookups
    ''' return -1 or empty dictionaries.
    ''' </summary>
    Private mXmlCptyTypeModel As RaldaZa.Az3D.Base.CptTypeModel
    '属性操作类
    Private mPropertyOperate As AZExtendProperty.PropertyOperate_Dictionary

    ''' <summary>
    ''' Both public entry points overwrite this with their argument, so it always holds the most
    ''' recently processed element.
    ''' </summary>
    Private CurrElem As Autodesk.Revit.DB.Element
    Private mAzConfigOperat As AzXmlConfig3D = Nothing
    Private mProjectDocment3D As AzData.ProjectDocument3D

    ''' <summary>
    ''' Display names of the two parameter groups. The dalletix branches compare the Name value
    ''' in the result against them.
    ''' </summary>
    Private arrGetPGDataTypeName() As String = New String() _
        {ParameterGroupZH.DicParameterGroup(BuiltInParameterGroup.PG_IDENTITY_DATA),
         ParameterGroupZH.DicParameterGroup(BuiltInParameterGroup.PG_ELECTRICAL_CIRCUITING)
        }

    ''' <summary>
    ''' Public switch read on every call. The New entry point honours it only for project types
    ''' other than dalletix and galvitor, while the older entry point honours it for all project
    ''' types.
    ''' </summary>
    Public IsCaptureRevit As Boolean = False
    ''' <summary>
    ''' Decides how element and type identity-data values are merged. With this default, element
    ''' values win and the type only adds keys the element lacks.
    ''' </summary>
    Public CaptureRevitMode As CaptureRevitMode = CaptureRevitMode.先元素属性后类型

    ''' <summary>
    ''' The configuration must be assigned before the type model is read from it and before the
    ''' property reader is built from it. The level table is filled last, from the same document.
    ''' </summary>
    Public Sub New(doc As Document, azConfig As AzXmlConfig3D, projeDoc As RaldaZa.Az3D.Base.AzData.ProjectDocument3D)
        mDoc = doc
        mProjectDocment3D = projeDoc
        mAzConfigOperat = azConfig
        mXmlCptyTypeModel = mAzConfigOperat.CptTypeModel
        '属性操作类
        mPropertyOperate = New AZExtendProperty.PropertyOperate_Dictionary(mAzConfigOperat, doc)
        '获取所有的标高及标高id，并根据标高排序
        InitAllLevelSortDic(doc)

    End Sub

    ''' <summary>
    ''' Replaces the model taken from the configuration, so all later lookups use the file's types
    ''' instead.
    ''' </summary>
    Public Sub LoadPropertyXml(path As String)
        mXmlCptyTypeModel = XmlHelp.LoadFromXml(Of CptTypeModel)(path)
    End Sub
    ''' <summary>
    ''' Takes an Object, so the Name comparison below is late-bound. The method returns the Id of
    ''' the first type whose Name matches, or -1 when there is no model or no match.
    ''' </summary>
    Public Function GetCptTypeId(cptTypeName As Object) As Integer

        If mXmlCptyTypeModel Is Nothing Then Return -1
        '标记构件类型
        Dim parType As RaldaZa.Az3D.Base.ParamType = mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(m) m.Name = cptTypeName)
        If parType Is Nothing Then Return -1
        Return parType.Id
    End Function
    ''' <summary>
    ''' Result is (type Id, configured values, extra captured parameters). For example, an element
    ''' whose Name matches no configured type yields (-1, empty, empty) without any property
    ''' building.
    ''' </summary>
    Public Function GetPropertyValueAndRevitParameterGroupDictionaryNew(elem As Autodesk.Revit.DB.Element) As Tuple(Of Integer, Dictionary(Of String, String), Dictionary(Of String, String))
        CurrElem = elem

        Dim dic As New Dictionary(Of String, String)
        Dim revitDic As New Dictionary(Of String, String)

        '获取构件名字 可用于构件识别
        Dim naemValue As String = mPropertyOperate.GetPropertyValue(elem, "Name")

        ' The element's Name is read before this check, so that read still happens when no model
        ' is loaded.
        If mXmlCptyTypeModel Is Nothing Then Return Tuple.Create(-1, dic, revitDic)
        '标记构件类型
        Dim parType As RaldaZa.Az3D.Base.ParamType = mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(m) m.Name = naemValue)
        If parType Is Nothing Then Return Tuple.Create(-1, dic, revitDic)


        ' The empty dictionary created above is discarded here. From this point on, the values
        ' come from the matched type's property definitions.
        dic = AddPropertyValueDictionaryNewFun(elem, parType, mAzConfigOperat.ProjectType, False)

        Dim dicFormat = FormatValDic(naemValue, dic)

        ' The project step may add to or overwrite entries in the formatted dictionary. It also
        ' supplies the second dictionary, which holds keys the configured values do not already
        ' have.
        Dim res = ProjectProcessorNew(elem, dicFormat)


        Return Tuple.Create(parType.Id, res.Item1, res.Item2)

    End Function

    '捕获revit参数
    Private Function CaptureRevitElemNew(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Tuple(Of Dictionary(Of String, String), Dictionary(Of String, String))
        ' Keys come from the identity-data parameter group. Merged entries go only into dicRevit
        ' and only when dic lacks the key, so dic comes back unchanged and configured values are
        ' never overwritten by captured ones.
        Dim newKey = ParameterGroupZH.DicParameterGroup(BuiltInParameterGroup.PG_IDENTITY_DATA)
        Dim dicRevit As New Dictionary(Of String, String)
        Select Case CaptureRevitMode
            Case CaptureRevitMode.只取元素

                ' Reads the element's own parameters and ignores its family type.
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next
            Case CaptureRevitMode.只取类型

                ' Reads only the family type, fetched through the element's type id.
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next
            ' Starts from the element's values. A type value replaces an element value only when
            ' that value is blank or whitespace, and type-only keys are appended. For example,
            ' element Mark="" and type Mark="A1" give Mark="A1".
            Case CaptureRevitMode.先元素值为空后取类型值
                Dim elemDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If elemDic.ContainsKey(p.Key) Then
                        If String.IsNullOrWhiteSpace(elemDic(p.Key)) Then elemDic(p.Key) = p.Value
                    Else
                        elemDic.Add(p.Key, p.Value)
                    End If
                Next

                For Each p In elemDic
                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next
            ' Mirror of the previous branch: type values are kept, blank ones are filled from the
            ' element, and element-only keys are appended.
            Case CaptureRevitMode.先类型值为空后取元素值
                Dim elemTypeDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If elemTypeDic.ContainsKey(p.Key) Then
                        If String.IsNullOrWhiteSpace(elemTypeDic(p.Key)) Then elemTypeDic(p.Key) = p.Value
                    Else
                        elemTypeDic.Add(p.Key, p.Value)
                    End If
                Next

                For Each p In elemTypeDic
                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next
            ' No blank filling here. An element key is kept even when its value is empty, and the
            ' type contributes only keys the element does not have.
            Case CaptureRevitMode.先元素属性后类型
                Dim elemDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If Not elemDic.ContainsKey(p.Key) Then elemDic.Add(p.Key, p.Value)
                Next

                For Each p In elemDic

                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next

            ' Type keys win even when empty. The element contributes only keys missing from the
            ' type.
            Case CaptureRevitMode.先类型属性后元素
                Dim elemTypeDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If Not elemTypeDic.ContainsKey(p.Key) Then elemTypeDic.Add(p.Key, p.Value)
                Next

                For Each p In elemTypeDic
                    If Not dic.ContainsKey(p.Key) Then dicRevit.Add(p.Key, p.Value)
                Next
        End Select
        Return Tuple.Create(dic, dicRevit)
    End Function
    ''' <summary>
    ''' Returns only the dictionary. The type id is not exposed here, so an unmatched element and a
    ''' matched element with no properties both give an empty dictionary.
    ''' </summary>
    Public Function GetPropertyValueAndRevitParameterGroupDictionary(elem As Autodesk.Revit.DB.Element) As Dictionary(Of String, String)
        '当前元素
        CurrElem = elem
        Dim dic As New Dictionary(Of String, String)

        '获取构件名字 可用于构件识别
        Dim naemValue As String = mPropertyOperate.GetPropertyValue(elem, "Name")

        If mXmlCptyTypeModel Is Nothing Then Return dic
        '标记构件类型
        Dim parType As RaldaZa.Az3D.Base.ParamType = mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(m) m.Name = naemValue)
        If parType Is Nothing Then Return dic


        dic = AddPropertyValueDictionaryNewFun(elem, parType, mAzConfigOperat.ProjectType, False)

        Dim dicFormat = FormatValDic(naemValue, dic)
        '项目处理
        Dim dicProjectprocess = ProjectProcessor(elem, dicFormat)

        ' Here capture runs for every project type, after ProjectProcessor. The New entry
        ' point captures only for project types other than dalletix and galvitor.
        If IsCaptureRevit = True Then
            dicProjectprocess = CaptureRevitElem(elem, dicProjectprocess)

        End If

        Return dicProjectprocess

    End Function

    ''' <summary>
    ''' Unlike CaptureRevitElemNew, this adds captured entries directly into the dictionary it was
    ''' given, so the caller's dictionary is changed and returned. Keys already present keep their
    ''' values.
    ''' </summary>
    Private Function CaptureRevitElem(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim newKey = ParameterGroupZH.DicParameterGroup(BuiltInParameterGroup.PG_IDENTITY_DATA)

        Select Case CaptureRevitMode
            Case CaptureRevitMode.只取元素

                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next
            Case CaptureRevitMode.只取类型

                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next
            Case CaptureRevitMode.先元素值为空后取类型值
                Dim elemDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If elemDic.ContainsKey(p.Key) Then
                        If String.IsNullOrWhiteSpace(elemDic(p.Key)) Then elemDic(p.Key) = p.Value
                    Else
                        elemDic.Add(p.Key, p.Value)
                    End If
                Next

                For Each p In elemDic
                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next
            Case CaptureRevitMode.先类型值为空后取元素值
                Dim elemTypeDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If elemTypeDic.ContainsKey(p.Key) Then
                        If String.IsNullOrWhiteSpace(elemTypeDic(p.Key)) Then elemTypeDic(p.Key) = p.Value
                    Else
                        elemTypeDic.Add(p.Key, p.Value)
                    End If
                Next

                For Each p In elemTypeDic
                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next
            Case CaptureRevitMode.先元素属性后类型
                Dim elemDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                    If Not elemDic.ContainsKey(p.Key) Then elemDic.Add(p.Key, p.Value)
                Next

                For Each p In elemDic

                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next

            Case CaptureRevitMode.先类型属性后元素
                Dim elemTypeDic = mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem.Document.GetElement(elem.GetTypeId), newKey)
                For Each p In mPropertyOperate.GetParameterGroupByAsVauleString_KeyFalg(elem, newKey)
                    If Not elemTypeDic.ContainsKey(p.Key) Then elemTypeDic.Add(p.Key, p.Value)
                Next

                For Each p In elemTypeDic
                    If Not dic.ContainsKey(p.Key) Then dic.Add(p.Key, p.Value)
                Next
        End Select

        Return dic
    End Function
    ''' <summary>
    ''' Builds the pair returned by the New entry point. Only the Case Else branch honours
    ''' IsCaptureRevit, so dalletix and galvitor projects never capture identity-data parameters
    ''' here. A dalletix project always returns an empty second dictionary.
    ''' </summary>
    Private Function ProjectProcessorNew(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Tuple(Of Dictionary(Of String, String), Dictionary(Of String, String))
        Dim dicRevit As New Dictionary(Of String, String)
        Select Case mAzConfigOperat.ProjectType
            Case ProjectType.dalletix
                Dim tp As String = ""
                ' When dic has no "Name" key, tp becomes Nothing, which matches neither group
                ' name, so no family values are read.
                dic.TryGetValue("Name", tp)
                '族类型信息、电路 ，参数组设置为 标识数据、 设置为电路分类，需要捕获族类型及族实例同时存在值的
                If arrGetPGDataTypeName.Contains(tp) Then
                    ' Type values are applied before instance values, so the instance pass runs
                    ' last and sees what the type pass produced.
                    dic = RevitFamilyGetValue_YJ(elem.Document.GetElement(elem.GetTypeId), dic)
                    dic = RevitFamilyGetValue_YJ(elem, dic)
                End If

            Case ProjectType.galvitor
                '族类型的属性值
                For Each p In mPropertyOperate.GetParameterGroup(elem.Document.GetElement(elem.GetTypeId), BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES)
                    If dic.ContainsKey(p.Key) Then
                        dic(p.Key) = p.Value
                    Else
                        If dicRevit.ContainsKey(p.Key) Then
                            dicRevit(p.Key) = p.Value
                        Else
                            dicRevit.Add(p.Key, p.Value)
                        End If
                    End If


                Next
                '族实例的属性值
                For Each p In mPropertyOperate.GetParameterGroup(elem, BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES)
                    If dic.ContainsKey(p.Key) Then
                        dic(p.Key) = p.Value
                    Else
                        If dicRevit.ContainsKey(p.Key) Then
                            dicRevit(p.Key) = p.Value
                        Else
                            dicRevit.Add(p.Key, p.Value)
                        End If
                    End If


                Next

            Case Else
                If IsCaptureRevit = True Then '捕获相关参数
                    Dim re = CaptureRevitElemNew(elem, dic)
                    dic = re.Item1
                    dicRevit = re.Item2
                End If

        End Select

        Return Tuple.Create(dic, dicRevit)
    End Function
    '项目化处理
    Private Function ProjectProcessor(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Dictionary(Of String, String)

        ' Only dalletix and galvitor alter the dictionary. Every other project type passes it
        ' through untouched, and the caller adds the capture step afterwards.
        Select Case mAzConfigOperat.ProjectType
            'dalletix
            Case ProjectType.dalletix
                Dim tp As String = ""
                dic.TryGetValue("Name", tp)
                '族类型信息、电路 ，参数组设置为 标识数据、 设置为电路分类，需要捕获族类型及族实例同时存在值的
                If arrGetPGDataTypeName.Contains(tp) Then
                    dic = RevitFamilyGetValue_YJ(elem.Document.GetElement(elem.GetTypeId), dic)
                    dic = RevitFamilyGetValue_YJ(elem, dic)
                End If

            Case ProjectType.galvitor
                ' Same type-then-instance order as the dalletix branch, with the instance pass
                ' applied last.
                dic = RevitFamilyGetValue_SXJT(elem.Document.GetElement(elem.GetTypeId), dic)
                dic = RevitFamilyGetValue_SXJT(elem, dic)

        End Select
        Return dic
    End Function

    ''' <summary>
    ''' Fills the Value of each property definition in parType that names a parameter, writing into
    ''' those objects directly instead of returning a result. A property with a blank GetElementMode
    ''' takes only the type's value. Any other mode takes the instance value first and falls back to
    ''' the type value when the instance value is empty.
    ''' </summary>
    Private Sub RevitFamilyGetParameterValue(elem As Autodesk.Revit.DB.Element, parType As RaldaZa.Az3D.Base.ParamType)
        Dim pg As BuiltInParameterGroup
        Dim lstGroup As New List(Of ParameterGroupModel)
        Dim groupModel As ParameterGroupModel
        Dim dicValue As Dictionary(Of String, String)

        ' Collects distinct (group, parameter name) pairs so each parameter is requested once.
        ' Definitions whose group text does not parse to a BuiltInParameterGroup are left out of
        ' the request.
        For Each pp In parType.ParamPropertyList.Where(Function(m) Not String.IsNullOrEmpty(m.ParameterName))
            Dim groupName As String = DicExtension.GetValueByStr(Of String, BuiltInParameterGroup)(ParameterGroupZH.DicParameterGroup, pp.ParameterGroup)
            If [Enum].TryParse(Of BuiltInParameterGroup)(groupName, pg) Then
                groupModel = lstGroup.FirstOrDefault(Function(m) m.ParameterGroup = pg AndAlso m.ParameterName = pp.ParameterName)
                If groupModel Is Nothing Then lstGroup.Add(New ParameterGroupModel With {.ParameterGroup = pg, .ParameterName = pp.ParameterName})
            End If
        Next
        ' When nothing parses, no Value is touched and existing values stay as they were.
        If lstGroup.Count = 0 Then Return

        '族实例的参数值
        dicValue = mPropertyOperate.GetParameterGroup(elem, lstGroup)
        For Each pp In parType.ParamPropertyList.Where(Function(m) Not String.IsNullOrEmpty(m.ParameterName))
            ' In Visual Basic, a Nothing string compares equal to "", so definitions with no mode
            ' are treated as type-only and are skipped in this instance pass.
            If pp.GetElementMode = "" Then
            Else
                pp.Value = DicExtension.GetValueByStr(Of String, String)(dicValue, pp.ParameterName)
            End If
        Next

        '族类型的参数值
        dicValue = mPropertyOperate.GetParameterGroup(elem.Document.GetElement(elem.GetTypeId), lstGroup)
        ' An empty type result leaves the instance-filled values as final, including empty ones.
        If dicValue.Count = 0 Then Return
        For Each pp In parType.ParamPropertyList.Where(Function(m) Not String.IsNullOrEmpty(m.ParameterName))
            ' Type-only definitions are always overwritten from the type. Instance-mode
            ' definitions are filled only when the instance pass left them empty.
            If pp.GetElementMode = "" Then
                pp.Value = DicExtension.GetValueByStr(Of String, String)(dicValue, pp.ParameterName)
            ElseIf pp.GetElementMode <> "" AndAlso String.IsNullOrEmpty(pp.Value) Then
                pp.Value = DicExtension.GetValueByStr(Of String, String)(dicValue, pp.ParameterName)
            End If
        Next
    End Sub
End Class
