' Resolves the property values an element shows in the property panel. The member methods work
' from two sources: values stored on the element through mPropertyOperate, and the element's Revit
' parameters. AddPropertyValueDictionaryNewFun is the entry point. It clones the ParamType and
' then calls GetPropertyParamType. That method first appends any missing flag properties through
' AddParamProperty and then fills empty values in two passes. The resolved names and values are
' collected into the shared mPropertyValueDictionary field, which this entry point resets on every
' call.
Imports RaldaZa.PeltaTia
Imports AZExtendProperty
Imports AZPropertyOperation.CalcExpression
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RaldaZa.AzRevitBase

Partial Public Class BaseProperty

    ''' <summary>
    ''' 获取管道材料
    ''' </summary>
    Private Function GetPipeMaterials(ByVal elem As Element) As String
        '修改管道材料为工程属性管材类型
        Dim material As String = mPropertyOperate.GetPropertyValue(elem, BuiltinParameterName(CommName.PipeMaterials))
        ' A value stored on the element wins, and the Revit pipe material parameter is read only
        ' when none is stored.
        If String.IsNullOrEmpty(material) Then
            material = elem.Parameter(BuiltInParameter.RBS_PIPE_MATERIAL_PARAM).AsValueString()
        End If
        Return material
    End Function

    Private Sub AddPropertyValueDictionary(ByVal propertyName As String, propValue As String)
        ' The first value added for a name is kept, and later calls with the same name are
        ' ignored.
        If mPropertyValueDictionary.ContainsKey(propertyName) = False Then
            mPropertyValueDictionary.Add(propertyName, propValue)
        End If
    End Sub

    Private Function GetParTypeValue(ByVal elem As Element, parType As ParamType, parName As String, Optional ByVal val As String = "", Optional ByVal isNumber As Boolean = False) As String
        Dim t = val
        ' When a number is expected, "True" counts as no value. For example, val="True" with
        ' isNumber=True gives t="", which falls through to the stored lookup.
        If isNumber And t = "True" Then
            t = ""
        End If
        If String.IsNullOrEmpty(t) Then
            t = mPropertyOperate.GetPropertyValue(elem, parName)
            If String.IsNullOrEmpty(t) Then
                Dim t1 = parType.ParamPropertyList.FirstOrDefault(Function(x) x.Name = parName)
                ' The ParamType's own value is used only when the caller passed no val. In the
                ' case above, val is "True", so an empty stored value returns "".
                If t1 IsNot Nothing AndAlso String.IsNullOrEmpty(val) Then
                    t = t1.Value
                End If
            End If
        End If
        Return t
    End Function

    '不用handcalcvalue时，通过查找编辑器，过滤掉有值方式的属性，再获取handcalcvalue
    Private Function GetParTypeValueByDefaultValue(ByVal elem As Element, parType As ParamType, parName As String, Optional ByVal revitVal As String = "", Optional ByVal isNumber As Boolean = False) As String
        '修改r2022以后 9008 工程属性需要获取计算表达式  界面上去掉handcalcvalue的工程，如 喷头偏移。
        Dim t = mPropertyOperate.GetPropertyValue(elem, parName)

        ' The order of precedence is the stored property value, then the Revit value from the
        ' caller, then the ParamType's DefaultValue.
        If String.IsNullOrEmpty(t) Then
            t = revitVal
        End If
        ' "True" is treated like an empty value. For example, an empty stored value with
        ' revitVal="True" ends up as DefaultValue when the property exists in the list.
        If String.IsNullOrEmpty(t) OrElse t = "True" Then
            Dim t1 = parType.ParamPropertyList.FirstOrDefault(Function(x) x.Name = parName)
            If t1 IsNot Nothing Then
                t = t1.DefaultValue
            End If
        End If
        Return t
    End Function

    'r2021后获取属性参数
    Private Function AddPropertyValueDictionaryNewFun(ByVal elem As Element, parType As ParamType, Optional projType As ProjectType = Nothing, Optional ByVal isGainValue As Boolean = False) As Dictionary(Of String, String)
        ' The field is rebuilt on every call, so the returned dictionary holds only this element's
        ' values.
        mPropertyValueDictionary = New Dictionary(Of String, String)
        ' The steps below work on the object returned by Clone instead of the caller's parType.
        parType = parType.Clone
        ' Revit family parameter values are gathered first, before the project-specific values are
        ' filled in.
        RevitFamilyGetParameterValue(elem, parType)
        Dim tempParType = GetPropertyParamType(elem, parType, projType, isGainValue)
        For Each item In tempParType.ParamPropertyList
            ' When names repeat in the list, the first property's value is the one kept.
            If mPropertyValueDictionary.ContainsKey(item.Name) = False Then
                mPropertyValueDictionary.Add(item.Name, item.Value)
            End If
        Next
        Return mPropertyValueDictionary
    End Function


    Private Function IsGetProjValueArry(ByVal projName As String)
        Dim isGetValue As Boolean = False
        ' Returns True only for the two custom project types. Callers leave properties in these
        ' value modes for special handling.
        If projName = ProjectType.自定义户型.ToString Then
            isGetValue = True
        ElseIf projName = ProjectType.自定义厂房.ToString Then
            isGetValue = True
        End If
        Return isGetValue
    End Function

    '修改各个工程获取工程属性ParamType的值
    Public Function GetPropertyParamType(ByVal elem As Element, tempParType As ParamType, projType As ProjectType, isGainValue As Boolean) As ParamType
        Dim val As String = ""
        ' The flag properties are appended to the same list that both passes below walk, so they
        ' are filled too.
        AddParamProperty(tempParType.Name, tempParType.ParamPropertyList)
        ' The stored values are read once as a dictionary and reused for every property in the
        ' loop.
        Dim proValueDic = mPropertyOperate.GetPropertyValueToDictionary(elem)
        Dim itemPropertyFirst As ParamProperty = Nothing

        '设置Revit属性中没有获取的工程数据
        For Each item In tempParType.ParamPropertyList
            If item.ValueMode = "" OrElse item.ValueMode = BuiltinParameterName(CommName.获取初值) Then
                ' Continue For skips the rest of the loop body. A property bound to a Revit
                ' parameter name is therefore left exactly as it is in this pass, including the
                ' custom-type branch below.
                If String.IsNullOrEmpty(item.ParameterName) = False Then
                    Continue For
                End If
                If proValueDic.ContainsKey(item.Name) Then
                    item.Value = proValueDic.Item(item.Name)
                    ' A stored calculation expression that contains the choose marker is cleared,
                    ' so later fallbacks can supply a value.
                    If item.Name = BuiltinParameterName(CommName.CalcExpression) AndAlso (item.Value.IndexOf(BuiltinParameterName(CommName.Choose)) <> -1) Then
                        item.Value = String.Empty
                    End If
                End If
            End If
            ' In this value mode, the Revit value always overwrites whatever came before. The
            ' element is read first, then its type element.
            If item.ValueMode = ProjectType.自定义户型.ToString Then
                item.Value = RevitValueReplace(item.Name, elem)
                If String.IsNullOrEmpty(item.Value) Then
                    item.Value = RevitValueReplace(item.Name, elem.Document.GetElement(elem.GetTypeId))
                End If
            Else
                If String.IsNullOrEmpty(item.Value) Then
                    ' Only the custom plant mode can reach this check, because the custom
                    ' house-type mode is handled by the If branch above.
                    If IsGetProjValueArry(item.ValueMode) = True Then
                        Continue For
                    End If
                    '给计算表达式赋值，计算表达式的值可能从其他地方获取
                    itemPropertyFirst = GetFirstPropertyValueAgainRevitValue(elem, item)
                    item.Value = itemPropertyFirst.Value
                End If
            End If
        Next


        '获取各个工程的特殊属性，工程属性的值
        For Each item In tempParType.ParamPropertyList.Where(Function(x) String.IsNullOrEmpty(x.Value))
            If IsGetProjValueArry(item.ValueMode) = True Then
                Continue For
            End If

            ' The special lookup receives the whole ParamType, so it can read the values already
            ' filled in for other properties.
            itemPropertyFirst = GetSpecialPropertyValue(elem, item, tempParType)
            item.Value = itemPropertyFirst.Value
        Next

        Return tempParType
    End Function

    Private Function RevitValueReplace(proName As String, ByVal elem As Element) As String
        Dim arry As String() = {
            BuiltinParameterName(CommName.CeilingHeight),
            BuiltinParameterName(CommName.CeilingLevelHigh),
            BuiltinParameterName(CommName.CeilingLevelLow),
            BuiltinParameterName(CommName.FloorHeight),
            BuiltinParameterName(CommName.FloorLevelHigh),
            BuiltinParameterName(CommName.FloorLevelLow)
            }

        ' Reads the named parameter's value as text.
        Dim val As String = GetParameterAoutValueToString(elem, proName)
        ' For the six ceiling and floor height and level names, the fixed parenthesised note is
        ' removed from the text.
        If arry.Contains(proName) Then
            val = val.Replace("（设计不需输入）", "")
        End If

        Return val
    End Function

    Private Sub AdvanceAddParamPropertyValue(ByVal elem As Element, ByRef list As List(Of ParamProperty))
        Dim isAll As String = mPropertyOperate.GetPropertyValue(elem, BuiltinParameterName(CommName.是否全选))
        Dim isAllItem = list.FirstOrDefault(Function(x) x.Name = BuiltinParameterName(CommName.是否全选))
    End Sub

    Private Function AddParamProperty(ByVal typeNam As String, ByVal list As List(Of ParamProperty)) As List(Of ParamProperty)
        ' itemResult refers to the same list object, so additions made here also change the
        ' caller's list.
        Dim itemResult As List(Of ParamProperty) = list
        Dim ParProInfoResult As ParamProperty = Nothing
        ' Both module flags are added only when they are missing, so repeated calls never
        ' duplicate them. They differ only in NumTag.
        If itemResult.Any(Function(x) x.Name = BuiltinParameterName(CommName.Module_是否全选)) = False Then
            ParProInfoResult = New ParamProperty(BuiltinParameterName(CommName.Module_是否全选), "", False, "")
            ParProInfoResult.IsEdit = "True"
            ParProInfoResult.IsHandCalcEdit = False
            ParProInfoResult.NumTag = False
            itemResult.Add(ParProInfoResult)
        End If
        If itemResult.Any(Function(x) x.Name = BuiltinParameterName(CommName.Module_是否生成)) = False Then
            ParProInfoResult = New ParamProperty(BuiltinParameterName(CommName.Module_是否生成), "", False, "")
            ParProInfoResult.IsEdit = "True"
            ParProInfoResult.IsHandCalcEdit = False
            ParProInfoResult.NumTag = True
            itemResult.Add(ParProInfoResult)
        End If
        ' The case values are evaluated at run time against the ParamType name. Railing and ramp
        ' types get the 3D-calculation flag.
        Select Case typeNam
            Case BuiltinParameterName(CommName.Module_栏杆), BuiltinParameterName(CommName.Module_坡道)
                If itemResult.Any(Function(x) x.Name = BuiltinParameterName(CommName.Module_是否按三维计算)) = False Then
                    ParProInfoResult = New ParamProperty(BuiltinParameterName(CommName.Module_是否按三维计算), "", False, "")
                    ParProInfoResult.IsEdit = "True"
                    ParProInfoResult.IsHandCalcEdit = True
                    ParProInfoResult.IsUnVisible = False
                    itemResult.Add(ParProInfoResult)
                End If
            ' Stair types get the 3D-calculation flag and the input-angle property, each added
            ' only if it is not already present.
            Case BuiltinParameterName(CommName.Module_楼梯)
                '楼梯参数
                If itemResult.Any(Function(x) x.Name = BuiltinParameterName(CommName.Module_是否按三维计算)) = False Then
                    ParProInfoResult = New ParamProperty(BuiltinParameterName(CommName.Module_是否按三维计算), "", False, "")
                    ParProInfoResult.IsEdit = "True"
                    ParProInfoResult.IsHandCalcEdit = True
                    ParProInfoResult.IsUnVisible = False
                    itemResult.Add(ParProInfoResult)
                End If
                If itemResult.Any(Function(x) x.Name = BuiltinParameterName(CommName.Module_输入角度)) = False Then
                    ParProInfoResult = New ParamProperty(BuiltinParameterName(CommName.Module_输入角度), "", False, "")
                    ParProInfoResult.IsEdit = "True"
                    ParProInfoResult.IsHandCalcEdit = True
                    ParProInfoResult.IsUnVisible = False
                    itemResult.Add(ParProInfoResult)
                End If
        End Select

        Return itemResult
    End Function


End Class
