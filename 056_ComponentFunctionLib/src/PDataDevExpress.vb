' Builds property-sheet data objects from one or more selected Revit elements and supplies the
' drop-down choices used when editing them. Each PData constructor reads named parameters from the
' first element with PDataBase.GetKeyAndProperValue, compares later elements against those values,
' and blanks a field once any element disagrees. After that, each constructor hides every name in
' m_AllPNames and then shows only the list chosen for the component type. EnumData keeps shared
' string arrays, and the two StringConverter classes choose which array to offer from the shared
' selectors MBZCDGD_T and ZFMS_T, so a selector must be set before the editor asks for standard
' values.
Imports Autodesk.Revit.DB
Imports System.ComponentModel


Public Class PDataIdent

    Inherits PDataBase
    ''' <summary>
    ''' The caller must pass at least one element, because elems(0) on an empty list throws before
    ''' any parameter is read. ClassName and FamilyName are taken from the first element only and
    ''' are never compared, so a mixed selection is labelled and laid out by whatever element comes
    ''' first.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        ' Each flag latches after the first mismatch, so that field is not read again for the
        ' remaining elements and its blanked value cannot be compared back to a match.
        Dim bDiffGSLC = False
        Dim bDiffSizeNorms = False
        Dim bDiffUserLocation = False
        Dim bDiffCLCZ = False
        Dim bDiffNotes = False
        Dim bDiffGYCZ = False
        Dim bDiffNormsPara = False
        Dim bDiffModelNumber = False
        Dim nCount = 0

        For Each oneElem In elems
            ' nCount only tells the seeding pass apart from the comparison passes. It is
            ' incremented in both branches, but only its zero value is ever tested.
            If nCount = 0 Then

                '一些基础信息
                _ClassName = PDataBase.GetKeyAndProperValue(oneElem, "构件类型", doc)
                _FamilyName = PDataBase.GetKeyAndProperValue(oneElem, "构件名称", doc)
                _GSLC = PDataBase.GetKeyAndProperValue(oneElem, "所属楼层", doc)
                _SizeNorms = PDataBase.GetKeyAndProperValue(oneElem, "尺寸规格", doc)
                _UserLocation = PDataBase.GetKeyAndProperValue(oneElem, "使用位置", doc)
                _CLCZ = PDataBase.GetKeyAndProperValue(oneElem, "材质", doc)
                _Notes = PDataBase.GetKeyAndProperValue(oneElem, "注释", doc)
                _GYCZ = PDataBase.GetKeyAndProperValue(oneElem, "工艺材质", doc)
                _NormsPara = PDataBase.GetKeyAndProperValue(oneElem, "规格参数", doc)
                _ModelNumber = PDataBase.GetKeyAndProperValue(oneElem, "型号", doc)

                nCount += 1
            Else
                ' Each later element is compared against the first element's value. For sizes "A",
                ' "A", "B", the field stays "A" through the second element, then becomes "" at the
                ' third, and later elements are skipped.
                If Not bDiffSizeNorms Then   '尺寸
                    If _SizeNorms <> PDataBase.GetKeyAndProperValue(oneElem, "尺寸规格", doc) Then
                        bDiffSizeNorms = True
                        _SizeNorms = ""
                    End If
                End If
                If Not bDiffUserLocation Then  '使用位置
                    If _UserLocation <> PDataBase.GetKeyAndProperValue(oneElem, "使用位置", doc) Then
                        bDiffUserLocation = True
                        _UserLocation = ""
                    End If
                End If
                If Not bDiffCLCZ Then  '材质
                    If _CLCZ <> PDataBase.GetKeyAndProperValue(oneElem, "材质", doc) Then
                        bDiffCLCZ = True
                        _CLCZ = ""
                    End If
                End If
                If Not bDiffNotes Then  '注释
                    If _Notes <> PDataBase.GetKeyAndProperValue(oneElem, "注释", doc) Then
                        bDiffNotes = True
                        _Notes = ""
                    End If
                End If
                If Not bDiffGYCZ Then  '工艺材质
                    If _GYCZ <> PDataBase.GetKeyAndProperValue(oneElem, "工艺材质", doc) Then
                        bDiffGYCZ = True
                        _GYCZ = ""
                    End If
                End If
                If Not bDiffNormsPara Then   '规格参数
                    If _NormsPara <> PDataBase.GetKeyAndProperValue(oneElem, "规格参数", doc) Then
                        bDiffNormsPara = True
                        _NormsPara = ""
                    End If
                End If
                If Not bDiffGSLC Then  '所属楼层
                    If _GSLC <> PDataBase.GetKeyAndProperValue(oneElem, "所属楼层", doc) Then
                        bDiffGSLC = True
                        _GSLC = ""
                    End If
                End If
                If Not bDiffModelNumber Then  '型号
                    If _ModelNumber <> PDataBase.GetKeyAndProperValue(oneElem, "型号", doc) Then
                        bDiffModelNumber = True
                        _ModelNumber = ""

                    End If
                End If
                nCount += 1
            End If
        Next

        ' Everything is hidden first so that only the list chosen below ends up visible. Running
        ' the show step before this loop would hide every property.
        For Each pname In Me.m_AllPNames
            SetPropertyVisibility(Me, pname, False)
        Next


        Dim pns As String()
        pns = Nothing
        ' The layout depends on the first element's type text. For example, "门头" shows GYCZ and
        ' NormsPara but not SizeNorms, even though SizeNorms was merged above. Any type text not
        ' listed here falls through to the last, general list.
        If _ClassName = "门牌" Then   '1门牌 
            pns = {"ClassName", "FamilyName", "GSLC", "UserLocation", "SizeNorms", "CLCZ", "Notes"}
        ElseIf _ClassName = "门头" OrElse _ClassName = "灯条" Then        '2 门头   灯条 
            pns = {"ClassName", "FamilyName", "GSLC", "GYCZ", "NormsPara"}
        ElseIf _ClassName = "整体卫浴" OrElse _ClassName = "窗套" OrElse _ClassName = "灭火器" Then        '3 整体卫浴  窗套   灭火器
            pns = {"ClassName", "FamilyName", "ModelNumber", "NormsPara"}
        Else
            pns = {"ClassName", "FamilyName", "GSLC", "NormsPara"}
        End If

        For Each pn In pns
            SetPropertyVisibility(Me, pn, True)
        Next
    End Sub
End Class

Public Class PDataTGJ

    Inherits PDataBase
    ''' <summary>
    ''' Merges only the strength parameter across the selection and exposes it as the single visible
    ''' property.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        Dim bDiffTQDGrade = False
        Dim nCount = 0

        ' The first element seeds _TQDGrade, and each later element is compared against that
        ' seeded value.
        For Each oneElem In elems
            If nCount = 0 Then
                _TQDGrade = PDataBase.GetKeyAndProperValue(oneElem, "强度", doc)
                nCount += 1
            ElseIf Not bDiffTQDGrade Then  '强度
                If _TQDGrade <> PDataBase.GetKeyAndProperValue(oneElem, "强度", doc) Then
                    bDiffTQDGrade = True
                    _TQDGrade = ""
                    ' Besides being blanked, a mixed strength becomes read-only. Read-only is only
                    ' ever switched on here, never back off, so it is applied at most once because
                    ' the flag stops further comparisons.
                    SetPropertyReadOnly(Me, "TQDGrade", True)
                End If
            End If
        Next

        For Each pname In Me.m_AllPNames
            SetPropertyVisibility(Me, pname, False)
        Next

        Dim pns As String()

        ' Only TQDGrade is shown, so the identification fields hidden above stay hidden for this
        ' data type.
        pns = {"TQDGrade"}

        For Each pn In pns
            SetPropertyVisibility(Me, pn, True)
        Next
    End Sub
End Class

Public Class PDataZDY

    Inherits PDataBase
    ''' <summary>
    ''' Works like the other constructors, but several first-element values (family type, support
    ''' base height, method description) are stored without being compared against the other
    ''' elements.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        Dim bDiffBeiZhu = False
        Dim bDiffBotLevel = False
        Dim bDiffBotHeight = False
        Dim bDiffTopHeight = False
        Dim bDiffTopLevel = False
        Dim bDiffTQDGrade = False
        Dim bDiffKSLevel = False
        Dim nCount = 0

        For Each oneElem In elems
            If nCount = 0 Then
                '一些基础信息
                _ClassName = PDataBase.GetKeyAndProperValue(oneElem, "构件类型", doc)
                _FamilyName = PDataBase.GetKeyAndProperValue(oneElem, "构件名称", doc)
                _FamilyType = PDataBase.GetKeyAndProperValue(oneElem, "族类型", doc)
                ' The text goes through Val and then CInt. "1200.6" gives 1201, text that does not
                ' start with a number gives 0, and an exact .5 rounds to the nearest even integer.
                _ZCDBotHeight = CInt(Val(PDataBase.GetKeyAndProperValue(oneElem, "支撑点底高度", doc)))
                _ZFDescrib = PDataBase.GetKeyAndProperValue(oneElem, "做法描述", doc)
                _BeiZhu = PDataBase.GetKeyAndProperValue(oneElem, "备注", doc)
                _BotLevel = PDataBase.GetKeyAndProperValue(oneElem, "底标高m", doc)
                _BotHeight = PDataBase.GetKeyAndProperValue(oneElem, "底高度mm", doc)
                _TopHeight = PDataBase.GetKeyAndProperValue(oneElem, "顶高度mm", doc)
                _TopLevel = PDataBase.GetKeyAndProperValue(oneElem, "顶标高m", doc)
                _TQDGrade = PDataBase.GetKeyAndProperValue(oneElem, "强度", doc)
                _KSLevel = PDataBase.GetKeyAndProperValue(oneElem, "抗渗等级", doc)
                nCount += 1
            Else
                If Not bDiffTQDGrade Then  '强度
                    If _TQDGrade <> PDataBase.GetKeyAndProperValue(oneElem, "强度", doc) Then
                        bDiffTQDGrade = True
                        _TQDGrade = ""
                        ' Only strength is made read-only when mixed. The other mixed fields are
                        ' just blanked and stay editable.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If Not bDiffBeiZhu Then  '备注
                    If _BeiZhu <> PDataBase.GetKeyAndProperValue(oneElem, "备注", doc) Then
                        bDiffBeiZhu = True
                        _BeiZhu = ""
                    End If
                End If
                If Not bDiffTopHeight Then  '顶高度
                    If _TopHeight <> PDataBase.GetKeyAndProperValue(oneElem, "顶高度mm", doc) Then
                        bDiffTopHeight = True
                        _TopHeight = ""
                    End If
                End If
                If Not bDiffTopLevel Then  '顶标高
                    If _TopLevel <> PDataBase.GetKeyAndProperValue(oneElem, "顶标高m", doc) Then
                        bDiffTopLevel = True
                        _TopLevel = ""
                    End If
                End If
                If Not bDiffBotLevel Then  '底标高
                    If _BotLevel <> PDataBase.GetKeyAndProperValue(oneElem, "底标高m", doc) Then
                        bDiffBotLevel = True
                        _BotLevel = ""
                    End If
                End If
                If Not bDiffBotHeight Then  '底高度
                    If _BotHeight <> PDataBase.GetKeyAndProperValue(oneElem, "底高度mm", doc) Then
                        bDiffBotHeight = True
                        _BotHeight = ""
                    End If
                End If
                If Not bDiffKSLevel Then  '抗渗等级
                    If _KSLevel <> PDataBase.GetKeyAndProperValue(oneElem, "抗渗等级", doc) Then
                        bDiffKSLevel = True
                        _KSLevel = ""
                    End If
                End If
                nCount += 1
            End If
        Next

        For Each pname In Me.m_AllPNames
            SetPropertyVisibility(Me, pname, False)
        Next

        Dim pns As String()


        ' The first three cases show identical lists. "体构件" adds the top and bottom height and
        ' level fields. Every other type shows TopLevel but none of the height fields.
        Select Case _ClassName
            Case "点构件"
                pns = {"ClassName", "FamilyName", "FamilyType", "BeiZhu"}
            Case "线构件"
                pns = {"ClassName", "FamilyName", "FamilyType", "BeiZhu"}
            Case "面构件"
                pns = {"ClassName", "FamilyName", "FamilyType", "BeiZhu"}
            Case "体构件"
                pns = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "TQDGrade", "BeiZhu", "KSLevel"}
            Case Else
                pns = {"ClassName", "FamilyName", "FamilyType", "TopLevel", "TQDGrade", "BeiZhu", "KSLevel"}
        End Select

        For Each pn In pns
            SetPropertyVisibility(Me, pn, True)
        Next
    End Sub
End Class

Public Class PDataPZCD
    Inherits PDataBase
    ''' <summary>
    ''' The first element is kept in m_OneElem. As in the other constructors, an empty list fails at
    ''' elems(0).
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)  '放 构件命令大项的第一个

        Dim bMjZj As Boolean = False
        Dim bDiffBZ = False
        Dim bDiffZLHSSX = False
        Dim nCount = 0

        For Each oneElem In elems
            If nCount = 0 Then  '对于第一个构件  
                '一些基础信息
                _ClassName = PDataBase.GetKeyAndProperValue(oneElem, "构件类型", doc)
                _FamilyName = PDataBase.GetKeyAndProperValue(oneElem, "构件名称", doc)
                _FamilyType = PDataBase.GetKeyAndProperValue(oneElem, "族类型", doc)
                _MJZJ = PDataBase.GetKeyAndProperValue(oneElem, "面积增减", doc)
                _BeiZhu = PDataBase.GetKeyAndProperValue(oneElem, "备注", doc)
                _SSLC = PDataBase.GetKeyAndProperValue(oneElem, "所属楼层", doc)
                _ZLHSXS = PDataBase.GetKeyAndProperValue(oneElem, "每延米重量系数", doc)
                nCount += 1
            Else '这第一次的时候没有
                ' Unlike the text fields, a mixed area adjustment is not blanked but set to the
                ' literal "-9999".
                If Not bMjZj Then   '所有需要对面积操作的都得弄这个
                    ' Both texts are read as numbers with Val for the comparison. "0.50" and
                    ' "0.5" count as equal, and text that is not a number reads as 0.
                    If Val(_MJZJ) <> Val(PDataBase.GetKeyAndProperValue(oneElem, "面积增减", doc)) Then
                        bMjZj = True
                        _MJZJ = "-9999"
                    End If
                End If
                If Not bDiffBZ Then  '备注
                    If _BeiZhu <> PDataBase.GetKeyAndProperValue(oneElem, "备注", doc) Then
                        bDiffBZ = True
                        _BeiZhu = ""
                    End If
                End If
                If Not bDiffZLHSSX Then  '每延米重量系数
                    ' This value is compared as plain text, not through Val. So "0.50" and "0.5"
                    ' count as different here, even though the area adjustment above would treat
                    ' them as equal.
                    If _ZLHSXS <> PDataBase.GetKeyAndProperValue(oneElem, "每延米重量系数", doc) Then
                        bDiffZLHSSX = True
                        _ZLHSXS = ""
                    End If
                End If
                nCount += 1
            End If
        Next
        '一开始都不可见
        For Each pname In Me.m_AllPNames
            SetPropertyVisibility(Me, pname, False)
        Next

        '打开

        Dim pns As String()

        '如果大项目是  型钢
        If _ClassName = "型钢" Then
            ' Only "型钢" gets the weight coefficient field, in place of the area adjustment. Every
            ' other type gets MJZJ.
            pns = {"ClassName", "FamilyName", "FamilyType", "BeiZhu", "ZLHSXS"}

        Else      '普通的构件，面积增减
            pns = {"ClassName", "FamilyName", "FamilyType", "MJZJ", "BeiZhu"}

        End If
        For Each pn In pns
            SetPropertyVisibility(Me, pn, True)
        Next
    End Sub
End Class

''' <summary>
''' All members are Shared, so every converter and data object reads the same arrays and selector
''' strings, and a change to a selector affects every later drop-down. MBZCDGD_T and ZFMS_T choose
''' which sub-array the converters below return.
''' </summary>
Public Class EnumData
    '这里面全都忘Static 放
    '模板支撑到柱底，墙底，梁底  柱
    Public Shared MBZCDGD_T As String = "柱"
    '字符串数组 柱
    Public Shared MBZCDGD_Z As String() = {"同层底", "同柱底", "同下层板顶", "同筏板顶", "同室外地坪"}
    '墙
    Public Shared MBZCDGD_Q As String() = {"同层底", "同墙底", "同下层板顶", "同筏板顶", "同室外地坪"}
    '梁
    Public Shared MBZCDGD_L As String() = {"同层底", "同下层板顶", "同筏板顶", "同室外地坪"}

    '通过判断类型 放不同的 字符串数组值

    '强度等级
    Public Shared TQDDJ As String() = {"随工程设置", "C15", "C20", "C25", "C30", "C35", "C40"}

    '抗渗等级
    Public Shared KSDJ As String() = {"随工程设置", "P6", "P8", "P10", "P12"}


    '端承板厚度
    Public Shared DCHD As String() = {"60", "100", "150", "200"}

    '幕墙材质
    Public Shared MQCZ As String() = {"玻璃", "铝单板", "铝塑板", "陶土板", "阳光板"}


    '平面位置，超高吊顶我估计用不到
    Public Shared PMWZ As String() = {"", "中柱", "边柱", "角柱"}

    '楼层位置
    Public Shared LCWZ As String() = {"", "底层", "中间层", "顶层", "独立一层"}

    '防水材料材质
    Public Shared FSCCL As String() = {"聚氨酯", "水泥基", "卷材"}

    '保温材料材质
    Public Shared BWCCL As String() = {"聚苯乙烯挤塑板", "加气块", "软木板"}

    ' 吊顶高度
    Public Shared DDGD As String() = {"随天棚吊顶高度", "2800"}

    ' 斜坡坡度
    Public Shared ZSXS As String() = {"0.5", "1"}
    ' 面积增减
    Public Shared MJZJ As String() = {"-0.5", "0", "0.5"}
    '边沿形沿墙
    Public Shared BYXWALL As String() = {"是", "否"}
    '加腋方式  下腋，上腋，侧腋
    Public Shared JYType As String() = {"下腋", "上腋", "侧腋"}

    '墙转材质
    Public Shared QTZCZ As String() = {"实心砖", "空心砖", "砌块砖", "多孔砖"}
    '立顶面底高
    Public Shared LDMDGD As String() = {"0", "同板顶", "层底标高+100", "层底标高-100"}

    '底勾缝底高
    Public Shared DGD As String() = {"0", "100", "200"}

    '砖胎模
    Public Shared YFElem As String() = {"独立基础(桩承台)", "条形基础(桩承台)", "筏板基础", "基础梁", "集水井", "柱墩"}

    '冰箱柜下的地柜
    Public Shared CCDGD As String() = {"同室外地坪", "同墙顶"}

    '不变了，每一版本都写一次  "房间装饰", "屋面装饰",  里不管哪个都加
    '做法描述 主类型
    Public Shared ZFMS_T As String = ""
    '子 空
    Public Shared ZFMS_0 As String() = {""}
    '房间装饰
    Public Shared ZFMS_1 As String() = {"水泥砂浆", "乳胶漆"}
    '屋面装饰
    Public Shared ZFMS_2 As String() = {"聚氨酯", "水泥基", "卷材"}
    '防水
    Public Shared ZFMS_3 As String() = {"聚氨酯", "水泥基", "卷材"}

End Class

''' <summary>
''' Supplies the support-height choices to a property editor, chosen by the current value of
''' EnumData.MBZCDGD_T.
''' </summary>
Public Class ValueConverter_MBZCDGD
    Inherits StringConverter
    ' Methods
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        ' When MBZCDGD_T matches none of the three branches, t keeps its initial Nothing and that
        ' is what is returned.
        Dim t As StandardValuesCollection = Nothing
        If EnumData.MBZCDGD_T = "柱" Then
            t = New StandardValuesCollection(EnumData.MBZCDGD_Z)
        ElseIf EnumData.MBZCDGD_T = "墙" Then
            t = New StandardValuesCollection(EnumData.MBZCDGD_Q)
        ElseIf EnumData.MBZCDGD_T = "梁" Then
            t = New StandardValuesCollection(EnumData.MBZCDGD_L)
        End If

        Return t
    End Function


    ''' <summary>
    ''' Returning False leaves the list as suggestions, so typed text outside the offered values is
    ''' still accepted.
    ''' </summary>
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class

''' <summary>
''' Supplies the method-description choices, chosen by EnumData.ZFMS_T at the moment the editor
''' asks.
''' </summary>
Public Class ValueConverter_ZFMS
    Inherits StringConverter
    ' Methods
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Dim t As StandardValuesCollection = Nothing
        ' With the selector left at its initial value, the single-entry ZFMS_0 list is offered. A
        ' selector outside these four branches returns Nothing.
        If EnumData.ZFMS_T = "" Then
            t = New StandardValuesCollection(EnumData.ZFMS_0)
        ElseIf EnumData.ZFMS_T = "房间装饰" Then
            t = New StandardValuesCollection(EnumData.ZFMS_1)
        ElseIf EnumData.ZFMS_T = "屋面装饰" Then
            t = New StandardValuesCollection(EnumData.ZFMS_2)
        ElseIf EnumData.ZFMS_T = "防水" Then
            t = New StandardValuesCollection(EnumData.ZFMS_3)
        End If

        Return t
    End Function


    ''' <summary>
    ''' As with the support-height converter, the offered values are not enforced, and free text can
    ''' still be entered.
    ''' </summary>
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class
