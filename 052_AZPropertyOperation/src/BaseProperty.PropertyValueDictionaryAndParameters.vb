' Builds string-keyed property dictionaries for a Revit element and then formats them using
' configured expressions. The public entry points share one flow. Each stores the element in the
' shared CurrElem field and reads its "族类型" value. It uses that value to find a matching ParamType
' in mXmlCptyTypeModel and collects values through AddPropertyValueDictionaryNewFun. It then
' passes the dictionary to FormatValDic, which replaces "[name]" placeholders in configured format
' strings with values from the same dictionary. Collection must run before formatting, because
' formatting reads the keys that collection produced. The private helpers read single parameters,
' either as strings or as typed objects, and most of them turn a missing parameter or value into
' "".
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports PeltaTia
Imports RaldaZa.Az3D.Base

Partial Public Class BaseProperty
#Region "属性值字典、类型模型等模型数据"
    ''' <summary>
    ''' Merges the parameters of one fixed built-in parameter group into dic without overwriting
    ''' keys already present, so earlier values win. It mutates and returns the same dictionary
    ''' instance it was given.
    ''' </summary>
    Private Function RevitFamilyGetValue_YJ(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        For Each item In mPropertyOperate.GetParameterGroup(elem, CType(-5000175, BuiltInParameterGroup)) '标识数据 -
            If Not dic.ContainsKey(item.Key) Then
                dic.Add(item.Key, item.Value)
            End If
        Next
        Return dic
    End Function
    ''' <summary>
    ''' Unlike RevitFamilyGetValue_YJ, this merge overwrites existing keys, so values from this
    ''' parameter group win over anything already in dic.
    ''' </summary>
    Private Function RevitFamilyGetValue_SXJT(elem As Autodesk.Revit.DB.Element, dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        For Each item In mPropertyOperate.GetParameterGroup(elem, CType(-5000123, BuiltInParameterGroup)) '数据 - "-5000123"
            If dic.ContainsKey(item.Key) Then
                dic(item.Key) = item.Value
            Else
                dic.Add(item.Key, item.Value)
            End If
        Next
        Return dic
    End Function
    ''' <summary>
    ''' 根据属性获取传入构件的属性值字典
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetPropertyValueDictionary(ByVal elem As Autodesk.Revit.DB.Element) As Dictionary(Of String, String)
        ' CurrElem is set before either early return, so it names this element even when an empty
        ' dictionary comes back.
        CurrElem = elem
        Dim ProperyDic As New Dictionary(Of String, String)
        ' The family type value serves two purposes: it is the lookup key for the ParamType, and
        ' it is the typeName that FormatValDic uses to pick format rules.
        Dim s1 As String = mPropertyOperate.GetPropertyValue(elem, "族类型")
        ' With no type model loaded, or no ParamType whose Name equals s1 exactly
        ' (case-sensitive), the caller gets an empty dictionary and no formatting runs.
        If mXmlCptyTypeModel Is Nothing Then Return ProperyDic
        '根据族"类型"获取"类型模型"
        Dim ct As RaldaZa.Az3D.Base.ParamType = _
 mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(s) s.Name.Equals(s1))
        If ct Is Nothing Then
            Return ProperyDic
        End If
        ' ProjectType.产品 is used here, unlike the overload with parType, which uses the
        ' configured project type and then runs ProjectProcessor.
        ProperyDic = AddPropertyValueDictionaryNewFun(elem, ct, RaldaZa.Az3D.Base.ProjectType.产品, False)
        ' FormatValDic edits the dictionary in place and may add or overwrite keys, including "@"
        ' plus SystemType3D.
        ProperyDic = FormatValDic(s1, ProperyDic)
        Return ProperyDic
    End Function
    ''' <summary>
    ''' 根据属性格式处理属性
    ''' </summary>
    ''' <param name="typeName"></param>
    ''' <param name="proerDic"></param>
    ''' <returns></returns>
    Public Function FormatValDic(ByVal typeName As String, ByVal proerDic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Each match is the name inside the brackets, and \w covers Chinese letters, so "[宽度]" matches while
        ' "[高度#1]" does not, because "#" is not a word character.
        Dim reg As Regex = New Regex("(?<=\[)\w+(?=\])") '正则表达式 用于截取字符
        '寻找该 类型需要处理格式的属性
        '类族规则中，  全称@族类型  因为已经在前面添加  @配置
        Dim classFormat As RaldaZa.Az3D.Base.ClassProertyFormat =
            Me.mAzConfigOperat.CptTypePrerytFormatList.FirstOrDefault(Function(s) s.Name = typeName)
        '判断是否有属性格式在配置中，
        If classFormat IsNot Nothing Then
            ' This branch applies only when the configuration has a format entry named after this
            ' type. boolList holds the results of per-item condition checks, and isPass records
            ' whether every value used in a substitution was non-empty.
            Dim boolList As List(Of Boolean) = New List(Of Boolean)
            Dim proFormat As String = "" '从配置中获取到的表达式
            ' isPass is set only here and is never reset. On the paths that check values, once one
            ' item meets an empty value, every later item in the same call skips its write.
            Dim isPass As Boolean = True
            ' When typeName equals one of these three "@"-prefixed names, the stricter
            ' substitution runs: it stops at the first empty value instead of inserting it.
            Dim arry() As String = {$"@{RaldaZa.Az3D.Base.BuildTypeConfig.FloorType3D}",
                                    $"@{RaldaZa.Az3D.Base.BuildTypeConfig.FamilyType3D}",
                                    $"@{RaldaZa.Az3D.Base.BuildTypeConfig.SystemType3D}"}
            '格式化的属性列表
            Dim FormProList As List(Of RaldaZa.Az3D.Base.ClassProertyFormat) = New List(Of RaldaZa.Az3D.Base.ClassProertyFormat)
            '判断当前配置中是否包含程序内置名称
            If (mProjectDocment3D.PropertyNameSetting.ContainsKey(classFormat.Name)) Then
                ' When PropertyNameSetting holds an expression for this type, that single
                ' expression is used instead of the per-item formats. Its result always lands
                ' under the "@" plus SystemType3D key.
                proFormat = mProjectDocment3D.PropertyNameSetting.Item(classFormat.Name)
                If arry.Contains(typeName) Then '判断传入的数据是否是@族类型 等 
                    ' Placeholder names are gathered from a copy with the "@" plus SystemType3D
                    ' text removed, while the replacements are made on the full proFormat.
                    Dim proFormat1 As String = proFormat.Replace($"@{BuildTypeConfig.SystemType3D}", "")
                    Dim valueStr As String = String.Empty
                    ' For example, with proFormat "[宽度]X[高度]", 宽度="900" and 高度="2100", the result
                    ' is "900X2100". If 高度 were "", the loop would stop and nothing would be
                    ' written. A placeholder whose key is absent stays as literal text.
                    For Each m As Match In reg.Matches(proFormat1)
                        If proerDic.ContainsKey(m.Value) Then
                            valueStr = proerDic(m.Value)
                            '判断用于计算的数值中是否存在null
                            If String.IsNullOrEmpty(valueStr) Then
                                isPass = False
                                Exit For
                            End If
                            proFormat = proFormat.Replace($"[{m.Value}]", valueStr)
                        End If
                    Next
                    If isPass Then
                        If Not String.IsNullOrEmpty(proFormat) Then
                            proerDic($"@{BuildTypeConfig.SystemType3D}") = proFormat
                        End If
                    End If
                Else '传入的不会是结构类型
                    ' This path inserts every key's value, empty ones included, with no check. The
                    ' write comes after the loop because changing proerDic while enumerating its
                    ' Keys would throw.
                    For Each str As String In proerDic.Keys
                        proFormat = proFormat.Replace($"[{str}]", proerDic(str))
                    Next
                    ' Only a format that is entirely empty is skipped. Placeholders with no
                    ' matching key remain in the stored text.
                    If Not String.IsNullOrEmpty(proFormat) Then
                        proerDic($"@{BuildTypeConfig.SystemType3D}") = proFormat
                    End If
                End If
            Else
                '这里是 只判断属性值格式是否包含[属性名称]
                '例如 属性格式化中的  膜厚[属性名式]

                For Each proore As RaldaZa.Az3D.Base.ClassProertyFormatItem In classFormat.ClassProertyFormatItemtList
                    ' A format item applies only when its Name is already a key, and its result
                    ' overwrites that key's value. Because writes go straight into proerDic, later
                    ' items see values produced by earlier ones. For example, if item A writes
                    ' 尺寸="900X2100", an item B with format "[尺寸]mm" yields "900X2100mm".
                    If proerDic.ContainsKey(proore.Name) Then

                        '获取需要经过处理的属性格式值
                        proFormat = proore.Format
                        '获取属性值格式中需要替换的属性
                        '例如 属性名称:窗户尺寸    属性格式 ：宽度 $"[{AC_P_WIDTH宽度}]X高度[属性名称]"
                        '        需要替换为窗户尺寸中的属性名称：高度 需要替换 在如果高度 有多个 则需要模糊匹配在获取 高度、高度#1类似情况
                        '例如 属性名称:窗户尺寸    属性格式 ：宽度 $"[宽度]X高度[属性名称]X深度[属性名称#1]"


                        '属性格式中存在 变换逻辑
                        If proore.ClassProertyFormatItemLogicItemtList IsNot Nothing AndAlso
                            proore.ClassProertyFormatItemLogicItemtList.Count > 0 Then
                            ' The list is cleared for each item so results from the previous
                            ' item's conditions cannot block or allow this one.
                            boolList.Clear()
                            '格式 变换逻辑中有属性 不在属性字典中
                            For Each ncd As RaldaZa.Az3D.Base.ClassProertyFormatItemLogic In proore.ClassProertyFormatItemLogicItemtList
                                ' A condition that names a property absent from the dictionary
                                ' counts as failed and ends the checks, so this item is not
                                ' formatted.
                                If Not proerDic.ContainsKey(ncd.Name) Then
                                    boolList.Add(False)
                                    Exit For
                                End If
                                ' The conditions are AND-combined. Equal and NotEqual use
                                ' case-sensitive String.Equals, Contains and NotContains test for
                                ' a substring, and any other logic value counts as false.
                                Select Case ncd.Logic
                                    Case PeltaTia.LogicEnunm.Equal
                                        boolList.Add(proerDic(ncd.Name).Equals(ncd.Value))
                                    Case PeltaTia.LogicEnunm.NotEqual
                                        boolList.Add(Not proerDic(ncd.Name).Equals(ncd.Value))
                                    Case PeltaTia.LogicEnunm.Contains
                                        boolList.Add(proerDic(ncd.Name).Contains(ncd.Value))
                                    Case PeltaTia.LogicEnunm.NotContains
                                        boolList.Add(Not proerDic(ncd.Name).Contains(ncd.Value))
                                    Case Else
                                        boolList.Add(False)
                                End Select
                            Next
                            '只要有一个false 则退出格式化
                            If Not boolList.Any(Function(b) b = False) Then
                                '格式中的属性名替换为属性值
                                For Each str As String In proerDic.Keys
                                    ' Every key is tried as a placeholder, so any "[key]" in the
                                    ' format is replaced, even when the value is empty.
                                    proFormat = proFormat.Replace($"[{str}]", proerDic(str))
                                Next
                                If Not String.IsNullOrEmpty(proFormat) Then
                                    ' The write goes into the item's own key, not the "@" plus
                                    ' SystemType3D key used by the PropertyNameSetting path.
                                    proerDic(proore.Name) = proFormat
                                End If
                            End If
                        Else '没有属性格式逻辑
                            ' 只判断属性值格式是否包含[属性名称]
                            '例如 属性名称:窗户尺寸    属性格式 ：宽度 $"[{AC_P_WIDTH宽度}]X高度[属性名称]"
                            '     需要替换为窗户尺寸中的属性名称：高度 需要替换 在如果高度 有多个 则需要模糊匹配在获取 高度、高度#1类似情况

                            If arry.Contains(typeName) Then
                                '传入的是结构、系统、族类型
                                '获取{属性格式}中使用到的属性名称，对其进行替换为属性值
                                Dim proFormat1 As String = proFormat.Replace($"@{BuildTypeConfig.SystemType3D}", "")
                                Dim valueStr As String = String.Empty
                                ' This has the same early-stop rule as the earlier scan. The first
                                ' empty value sets isPass to False for the rest of this call.
                                For Each m As Match In reg.Matches(proFormat1)
                                    If proerDic.ContainsKey(m.Value) Then
                                        valueStr = proerDic(m.Value)
                                        '判断用于计算的数值中是否存在null
                                        If String.IsNullOrEmpty(valueStr) Then
                                            isPass = False
                                            Exit For
                                        End If
                                        proFormat = proFormat.Replace($"[{m.Value}]", valueStr)
                                    End If
                                Next
                                If isPass Then
                                    If Not String.IsNullOrEmpty(proFormat) Then
                                        proerDic(proore.Name) = proFormat
                                    End If
                                End If
                            Else
                                '传入的不会是结构类型
                                '获取{属性格式}中使用到的属性名称，对其进行替换为属性值
                                For Each str As String In proerDic.Keys
                                    ' This is the same unconditional replacement as before,
                                    ' applied to the item's own format string.
                                    proFormat = proFormat.Replace($"[{str}]", proerDic(str))
                                Next
                                If Not String.IsNullOrEmpty(proFormat) Then
                                    proerDic(proore.Name) = proFormat
                                End If
                            End If

                        End If
                    End If
                Next
            End If
        Else

            '1】程序内置的通用属性进行属性格式化

            '判断属性值通用格式是否包含项目配置格式名称
            '"systemTypeP": "@系统类型",
            '"OriginatorP": "@放样类型",
            '"floorTypeP": "@楼层类型",

            '【2】配置中没有为需要格式化的数据，因为配置中没有考虑到程序内置的名称，
            '  所以需要进行处理的属性值格式中的属性没有进行判断处理，在属性格式拼接的过程中获取到错误后，将配置中
            '  包含程序内置属性名称的属性进行判断替换属性值为null导致。只需要修改配置即可解决该问题，但是程序内部考虑到兼容性，将该bug在代码进行处理
            '  理解为配置有错误，导致替换值为null
            '"laminatethicknessP": "@层厚",
            '"systemMatosP": "@楼层系统材料",
            Dim proeperNameStr As String = typeName '程序内置名称
            ' With no format entry for the type, a PropertyNameSetting expression keyed directly
            ' by typeName can still fill "@" plus SystemType3D. Otherwise the dictionary is
            ' returned unchanged.
            If mProjectDocment3D.PropertyNameSetting.ContainsKey(proeperNameStr) Then
                '格式化后属性格式是否是否正确
                Dim boolList As List(Of Boolean) = New List(Of Boolean)
                Dim proFormat As String = "" '从配置中获取到的表达式

                Dim isPass As Boolean = True '属性格式 是否能正常运算
                Dim arry() As String = {$"@{RaldaZa.Az3D.Base.BuildTypeConfig.FloorType3D}",
                                        $"@{RaldaZa.Az3D.Base.BuildTypeConfig.FamilyType3D}",
                                        $"@{RaldaZa.Az3D.Base.BuildTypeConfig.SystemType3D}"}
                '格式化的属性列表
                Dim FormProList As List(Of RaldaZa.Az3D.Base.ClassProertyFormat) = New List(Of RaldaZa.Az3D.Base.ClassProertyFormat)


                ' The expression comes from the project document settings, not from the per-type
                ' format configuration.
                proFormat = mProjectDocment3D.PropertyNameSetting.Item(proeperNameStr)
                ' This is the same split as the earlier branch: the three "@" names stop at an
                ' empty value, while any other typeName substitutes every key without checks.
                If arry.Contains(typeName) Then
                    '传入的是结构、系统、族类型
                    '获取{属性格式}中使用到的属性名称，对其进行替换为属性值
                    Dim proFormat1 As String = proFormat.Replace($"@{BuildTypeConfig.SystemType3D}", "")
                    Dim ValueStr1 As String = String.Empty
                    For Each m As Match In reg.Matches(proFormat1)
                        If proerDic.ContainsKey(m.Value) Then
                            ValueStr1 = proerDic(m.Value)
                            '判断用于计算的数值中是否存在null
                            If String.IsNullOrEmpty(ValueStr1) Then
                                isPass = False
                                Exit For
                            End If
                            proFormat = proFormat.Replace($"[{m.Value}]", ValueStr1)
                        End If
                    Next
                    If isPass Then
                        If Not String.IsNullOrEmpty(proFormat) Then
                            proerDic($"@{BuildTypeConfig.SystemType3D}") = proFormat
                        End If
                    End If
                Else '传入的不会是结构类型
                    '获取{属性格式}中使用到的属性名称，对其进行替换为属性值
                    For Each str As String In proerDic.Keys
                        ' The write comes after this loop so the Keys collection is not modified
                        ' while it is being enumerated.
                        proFormat = proFormat.Replace($"[{str}]", proerDic(str))
                    Next
                    If Not String.IsNullOrEmpty(proFormat) Then
                        proerDic($"@{BuildTypeConfig.SystemType3D}") = proFormat
                    End If
                End If
            End If
        End If
        ' Returns the same instance it received, mutated in place. The caller's dictionary is
        ' therefore already changed, whether or not it uses the return value.
        Return proerDic
    End Function
    ''' <summary>
    ''' 根据属性获取传入构件的属性值字典
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Function GetPropertyValueOldNameDictionary(ByVal elem As Autodesk.Revit.DB.Element) As Dictionary(Of String, String)
        ' Follows the same lookup and formatting steps as GetPropertyValueDictionary(elem), then
        ' re-keys the result for output.
        CurrElem = elem
        Dim ProperyDic As New Dictionary(Of String, String)
        Dim s1 As String = mPropertyOperate.GetPropertyValue(elem, "族类型")
        If mXmlCptyTypeModel Is Nothing Then Return ProperyDic
        '根据族"类型"获取"类型模型"
        Dim ct As RaldaZa.Az3D.Base.ParamType =
 mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(s) s.Name.Equals(s1))
        If ct Is Nothing Then
            Return ProperyDic
        End If

        ProperyDic = AddPropertyValueDictionaryNewFun(elem, ct, RaldaZa.Az3D.Base.ProjectType.产品, False)
        '格式化程序内置名称的属性值格式
        ProperyDic = FormatValDic(s1, ProperyDic)
        ' The output is a new dictionary. A key is renamed to the matching ParamProperty's OldName
        ' when ct defines a property of that Name, and kept as-is otherwise.
        Dim properyTemDic As New Dictionary(Of String, String)
        ' Empty values of the listed property names are replaced with this marker. Empty values of
        ' any other property stay empty.
        Dim emptyValueStr As String = "n/a"
        Dim properyvalue1() As String = {"多功能房类型",
                                         "建筑材料",
                                         "构件位置",
                                         "建筑业",
                                         "建筑业行业子分类",
                                         "成本计算",
                                         "成本子类别",
                                         "管理属性",
                                         "造价系数",
                                         "费用代码",
                                         "工程量计算"}
        If ProperyDic.Count > 0 Then
            For Each item In ProperyDic
                Dim emptyvalueStr1 As String = item.Value
                ' For example, an empty "建筑材料" becomes "n/a", while an empty property outside this
                ' list passes through as "".
                If properyvalue1.Contains(item.Key) Then
                    If String.IsNullOrEmpty(emptyvalueStr1) Then
                        emptyvalueStr1 = emptyValueStr

                    End If
                End If

                ' The lookup is by exact Name against the type's property list. The formatted
                ' value is what gets checked against the enumeration below.
                Dim paramProrty As RaldaZa.Az3D.Base.ParamProperty =
                    ct.ParamPropertyList.FirstOrDefault(Function(s) s.Name.Equals(item.Key))
                If paramProrty IsNot Nothing Then
                    ' ListStr is treated as a comma-separated enumeration. The check applies only
                    ' when that text is non-empty.
                    If Not String.IsNullOrEmpty(paramProrty.ListStr) Then
                        '禁止输入时，判断当前值是否在枚举中 不在 则赋值枚举的第一个值 
                        '这里与项目对齐属性里值有得列表没有，但是实体中是存在该值，导致无法写入，无法显示，后面解决方案就是  提前将
                        '字典中的属性值赋值到构件属性中，枚举无法重新赋值枚举外得值
                        Dim strs() As String = paramProrty.ListStr.Split(","c)

                        ' When EditType is True and the value is not one of the entries, the first
                        ' entry replaces it. For example, ListStr "A,B,C" with value "n/a" gives
                        ' "A".
                        If paramProrty.EditType AndAlso strs.Count > 0 AndAlso Not strs.Contains(emptyvalueStr1) Then
                            emptyvalueStr1 = strs(0)
                        End If


                    End If
                    ' Add throws if two properties share an OldName, or if an OldName equals a key
                    ' that was kept unrenamed.
                    properyTemDic.Add(paramProrty.OldName, emptyvalueStr1)

                Else
                    properyTemDic.Add(item.Key, emptyvalueStr1)
                End If
            Next
        End If
        Return properyTemDic
    End Function
    ''' <summary>要输出含Key和ID值的属性字典，根据属性获取传入构件的属性值字典</summary>
    ''' <returns></returns>
    Public Function GetPropertyValueDictionary(elem As Autodesk.Revit.DB.Element, ByRef parType As ParamType) As Dictionary(Of String, String)
        ' The ByRef parType is always assigned once the type model exists, so the caller receives
        ' Nothing when no type matches.
        CurrElem = elem
        Dim ProperyDic As New Dictionary(Of String, String)
        Dim s1 As String = mPropertyOperate.GetPropertyValue(elem, "族类型")
        If mXmlCptyTypeModel Is Nothing Then Return ProperyDic
        '根据族"类型"获取"类型模型"
        parType = mXmlCptyTypeModel.ParamTypeList.FirstOrDefault(Function(s) s.Name.Equals(s1))
        If parType Is Nothing Then
            Return ProperyDic
        End If
        ' The configured project type drives collection here, unlike the other two entry points.
        ProperyDic = AddPropertyValueDictionaryNewFun(elem, parType, mAzConfigOperat.ProjectType, False)
        Dim newDic As Dictionary(Of String, String) = FormatValDic(s1, ProperyDic)
        ' ProjectProcessor runs after formatting, so it sees the substituted values.
        newDic = ProjectProcessor(elem, newDic)
        Return newDic

    End Function

#End Region

#Region "mPropertyValueDictionary属性值字典"

    ''' <summary>
    ''' Replaces the shared mPropertyValueDictionary with a new instance and returns that field.
    ''' </summary>
    Private Function AddPropertyValueDictionary(ByVal elem As Autodesk.Revit.DB.Element,
                                                ByVal parType As RaldaZa.Az3D.Base.ParamType) As Dictionary(Of String, String)
        '这里构件的族类型 转换成属性中的族类型丢失了有关族类型在属性表中的ID 

        '先添加 族类型和类型 在添加其他的 新建时 第种 置顶了 因为是根据的类型参数， 如果修改了类型  有些构件的定义类型还是什么无法判断，并且族类型是默认不可见，因为族类型在属性中
        '无法在属性信息  建筑材料 等等信息同时显示 所以以族类型 优先
        mPropertyValueDictionary = New Dictionary(Of String, String)
        ' "类型" and "族类型" are added first, so these two keys are present before any other property
        ' is considered.
        Dim cptTypeName As String = mPropertyOperate.GetPropertyValue(elem, "族类型")
        ' These two Adds cannot collide because the dictionary was created just above and the keys
        ' differ.
        mPropertyValueDictionary.Add("类型", mPropertyOperate.GetPropertyValue(elem, "类型"))
        mPropertyValueDictionary.Add("族类型", cptTypeName)

        '排除属性集中族类型和配置模型中命名不一样
        '在添加其他的属性值，包含 族类型和类型 防止其他的属性值包含  族类型和类型 属性名称  类似于 建筑造价包含构件的   建筑类型 属性


        parType.ParamPropertyList = AddParamProperty(cptTypeName, parType.ParamPropertyList)
        '第二步遍历构件类型属性值 添加构件实例属性值
        GetCptTypeNameByProperty(elem, parType)
        ' parType.ParamPropertyList was reassigned above through AddParamProperty, so this loop
        ' walks the extended list and the caller's ParamType object is changed too.
        For Each cptPrp In parType.ParamPropertyList
            If Not mPropertyValueDictionary.ContainsKey(cptPrp.Name) Then

            End If
        Next

        Return mPropertyValueDictionary
    End Function

#End Region
#Region "辅助方法"
    ''' <summary>
    ''' 获取构件类型中字符串类型的方法 ，该方法中没有处理如果字符串内容是ID值
    ''' </summary>
    ''' <param name="elem">传进来的构件实例</param>
    ''' <param name="builParam">需要获取的类型参数</param>
    ''' <returns></returns>
    Private Function GetElemParameterValueString(elem As Autodesk.Revit.DB.Element,
                                          builParam As BuiltInParameter) As String

        ' Passes through whatever AsValueString returns, without the conversion to "" that the
        ' sibling helpers apply.
        Dim outStr As String = ""
        If Not elem.Parameter(builParam) Is Nothing Then
            outStr = elem.Parameter(builParam).AsValueString
        End If
        Return outStr
    End Function

    ''' <summary>
    ''' Returns the raw typed value, chosen by storage type: String, Double, Integer or ElementId. A
    ''' missing parameter, or a storage type outside these four cases, yields Nothing.
    ''' </summary>
    Private Function GetElemParameterObject(elem As Autodesk.Revit.DB.Element,
                                            builParam As BuiltInParameter) As Object

        Dim outValue As Object = Nothing
        Dim param As Parameter = elem.Parameter(builParam)
        '获取属性后 需要判断类型 
        If Not param Is Nothing Then

            Select Case param.StorageType
                Case Autodesk.Revit.DB.StorageType.String
                    outValue = elem.Parameter(builParam).AsString
                Case Autodesk.Revit.DB.StorageType.Double
                    ' AsDouble gives the value in Revit internal units, not the formatted display
                    ' text.
                    outValue = elem.Parameter(builParam).AsDouble
                Case Autodesk.Revit.DB.StorageType.Integer
                    outValue = elem.Parameter(builParam).AsInteger
                Case Autodesk.Revit.DB.StorageType.ElementId
                    outValue = elem.Parameter(builParam).AsElementId
            End Select
        End If
        Return outValue
    End Function
    ''' <summary>
    ''' 获取构件类型中字符串类型的方法 ，该方法中没有处理如果字符串内容是ID值
    ''' </summary>
    ''' <param name="builParam">需要获取的类型参数</param>
    ''' <param name="elem">传进来的构件实例</param>
    ''' <returns>构件返回类型参数的值 如果构件 不存在该属性值放回""空字符串</returns>
    Private Function GetElemParameterString(ByVal elem As Autodesk.Revit.DB.Element, ByVal builParam As BuiltInParameter) As String

        ' The result falls back to "" both when the parameter is missing and when its string value
        ' is Nothing or empty.
        Dim outStr As String = ""
        If Not elem.Parameter(builParam) Is Nothing Then
            outStr = elem.Parameter(builParam).AsString
        End If
        If String.IsNullOrEmpty(outStr) Then outStr = ""
        Return outStr
    End Function

    ''' <summary>
    ''' 获取构件类型中字符串类型的方法 ，该方法中没有处理如果字符串内容是ID值
    ''' </summary>
    ''' <param name="builParam">需要获取的类型参数</param>
    ''' <param name="elem">传进来的构件实例</param>
    ''' <returns>构件返回类型参数的值 如果构件 不存在该属性值放回""空字符串</returns>
    Private Function GetParameterAsValueString(ByVal elem As Autodesk.Revit.DB.Element, ByVal builParam As BuiltInParameter) As String

        ' Returns the formatted display text, or "" when the parameter or its text is missing.
        Dim outStr As String = ""
        If Not elem.Parameter(builParam) Is Nothing Then
            outStr = elem.Parameter(builParam).AsValueString
        End If
        If String.IsNullOrEmpty(outStr) Then outStr = ""
        Return outStr
    End Function

    ''' <summary>
    ''' 获取构件类型中字符串类型的方法 ，该方法中处理如果字符串内容是ID值
    ''' </summary>
    ''' <param name="builParam">需要获取的类型参数</param>
    ''' <param name="elem">传进来的构件实例</param>
    ''' <returns>构件返回类型参数的值 如果构件 不存在该属性值放回""空字符串</returns>
    Private Function GetParameter_AsStringOrAsValueString(ByVal elem As Autodesk.Revit.DB.Element, ByVal builParam As BuiltInParameter) As String

        Dim outStr As String = ""
        If Not elem.Parameter(builParam) Is Nothing Then
            Dim param As Parameter = elem.Parameter(builParam)

            ' String parameters are read raw. All other storage types are read as formatted
            ' display text, so callers get readable text for numbers and ids rather than raw
            ' numbers.
            If param.StorageType = Autodesk.Revit.DB.StorageType.String Then
                outStr = elem.Parameter(builParam).AsString
            Else
                outStr = elem.Parameter(builParam).AsValueString
            End If
        End If

        If String.IsNullOrEmpty(outStr) Then outStr = ""
        Return outStr
    End Function

    ''' <summary>
    ''' 获取构件实例属性值
    ''' </summary>
    ''' <param name="ele">构件</param>
    ''' <param name="proName">属性名称</param>
    ''' <returns>属性值</returns>
    ''' <remarks></remarks>
    Private Function GetParameterAsString(ByVal ele As Element, ByVal proName As String) As String

        '空值返回"" 空字符串
        If RevitCommonClass.GetElemParameter(ele, proName) Is Nothing Then
            ' The lookup is by parameter name through RevitCommonClass.GetElemParameter and runs
            ' up to three times per call. A missing parameter and a Nothing value both give "".
            Return ""
        End If
        '值为空返回"" 空字符串
        If RevitCommonClass.GetElemParameter(ele, proName).AsString Is Nothing Then
            Return ""
        End If
        Return RevitCommonClass.GetElemParameter(ele, proName).AsString
    End Function


    ''' <summary>
    ''' 获取构件实例属性值
    ''' </summary>
    ''' <param name="ele">构件</param>
    ''' <param name="proName">属性名称</param>
    ''' <returns>属性值</returns>
    ''' <remarks></remarks>
    Private Function GetParameterAsValueString(ByVal ele As Element, ByVal proName As String) As String

        '空值返回"" 空字符串
        If RevitCommonClass.GetElemParameter(ele, proName) Is Nothing Then
            ' This is the name-based counterpart of GetParameterAsValueString(elem, builParam),
            ' with the same "" fallback.
            Return ""
        End If
        '值为空返回"" 空字符串
        If RevitCommonClass.GetElemParameter(ele, proName).AsValueString Is Nothing Then
            Return ""
        End If
        Return RevitCommonClass.GetElemParameter(ele, proName).AsValueString
    End Function

    ''' <summary>
    ''' 内容：根据参数名获取参数值( Value) 转换为String（本方法获取各种参数并转换获取String值）
    ''' 说明：传入过滤好的构件
    ''' 返回：String 返回 String 型参数，未找到或转换失败时，返回空字符串
    ''' </summary>
    Private Function GetParameterAoutValueToString(ByVal ele As Element, ByVal proName As String) As String
        ' Reads the parameter once into p1. Numeric and ElementId storage go through
        ' AsValueString, String storage through AsString, and a missing parameter or any other
        ' storage type leaves "".
        Dim p1 As Parameter = RevitCommonClass.GetElemParameter(ele, proName)
        Dim outStr As String = ""

        If Not p1 Is Nothing Then
            Select Case p1.StorageType
                Case Autodesk.Revit.DB.StorageType.Integer, Autodesk.Revit.DB.StorageType.Double, Autodesk.Revit.DB.StorageType.ElementId
                    If Not RevitCommonClass.GetElemParameter(ele, proName).AsValueString Is Nothing Then outStr = p1.AsValueString
                Case Autodesk.Revit.DB.StorageType.String
                    If Not RevitCommonClass.GetElemParameter(ele, proName).AsString Is Nothing Then outStr = p1.AsString
            End Select
        End If

        Return outStr
    End Function

#End Region
End Class
