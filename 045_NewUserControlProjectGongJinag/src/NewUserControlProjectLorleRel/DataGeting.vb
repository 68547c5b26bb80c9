' Sorts Revit element types into the component-class names used by the surrounding code, gathers
' display data for each element, and creates text note types. GetElemInfoById reads the name,
' family and document name, then asks GetClassName for a class. That class is a stored "构件类型"
' value, or "AZ" when a schema GUID matches the shared m_AZCptType, or otherwise the result of
' ItemMapping's rule search. GetDescrip supplies a size string, using GetWallDescrip and
' GetFloorDescrip for wall and floor types. NewTextNoteType collects the existing text note types
' by name and calls ElementTypeDuplicate to make a uniquely numbered copy. Both of these duplicate
' types and set parameters, so they must run inside an open Revit transaction.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Microsoft.VisualBasic.FileIO
Imports RevitLibIxreVik


Namespace NewUserControlProjectLorleRel

Public Class DataGeting
    ''' <summary>
    ''' Shared field, so every caller in the process sees the same instance.
    ''' </summary>
    Public Shared m_LXData As New Collection
    ''' <summary>
    ''' Shared lookup whose IsExist is queried by GetClassName with an upper-case GUID string; a hit
    ''' ends classification with "AZ".
    ''' </summary>
    Public Shared m_AZCptType As New AZCptType
    ''' <summary>
    ''' 根据构件类型  添加下拉列表
    ''' </summary>
    ''' <param name="GJZ"></param>
    ''' <param name="combobox"></param>
    Public Shared Sub SetComboboxItem(ByVal GJZ As String, ByVal combobox As System.Windows.Forms.ComboBox)
        ' Items are appended, not replaced, so a caller reusing one ComboBox must clear it first
        ' or entries repeat. Every list starts with an empty string, making a blank choice the
        ' first item. A GJZ value with no matching Case, such as "钢结构", adds nothing.
        Select Case GJZ
            Case "柱"
                Dim cptType() As String = {"", "墙柱", "构造柱", "框架柱", "柱帽", "砌体柱"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "墙,栏板(杆)"
                Dim cptType() As String = {"", "砌体内墙", "砌体外墙", "砼外墙", "砼内墙",
                "砖基础", "栏板", "栏杆", "幕墙", "间壁墙", "虚墙", "地下连续墙"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "梁"
                Dim cptType() As String = {"", "框架梁", "独立梁", "次梁", "连梁", "暗梁", "楼梯梁", "梁加腋"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "板"
                Dim cptType() As String = {"", "现浇板", "板加腋"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "门窗洞"
                Dim cptType() As String = {"", "门", "窗", "洞", "飘窗", "转角飘窗", "门联窗", "壁龛"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "圈,反,过梁"
                Dim cptType() As String = {"", "圈梁", "反梁", "过梁", "窗台"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "基础"
                Dim cptType() As String = {"", "条形基础(桩承台)", "独立基础(桩承台)",
                "基础梁", "集水井", "设备基础", "筏板基础", "柱墩", "底板防水", "侧壁防水",
                "上口防水", "垫层", "砖模", "筏板加腋"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "墙体保温"
                Dim cptType() As String = {"", "砖墙保温", "砼墙保温", "梁保温", "柱保温", "外墙防水"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "零星"
                Dim cptType() As String = {"", "泛水", "空调板", "雨篷", "坡道", "台阶", "散水",
                "地沟", "腰线", "挑檐天沟", "压顶", "型钢", "钢板", "电缆沟"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "楼梯"
                Dim cptType() As String = {"", "楼梯", "梯段"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "桩基"
                Dim cptType() As String = {"", "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩",
                "人工挖孔灌注桩"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "自定义构件"
                Dim cptType() As String = {"", "点构件", "线构件", "面构件", "体构件"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "装饰"
                Dim cptType() As String = {"", "楼地面", "内墙面", "天棚",
                "独立柱面", "外墙面", "屋面装饰", "梁侧装饰",
                "踢脚线", "墙裙"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "装配式"
                Dim cptType() As String = {"", "预制柱", "预制梁", "预制外墙", "预制内墙",
                "预制女儿墙", "预制板", "预制阳台板", "预制空调板", "预制飘窗", "预制楼梯"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "电器"
                Dim cptType() As String = {"", "洗衣机", "热水器", "空调", "抽油烟机",
                "电冰箱", "电器辅材"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "家具"
                Dim cptType() As String = {"", "床", "托板", "床垫", "衣柜", "坐墩", "鞋柜", "沙发", "茶几", "操作台", "桌子",
            "椅子", "高架床", "柜子", "架子"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "窗帘"
                Dim cptType() As String = {"", "窗帘"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "智能门锁"
                Dim cptType() As String = {"", "智能门锁"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "标识"
                Dim cptType() As String = {"", "门牌", "门头", "灯条", "外墙标识"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
            Case "智能水电表"
                Dim cptType() As String = {"", "水表", "电表"}
                For i As Integer = 0 To cptType.Length - 1
                    combobox.Items.Add(cptType(i))
                Next
        End Select

    End Sub

    ''' <summary>
    ''' 对象映射
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <param name="TypeRules"></param>
    ''' <returns>返回最合适的构件大类名</returns>
    Public Shared Function ItemMapping(ByVal doc As Document, ByVal type As Element, ByVal TypeRules As Collection,
                                       ByVal funName As String) As String
        ' Candidate class groups for this type, in priority order. A later rule of equal length
        ' never replaces an earlier pick, so the earliest group wins ties.
        Dim typeClassList As New List(Of String)
        ' Only categories listed in PubModule.JZElem (for "家装") or PubModule.TJElem (for any other
        ' funName) are classified. A type with no category, or one outside the set, returns "AZ"
        ' before any rule is read.
        If funName = "家装" Then
            If type.Category Is Nothing OrElse Not PubModule.JZElem.Contains(type.Category.Id.IntegerValue) Then
                Return "AZ"
            End If
        Else
            If type.Category Is Nothing OrElse Not PubModule.TJElem.Contains(type.Category.Id.IntegerValue) Then
                Return "AZ"
            End If
        End If
        ' Comparing Type objects matches only the exact runtime class, so a subclass of
        ' FamilySymbol or ElementType falls to Case Else rather than to its base type's branch.
        Select Case type.GetType()
            Case GetType(FamilySymbol)
                ' Category ids are compared as integers against BuiltInCategory values. A
                ' FamilySymbol in any category not listed falls back to "零星", "自定义构件", "桩基" and
                ' "钢结构".
                Select Case type.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Columns, BuiltInCategory.OST_StructuralColumns
                        typeClassList.Add("柱")
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("桩基")
                        typeClassList.Add("装配式")
                        typeClassList.Add("钢结构")
                    Case BuiltInCategory.OST_StructuralFraming
                        typeClassList.Add("梁")
                        typeClassList.Add("圈,反,过梁")
                        typeClassList.Add("基础")
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("装配式")
                        typeClassList.Add("墙,栏板(杆)")
                        typeClassList.Add("钢结构")
                    Case BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows
                        typeClassList.Add("门窗洞")
                        typeClassList.Add("装配式")
                        typeClassList.Add("智能门锁")
                        typeClassList.Add("电器")
                    Case BuiltInCategory.OST_SpecialityEquipment
                        typeClassList.Add("门窗洞")
                        typeClassList.Add("装配式")
                        typeClassList.Add("智能门锁")
                        typeClassList.Add("电器")
                        typeClassList.Add("自定义构件")
                    Case BuiltInCategory.OST_StructuralFoundation
                        typeClassList.Add("基础")
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("桩基")
                    Case BuiltInCategory.OST_GenericModel
                        typeClassList.Add("墙,栏板(杆)")
                        typeClassList.Add("零星")
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("桩基")
                        typeClassList.Add("电器")
                        typeClassList.Add("家具")
                        typeClassList.Add("窗帘")
                        typeClassList.Add("智能门锁")
                        typeClassList.Add("标识")
                        typeClassList.Add("智能水电表")
                        typeClassList.Add("整体卫浴")
                        typeClassList.Add("灭火器")
                        typeClassList.Add("装饰")
                        typeClassList.Add("柱")
                        typeClassList.Add("梁")
                        typeClassList.Add("基础")
                        typeClassList.Add("钢结构")
                    Case BuiltInCategory.OST_Furniture
                        typeClassList.Add("家具")
                    Case BuiltInCategory.OST_ElectricalEquipment, BuiltInCategory.OST_MechanicalEquipment, BuiltInCategory.OST_PlumbingFixtures
                        typeClassList.Add("电器")
                        typeClassList.Add("智能水电表")
                    Case BuiltInCategory.OST_PipeAccessory
                        typeClassList.Add("智能水电表")
                    Case Else
                        typeClassList.Add("零星")
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("桩基")
                        typeClassList.Add("钢结构")
                End Select
            ' Walls and railings share one candidate list whatever their category.
            Case GetType(WallType), GetType(Architecture.Railing)
                typeClassList.Add("墙,栏板(杆)")
                typeClassList.Add("自定义构件")
                typeClassList.Add("装饰")
                typeClassList.Add("装配式")
            ' A floor type in any category other than structural foundation or floors gets no
            ' candidates and so yields "".
            Case GetType(FloorType)
                Select Case type.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_StructuralFoundation
                        typeClassList.Add("基础")
                        typeClassList.Add("自定义构件")
                        ' GetFloorDescrip sums only structural layers, in millimetres. A
                        ' foundation slab type whose single structural layer is 40 mm gives 40 <
                        ' 50.1 and also becomes eligible for "装饰", while a 300 mm one does not. A
                        ' type with no structural layer gives 0 and is added too. The extra 0.1
                        ' lets a value such as 50.05 still count.
                        Dim thick As Double = GetFloorDescrip(type, doc)
                        If thick < 50 + 0.1 Then
                            typeClassList.Add("装饰")
                        End If
                    Case BuiltInCategory.OST_Floors
                        typeClassList.Add("自定义构件")
                        typeClassList.Add("零星")
                        typeClassList.Add("基础")
                        typeClassList.Add("装饰")
                        typeClassList.Add("板")
                        typeClassList.Add("钢结构")
                        typeClassList.Add("装配式")
                End Select

            Case GetType(Architecture.StairsType)
                typeClassList.Add("楼梯")
                typeClassList.Add("钢结构")
                typeClassList.Add("装配式")
            ' Only exact ElementType instances reach here. Cornices map to "装饰" and generic models
            ' to "标识"; any other category leaves the list empty, so the method returns "".
            Case GetType(ElementType)
                Select Case type.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_Cornices
                        typeClassList.Add("装饰")
                    Case BuiltInCategory.OST_GenericModel
                        typeClassList.Add("标识")
                End Select
            Case GetType(Architecture.RailingType)
                '处理栏杆扶手
                If type.Category.Id.IntegerValue = BuiltInCategory.OST_StairsRailing Then
                    typeClassList.Add("墙,栏板(杆)")
                End If
            Case GetType(FilledRegionType)
                typeClassList.Add("零星")
                typeClassList.Add("基础")
            Case Else
                typeClassList.Add("零星")
                typeClassList.Add("自定义构件")
                typeClassList.Add("基础")
        End Select

        ' Matching ignores case because both the type name and each rule text are lower-cased
        ' before the Contains test.
        Dim typeName As String = LCase(type.Name)
        Dim len As Integer = 0
        Dim className As String = ""
        ' Longest-substring search across the candidate groups present in TypeRules: a RuleData
        ' whose text occurs in the type name replaces the current pick only when it is strictly
        ' longer. For a type named "KZ1-600" with rules "z" and "kz" in a candidate group, both
        ' match; "kz" (length 2) beats "z" (length 1), and its ClassName is kept.
        For Each typeClass As String In typeClassList
            If Not TypeRules.Contains(typeClass) Then Continue For

            For Each rule As RuleData In DirectCast(TypeRules(typeClass), Collection)
                Dim ruleText As String = LCase(rule.RuleText)
                If typeName.Contains(ruleText) Then
                    If ruleText.Length > len Then
                        len = ruleText.Length
                        className = rule.ClassName
                    End If
                End If
            Next
        Next
        ' When "零星" is a candidate, the "其它" rules take priority: the first one found in the type
        ' name is returned at once, overriding any longer match from the loop above. TypeRules is
        ' read here without a Contains check, so it needs a "其它" entry whenever this branch can
        ' run.
        If typeClassList.Contains("零星") Then
            For Each rule As RuleData In DirectCast(TypeRules("其它"), Collection)
                Dim ruleText As String = LCase(rule.RuleText)
                If typeName.Contains(ruleText) Then
                    Return rule.ClassName
                End If
            Next
        End If
        ' Empty when no rule text occurred in the type name.
        Return className
    End Function

    ''' <summary>
    ''' Order of precedence for the class name: a stored "构件类型" value wins. Failing that, any
    ''' extensible-storage schema GUID known to m_AZCptType gives "AZ". Otherwise ItemMapping
    ''' decides, and door and window adjustments are applied afterwards.
    ''' </summary>
    Public Shared Function GetClassName(ByVal doc As Document, ByVal elem As Element,
                                        ByVal TypeRules As Collection, ByVal funName As String) As String
        Dim className As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If className = Nothing OrElse className = "" Then
            Dim schemaGuids As IList(Of System.Guid) = elem.GetEntitySchemaGuids
            If schemaGuids.Count > 0 Then
                For Each guid As System.Guid In schemaGuids
                    ' Each GUID is passed as an upper-case string. The first one IsExist accepts
                    ' ends the method with "AZ" without consulting TypeRules.
                    If CBool(m_AZCptType.IsExist(guid.ToString.ToUpper)) Then
                        Return "AZ"
                    End If
                Next
            End If
            className = ItemMapping(doc, elem, TypeRules, funName)
            ' For "轨道交通" the ItemMapping result is kept as is. For every other funName, a class
            ' found in m_OpeningClassNames is coerced by category: anything in the door category
            ' becomes "门", and a "门" on the window category becomes "窗". Other opening names on a
            ' window category keep their mapped value.
            If funName <> "轨道交通" Then '地铁className为ItemMapping的返回值
                If RevitDBOClass.m_OpeningClassNames.Contains(className) Then
                    If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                        className = "门"
                    ElseIf className = "门" AndAlso elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                        className = "窗"
                    End If
                End If
            End If
        Else
            ' When a stored class exists, "轨道交通" replaces it with the element's "显示类型" property;
            ' other funName values return the stored value unchanged.
            If funName = "轨道交通" Then
                className = RevitDBOClass.GetPropertyValue(elem, "显示类型", doc)

            End If
        End If
        Return className
    End Function
    ''' <summary>
    ''' 构件不同类型有不同返回的尺寸
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetDescrip(ByVal elem As Element, ByVal doc As Document) As String
        ' Stays Nothing when no geometry parameter exists, so callers can receive Nothing rather
        ' than an empty string.
        Dim descriptions As String = Nothing
        ' Wall and floor types return their structural thickness in whole millimetres. CInt rounds
        ' to the nearest integer with ties to even, so 120.6 becomes "121" and 200.5 becomes
        ' "200".
        If elem.GetType = GetType(FloorType) Then
            Return CInt(GetFloorDescrip(elem, doc)).ToString()
        End If
        If elem.GetType = GetType(WallType) Then
            Return CInt(GetWallDescrip(elem, doc)).ToString()
        End If
        ' Each parameter in the geometry group contributes its display string followed by "×". For
        ' two parameters showing "500" and "600" this builds "500×600×", and the trim below leaves
        ' "500×600".
        For Each para As Parameter In elem.Parameters
            If para.Definition.ParameterGroup = BuiltInParameterGroup.PG_GEOMETRY Then
                descriptions &= para.AsValueString() & "×"
            End If
        Next
        If descriptions IsNot Nothing Then
            descriptions = descriptions.TrimEnd("×"c)
        End If
        Return descriptions
    End Function
    ''' <summary>
    ''' Expects elem to be a WallType, since it is assigned straight to one. Revit stores lengths in
    ''' feet, and 304.8 converts feet to millimetres.
    ''' </summary>
    Public Shared Function GetWallDescrip(ByVal elem As Element, ByVal doc As Document) As Double
        Dim wallType As WallType = Nothing
        Dim thick As Double = 0.0
        wallType = elem
        Dim CompStructure As CompoundStructure = wallType.GetCompoundStructure()
        ' With no compound structure, or an empty layer list, the whole type width is used instead
        ' of a layer sum.
        If CompStructure Is Nothing Then Return wallType.Width * 304.8
        Dim depthList As IList(Of CompoundStructureLayer) = CompStructure.GetLayers()
        If depthList Is Nothing OrElse depthList.Count = 0 Then Return wallType.Width * 304.8
        ' Only layers whose function is Structure count. For layers of finish 20 mm, structure 200
        ' mm and finish 20 mm the result is 200, not 240. A layered type with no Structure layer
        ' returns 0.
        For Each compStruct As CompoundStructureLayer In depthList
            If MaterialFunctionAssignment.Structure = compStruct.Function Then
                thick += compStruct.Width * 304.8
            End If
        Next
        Return thick
    End Function
    ''' <summary>
    ''' Same structural-layer sum as GetWallDescrip, but with no fallback to the type width: a floor
    ''' type without a compound structure or without structural layers returns 0. elem must be a
    ''' FloorType.
    ''' </summary>
    Public Shared Function GetFloorDescrip(ByVal elem As Element, ByVal doc As Document) As Double
        Dim floorType As FloorType = Nothing
        Dim thick As Double = 0.0
        floorType = elem
        Dim CompStructure As CompoundStructure = floorType.GetCompoundStructure()
        If CompStructure IsNot Nothing Then
            Dim depthList As IList(Of CompoundStructureLayer) = CompStructure.GetLayers()
            If depthList IsNot Nothing Then
                For Each compStruct As CompoundStructureLayer In depthList
                    If MaterialFunctionAssignment.Structure = compStruct.Function Then
                        thick += compStruct.Width * 304.8
                    End If
                Next
            End If
        End If
        Return thick
    End Function


    ''' <summary>
    ''' 获取构建信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeRules"></param>
    ''' <param name="id"></param>
    ''' <param name="ClassName"></param>
    ''' <returns></returns>
    Public Shared Function GetElemInfo(ByVal doc As Document, ByVal TypeRules As Collection,
                                ByVal id As ElementId, ByVal ClassName As String) As ElemInfo
        ' Builds an ElemInfo from a class name supplied by the caller, unlike GetElemInfoById,
        ' which computes it.
        Dim elem As Element = doc.GetElement(id)
        Dim elemInfo As New ElemInfo()
        elemInfo.Name = elem.Name
        elemInfo.ClassName = ClassName
        Dim para As Parameter = elem.Parameter(BuiltInParameter.ELEM_FAMILY_PARAM)
        ' Without a family-name parameter, FamilyName is set to an empty string instead of being
        ' left unset.
        If para Is Nothing Then
            elemInfo.FamilyName = ""
        Else
            elemInfo.FamilyName = para.AsString()
        End If
        elemInfo.Description = GetDescrip(elem, doc)
        elemInfo.ElemId = id
        ' DocName is the text after the last backslash of the document path, so a path ending in
        ' "\model.rvt" gives "model.rvt".
        Dim docNames As String() = doc.PathName.Split("\"c)
        elemInfo.DocName = docNames(docNames.Count - 1)
        Return elemInfo
    End Function
    ''' <summary>
    ''' 获取构建信息
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="TypeRules"></param>
    ''' <param name="funName"></param>
    ''' <returns></returns>
    Public Shared Function GetElemInfoById(ByVal doc As Document, ByVal TypeRules As Collection,
                                           ByVal elemId As ElementId, ByVal funName As String) As ElemInfo
        ' Full element info for one id: unlike GetElemInfo, it derives ClassName through
        ' GetClassName using TypeRules and funName, and it also fills WallMaterial.
        Dim elemInfo As New ElemInfo()
        Dim elem As Element = doc.GetElement(elemId)
        elemInfo.Name = elem.Name
        Dim docNames As String() = doc.PathName.Split("\"c)
        Dim docName As String = docNames(docNames.Count - 1)
        elemInfo.DocName = docName
        ' ClassName must be set before the material step below, because the prefix to strip is
        ' chosen from it.
        elemInfo.ClassName = GetClassName(doc, elem, TypeRules, funName)
        Dim para As Parameter = elem.Parameter(BuiltInParameter.ELEM_FAMILY_PARAM)
        If para Is Nothing Then
            elemInfo.FamilyName = ""
        Else
            elemInfo.FamilyName = para.AsString()
        End If
        elemInfo.Description = GetDescrip(elem, doc)
        elemInfo.ElemId = elemId
        elemInfo.WallMaterial = RevitDBOClass.GetProperValue(doc.GetElement(elemInfo.ElemId), doc, "墙体材质")
        Dim wallMat As String = elemInfo.WallMaterial
        ' The material prefix is removed only when the class matches it. With ClassName "砼外墙", a
        ' material "砼墙-C30" becomes "C30"; any other class keeps the full text.
        If wallMat <> "" AndAlso wallMat <> Nothing Then

            Select Case elemInfo.ClassName
                Case "砌体内墙", "砌体外墙"
                    elemInfo.WallMaterial = Replace(elemInfo.WallMaterial, "砌体墙-", "")
                Case "砼内墙", "砼外墙"
                    elemInfo.WallMaterial = Replace(elemInfo.WallMaterial, "砼墙-", "")
                Case "栏板"
                    elemInfo.WallMaterial = Replace(elemInfo.WallMaterial, "栏板-", "")
            End Select
        End If

        Return elemInfo
    End Function

    ''' <summary>
    ''' 返回一个图元
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="typeName"></param>
    ''' <param name="textColor"></param>
    ''' <param name="isItalic"></param>
    ''' <returns></returns>
    Public Shared Function NewTextNoteType(ByVal doc As Document, ByVal typeName As String, _
                                           Optional ByVal textColor As Integer = -1, _
                                           Optional ByVal isItalic As Integer = 0, _
                                           Optional ByVal bAddSuffix As Boolean = True, Optional size As Double = 3.0 / 607.44020629882813) As TextNoteType
        ' Existing text note types are keyed by name, and only the first type of each name is
        ' kept, which avoids a duplicate-key error in the Collection.
        Dim typeColl As New Collection
        Dim collector As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(doc)
        collector.OfClass(GetType(TextNoteType))
        For Each type As TextNoteType In collector.ToElements
            If Not typeColl.Contains(type.Name) Then
                typeColl.Add(type, type.Name)
            End If
        Next

        Dim typeData As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
        Dim newType As TextNoteType = Nothing
        ' With the suffix option, ElementTypeDuplicate copies the first collected type under
        ' typeName plus the lowest free number starting at 1. For example it creates "标注1", or
        ' "标注2" if "标注1" exists.
        If bAddSuffix Then
            ElementTypeDuplicate(typeColl, Nothing, newType, typeName, 1, "")
        Else
            ' Without the suffix, an existing type of that name is returned unchanged, skipping
            ' the formatting below. Otherwise the type "明细表默认", or failing that the first
            ' collected type, is copied under the exact name.
            If typeColl.Contains(typeName) Then
                newType = CType(typeColl.Item(typeName), TextNoteType)
                Return newType
            End If
            Dim defType As TextNoteType
            If typeColl.Contains("明细表默认") Then
                defType = CType(typeColl.Item("明细表默认"), TextNoteType)
            Else
                defType = CType(typeColl.Item(1), TextNoteType)
            End If
            newType = defType.Duplicate(typeName)
        End If

        ' newType stays Nothing when duplication failed, and then formatting is skipped. A
        ' textColor of -1 leaves the copied colour untouched; size and isItalic are written as
        ' given.
        If newType IsNot Nothing Then
            newType.Parameter(BuiltInParameter.TEXT_SIZE).Set(size)
            newType.Parameter(BuiltInParameter.TEXT_FONT).Set("宋体")
            newType.Parameter(BuiltInParameter.TEXT_BOX_VISIBILITY).Set(1)
            If Not textColor = -1 Then
                newType.Parameter(BuiltInParameter.LINE_COLOR).Set(textColor)
            End If
            newType.Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).Set(isItalic)
            newType.Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(0)
        End If
        ' If the new type carries property data found by RevitDBOClass.GetPropertyEntity, it is
        ' cleared before the type is returned.
        typeData = RevitDBOClass.GetPropertyEntity(newType)
        If typeData IsNot Nothing Then
            RevitDBOClass.ClearProperty(newType)
        End If

        Return newType
    End Function

    ''' <summary>
    ''' 生成图元包含后缀
    ''' </summary>
    ''' <param name="typeColl"></param>
    ''' <param name="duplicateType"></param>
    ''' <param name="newType"></param>
    ''' <param name="name"></param>
    ''' <param name="num"></param>
    ''' <param name="dimension"></param>
    Public Shared Sub ElementTypeDuplicate(ByVal typeColl As Collection, ByVal duplicateType As ElementType, _
                                           ByRef newType As ElementType, ByVal name As String, _
                                           Optional ByVal num As Integer = 0, Optional ByVal dimension As String = "")
        ' The candidate name is name & num & dimension; name stays bare only when num is 0.
        Dim _typeName As String = name
        If Not (num = 0) Then
            _typeName = name & num & dimension
        End If
        ' The first member of typeColl is the default source, so typeColl must hold at least one
        ' type.
        Dim defaultType As ElementType = CType(typeColl(1), ElementType)
        Dim typeFlag As Boolean = True
        ' On a name clash, the flag stops this call from duplicating, and a recursive call retries
        ' with num + 1. Recursion goes on until a free name is found, and that deepest call sets
        ' newType through ByRef. With num 0, where "A" is taken and "A1" is free, the result is
        ' named "A1".
        If typeColl.Contains(_typeName) Then
            typeFlag = Not typeFlag
            num += 1
            ElementTypeDuplicate(typeColl, duplicateType, newType, name, num, dimension)
        End If
        If typeFlag Then
            If duplicateType Is Nothing Then duplicateType = defaultType
            ' A failed Duplicate shows a dialog and leaves newType as it was, so NewTextNoteType
            ' then sees Nothing.
            Try
                newType = duplicateType.Duplicate(_typeName)
            Catch ex As Exception
                TaskDialog.Show("提示", "类型创建失败，有重名！")
            End Try

        End If
    End Sub


End Class
End Namespace
