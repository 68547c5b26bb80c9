' Builds property-panel data for a selection of Revit elements, with one PDataBase subclass for
' each component kind. Each constructor reads named parameters from the first element to seed its
' fields. It then walks the remaining elements, and on the first element whose value differs it
' blanks that field (empty text, or -9999 for fields parsed with Val) and stops comparing it. A
' field therefore keeps a value only when every selected element agrees. Finally each constructor
' hides every name in m_AllPNames and re-shows its own fixed list, which decides what the panel
' offers for that kind.
Imports Autodesk.Revit.DB

''' <summary>
''' Collects the shared values of a selection for this kind: text heights and descriptions, the ZQGD
''' and ZTJGD heights parsed as numbers, and WallHD read from each element's type.
''' </summary>
Public Class PDataDLZM
    Inherits PDataBase
    '模型信息：顶部高程；底部高程；柱裙高度；柱踢脚高度；做法描述；所属楼层；是否为轮廓编辑；厚度，依附构件
    '类型：'类型信息：顶部高程；底部高程；柱裙高度；柱踢脚高度；做法描述；所属楼层
    '实例，墙，族名称：地砖墙面，输入构件名称和族类型，依附构件在附加信息那：标准墙-0；非标准墙-1；柱-2
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        ' The first element is kept as the representative; ClassName, FamilyName and FamilyType
        ' below are also taken from it alone and are never checked against the rest of the
        ' selection.
        Me.m_OneElem = elems(0)
        Dim flag_TopLevel As Boolean = False '顶标高
        Dim flag_BotLevel As Boolean = False '底标高
        ' Each flag records that its field has already been found to differ; once True, the field
        ' keeps its blank marker and its lookup is skipped for every later element.
        Dim flag_TopHeight As Boolean = False '顶高度
        Dim flag_BotHeight As Boolean = False '底高度
        Dim flag_ZQGD As Boolean = False '柱裙高度
        Dim flag_ZTJGD As Boolean = False '踢脚高度
        Dim flag_ZFDescrib As Boolean = False
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim flag_BYXWall As Boolean = False '是否为轮廓编辑
        Dim flag_WallHD As Boolean = False '厚度
        ' Sets EnumData.ZFMS_T before any element is read, and repeats this on every construction
        ' of this class.
        EnumData.ZFMS_T = "房间装饰"
        Dim index As Integer = 0
        For Each elem In elems
            ' The first pass seeds every field and then jumps past the comparisons, so index only
            ' tells the first element apart from the rest.
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                ' Val takes the leading numeric part of the text and gives 0 when there is none,
                ' so an empty or non-numeric value and a literal 0 compare as equal here.
                _ZQGD = Val(GetKeyAndProperValue(elem, "柱裙高度", doc))
                _ZTJGD = Val(GetKeyAndProperValue(elem, "柱踢脚高度", doc))
                _ZFDescrib = GetKeyAndProperValue(elem, "做法描述", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(elem, "是否为轮廓编辑", doc)
                ' Thickness is read from the element's type (doc.GetElement on GetTypeId), not
                ' from the element, so elements of the same type read the same source.
                Me._WallHD = GetKeyAndProperValue(doc.GetElement(elem.GetTypeId), "厚度", doc)
                index += 1
                Continue For
            End If
            ' Example: three elements with 顶高度mm of "3000", "3000", "2800"; the second matches and
            ' leaves "3000", the third differs, so _TopHeight becomes "" and the flag keeps it
            ' blank even if a fourth element reads "3000" again.
            If flag_TopHeight = False Then
                If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                    flag_TopHeight = True
                    _TopHeight = ""
                End If
            End If
            If flag_BotHeight = False Then
                If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                    flag_BotHeight = True
                    _BotHeight = ""
                End If
            End If
            If flag_ZQGD = False Then
                ' Numeric comparison: "600" and "600.0" both become 600 through Val and count as
                ' equal, unlike the text fields.
                If _ZQGD <> Val(GetKeyAndProperValue(elem, "柱裙高度", doc)) Then
                    flag_ZQGD = True
                    ' -9999 is the mixed marker for the Val-parsed fields; a selection where every
                    ' element really holds -9999 would look the same as a mixed one.
                    _ZQGD = -9999
                End If
            End If
            If flag_ZTJGD = False Then
                If _ZTJGD <> Val(GetKeyAndProperValue(elem, "柱踢脚高度", doc)) Then
                    flag_ZTJGD = True
                    _ZTJGD = -9999
                End If
            End If
            If flag_ZFDescrib = False Then
                If _ZFDescrib <> GetKeyAndProperValue(elem, "做法描述", doc) Then
                    flag_ZFDescrib = True
                    _ZFDescrib = ""
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            If flag_BYXWall = False Then
                If _BYXWall <> GetKeyAndProperValue(elem, "是否为轮廓编辑", doc) Then
                    flag_BYXWall = True
                    _BYXWall = ""
                End If
            End If
            If flag_WallHD = False Then
                ' The type is looked up again for each element, in the same way as the seed on the
                ' first element.
                If _WallHD <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId), "厚度", doc) Then
                    flag_WallHD = True
                    _WallHD = ""
                End If
            End If
            index += 1
        Next
        ' Hide every property named in m_AllPNames first; the show loop must run after it, or the
        ' hide pass would undo it for names that are in both lists.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next

        Dim pNeeadShows As String()
        ' Names must match the property names that SetPropertyVisibility receives; surfacing a new
        ' field needs its seed, its comparison block and an entry here.
        pNeeadShows = New String() {"ClassName", "FamilyName", "FamilyType", "WallHD", "TopHeight", "BotHeight", "ZQGD", "ZTJGD", "ZFDescrib", "BeiZhu", "SSLC", "BYXWall"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
''' <summary>
''' Same seed-then-compare pattern for a selection carrying BWCMaterial, PMPosition and LCPosition
''' plus the type's WallHD; every compared field here is text, so a mixed selection always shows an
''' empty string.
''' </summary>
Public Class PDataQBW
    Inherits PDataBase
    '模型信息：顶部高程；底部高程；保温层；起始平面位置；起始楼层位置；所属楼层；是否为轮廓编辑，厚度,依附否
    '类型：'类型信息：顶部高程、底部高程、厚度、保温层、所属楼层
    '实例：用于草图编辑这些坐标信息；
    '参数名：构件名称；构件类型，是否外墙、起始平面位置，楼层位置，所属楼层
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        ' As above, the first element supplies the representative and the ClassName, FamilyName
        ' and FamilyType values without comparison.
        Me.m_OneElem = elems(0)
        Dim flag_TopLevel As Boolean = False '顶标高
        Dim flag_BotLevel As Boolean = False '底标高
        Dim flag_TopHeight As Boolean = False '顶高度
        Dim flag_BotHeight As Boolean = False '底高度
        Dim flag_BWCMaterial As Boolean = False '保温层材料
        Dim flag_PMPosition As Boolean = False '平面位置
        Dim flag_LCPosition As Boolean = False '楼层位置
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim flag_BYXWall As Boolean = False '是否为轮廓编辑
        Dim flag_WallHD As Boolean = False '厚度
        Dim index As Integer = 0
        For Each elem In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _BWCMaterial = GetKeyAndProperValue(elem, "保温层材料", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _LCPosition = GetKeyAndProperValue(elem, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(elem, "是否为轮廓编辑", doc)
                ' Thickness comes from the element's type, so a selection mixing types can still
                ' agree if their types report the same text.
                Me._WallHD = GetKeyAndProperValue(doc.GetElement(elem.GetTypeId), "厚度", doc)
                index += 1
                Continue For
            End If
            ' Each block compares against the value still held from the first element, using plain
            ' string inequality, so "3000" and "3000.0" count as different.
            If flag_TopHeight = False Then
                If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                    flag_TopHeight = True
                    _TopHeight = ""
                End If
            End If
            If flag_BotHeight = False Then
                If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                    flag_BotHeight = True
                    _BotHeight = ""
                End If
            End If
            ' BWCMaterial follows the same rule: the first differing element blanks it for good.
            If flag_BWCMaterial = False Then
                If _BWCMaterial <> GetKeyAndProperValue(elem, "保温层材料", doc) Then
                    flag_BWCMaterial = True
                    _BWCMaterial = ""
                End If
            End If
            If flag_PMPosition = False Then
                If _PMPosition <> GetKeyAndProperValue(elem, "平面位置", doc) Then
                    flag_PMPosition = True
                    _PMPosition = ""
                End If
            End If
            If flag_LCPosition = False Then
                If _LCPosition <> GetKeyAndProperValue(elem, "楼层位置", doc) Then
                    flag_LCPosition = True
                    _LCPosition = ""
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            If flag_BYXWall = False Then
                If _BYXWall <> GetKeyAndProperValue(elem, "是否为轮廓编辑", doc) Then
                    flag_BYXWall = True
                    _BYXWall = ""
                End If
            End If
            If flag_WallHD = False Then
                If _WallHD <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId), "厚度", doc) Then
                    flag_WallHD = True
                    _WallHD = ""
                End If
            End If
            ' index is only incremented to keep the first-element test false for later passes.
            index += 1
        Next
        ' Hiding everything before showing the fixed list keeps properties filled by other kinds
        ' from appearing for this one.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next

        Dim pNeeadShows As String()
        ' This list includes WallHD and the three position and material fields, but not ZQGD or
        ' ZTJGD, so those stay hidden for this kind.
        pNeeadShows = New String() {"ClassName", "FamilyName", "FamilyType", "WallHD", "TopHeight", "BotHeight", "BWCMaterial", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "BYXWall"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
''' <summary>
''' A lighter variant with no thickness, material or position fields: only the two heights, BeiZhu,
''' SSLC and BYXWall are compared across the selection.
''' </summary>
Public Class PDataDTJBJSJ
    Inherits PDataBase
    '类型参数：顶高程、底高程，构件类型，单体建筑设计；
    '模型参数：是否需无！
    '实例：陆上建筑规划（模拟模型和三点），
    '参数名称：构件类型，顶高程，底高程，单体建筑设计编号，是否为轮廓编辑，备注，所属单位，施工时间
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        ' The first element is the representative and the only source of the three naming fields.
        Me.m_OneElem = elems(0)
        Dim flag_TopLevel As Boolean = False '顶标高
        Dim flag_BotLevel As Boolean = False '底标高
        Dim flag_TopHeight As Boolean = False '顶高度
        Dim flag_BotHeight As Boolean = False '底高度
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim flag_BYXWall As Boolean = False '是否为轮廓编辑
        Dim index As Integer = 0
        For Each elem In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                ' Heights are held as the raw text returned by the lookup, so their formatting has
                ' to match across elements to count as equal.
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(elem, "是否为轮廓编辑", doc)
                index += 1
                Continue For
            End If
            ' A differing height is blanked to "" and is not compared again.
            If flag_TopHeight = False Then
                If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                    flag_TopHeight = True
                    _TopHeight = ""
                End If
            End If
            If flag_BotHeight = False Then
                If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                    flag_BotHeight = True
                    _BotHeight = ""
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            If flag_BYXWall = False Then
                If _BYXWall <> GetKeyAndProperValue(elem, "是否为轮廓编辑", doc) Then
                    flag_BYXWall = True
                    _BYXWall = ""
                End If
            End If
            index += 1
        Next
        ' Hide all, then re-show the short list below; the order of the two loops matters for the
        ' same reason as in the classes above.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next

        Dim pNeeadShows As String()
        ' No WallHD here, so a thickness value left over from the base stays hidden for this kind.
        pNeeadShows = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "BeiZhu", "SSLC", "BYXWall"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
''' <summary>
''' Reads ZSXS and MJZJ as text but marks a mismatch with the text "-9999" instead of an empty
''' string, so a mixed selection shows that marker in the panel.
''' </summary>
Public Class PDataJZArea
    Inherits PDataBase
    '模型数据：无
    '类型数据：单体建筑编号;折算系数;具体指标;科室名称;面积增减;透明度;类型标高;所属系统;是否只作为建筑轮廓使用;是否为编辑轮廓;备注;所属楼层;
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        ' The first element alone supplies ClassName and FamilyName, which are shown without being
        ' compared.
        Me.m_OneElem = elems(0)
        Dim flag_ZSXS As Boolean = False '折算系数
        Dim flag_MJZJ As Boolean = False '面积增减
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim index As Integer = 0
        For Each elem In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                ' FamilyType is read from the first element but is not in the show list below, so
                ' it is not re-shown for this kind.
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                ' ZSXS and MJZJ are compared as text, not through Val, so "1" and "1.0" count as
                ' different values here.
                _ZSXS = GetKeyAndProperValue(elem, "折算系数", doc)
                _MJZJ = GetKeyAndProperValue(elem, "面积增减", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                index += 1
                Continue For
            End If
            If flag_ZSXS = False Then
                If _ZSXS <> GetKeyAndProperValue(elem, "折算系数", doc) Then
                    flag_ZSXS = True
                    ' Example: ZSXS of "0.5" then "0.6" gives "-9999"; the flag then stops later
                    ' elements from restoring "0.5".
                    _ZSXS = "-9999"
                End If
            End If
            If flag_MJZJ = False Then
                If _MJZJ <> GetKeyAndProperValue(elem, "面积增减", doc) Then
                    flag_MJZJ = True
                    _MJZJ = "-9999"
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    ' BeiZhu and SSLC use the usual empty-string marker even though the two fields
                    ' above use "-9999".
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            index += 1
        Next
        ' Hide everything first so that only the six names below appear.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next

        Dim pNeeadShows As String()
        pNeeadShows = New String() {"ClassName", "FamilyName", "ZSXS", "MJZJ", "BeiZhu", "SSLC"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
''' <summary>
''' Adds SCWidth (parsed with Val), TQDGrade, YFElem and KSLevel. It is the only class here that
''' also makes a field read-only when the selection disagrees.
''' </summary>
Public Class PDataDC
    Inherits PDataBase

    '   类型参数：顶高度，偏移量front,，偏移量left，偏移量right，所属单体建筑设计编号， 强度等级,构件名称，分类编码类型，分类编码，备注,所属楼层
    Public Sub New(doc As Document, elems As List(Of Element))
        ' Calls the base constructor explicitly; the other classes rely on the implicit call,
        ' which has the same effect for a parameterless base constructor.
        MyBase.New()
        Me.doc = doc
        Me.m_OneElem = elems(0)
        Dim flag_TopLevel As Boolean = False '顶标高
        Dim flag_BotLevel As Boolean = False '底标高
        Dim flag_TopHeight As Boolean = False '顶高度
        Dim flag_BotHeight As Boolean = False '底高度
        Dim flag_SCWidth As Boolean = False '伸出宽度
        Dim flag_TQDGrade As Boolean = False '强度等级
        Dim flag_PMPosition As Boolean = False '平面位置
        Dim flag_BeiZhu As Boolean = False '备注
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim flag_YFElem As Boolean = False '依附构件
        Dim flag_KSLevel As Boolean = False '抗渗等级
        Dim index As Integer = 0
        For Each elem In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                ' Like ZQGD elsewhere, SCWidth holds Val of the text, so empty or non-numeric text
                ' reads as 0.
                _SCWidth = Val(GetKeyAndProperValue(elem, "伸出宽度", doc))
                ' TQDGrade is read from the 强度 key and compared as text.
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _YFElem = GetKeyAndProperValue(elem, "依附构件", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
                Continue For
            End If
            If flag_TopHeight = False Then
                If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                    flag_TopHeight = True
                    _TopHeight = ""
                End If
            End If
            If flag_BotHeight = False Then
                If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                    flag_BotHeight = True
                    _BotHeight = ""
                End If
            End If
            If flag_SCWidth = False Then
                If _SCWidth <> Val(GetKeyAndProperValue(elem, "伸出宽度", doc)) Then
                    flag_SCWidth = True
                    ' A mixed SCWidth becomes -9999, which the panel then shows in place of a
                    ' width.
                    _SCWidth = -9999
                End If
            End If
            If flag_TQDGrade = False Then
                ' When grades differ, the grade is blanked and locked read-only, so for a mixed
                ' selection the empty grade cannot be edited in the panel; nothing here sets it
                ' back to editable.
                If _TQDGrade <> GetKeyAndProperValue(elem, "强度", doc) Then
                    flag_TQDGrade = True
                    _TQDGrade = ""
                    Me.SetPropertyReadOnly(Me, "TQDGrade", True)
                End If
            End If
            If flag_PMPosition = False Then
                If _PMPosition <> GetKeyAndProperValue(elem, "平面位置", doc) Then
                    flag_PMPosition = True
                    _PMPosition = ""
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            ' YFElem and KSLevel follow the plain text rule: the first mismatch blanks them for
            ' good.
            If flag_YFElem = False Then
                If _YFElem <> GetKeyAndProperValue(elem, "依附构件", doc) Then
                    flag_YFElem = True
                    _YFElem = ""
                End If
            End If
            If flag_KSLevel = False Then
                If _KSLevel <> GetKeyAndProperValue(elem, "抗渗等级", doc) Then
                    flag_KSLevel = True
                    _KSLevel = ""
                End If
            End If
            index += 1
        Next
        ' Hide every known property, then re-show this kind's list; reversing the loops would
        ' leave all of them hidden.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next
        Dim pNeeadShows As String()
        ' SCWidth, TQDGrade, YFElem and KSLevel are shown only for this kind among the classes
        ' here; TQDGrade may already be read-only from the loop above.
        pNeeadShows = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "SCWidth", "TQDGrade", "YFElem", "PMPosition", "BeiZhu", "SSLC", "KSLevel"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
''' <summary>
''' Compares the height keys and the level keys (顶标高m and 底标高m) as independent text fields, so a
''' selection can agree on one pair and show blank on the other.
''' </summary>
Public Class PDataBaseZM
    Inherits PDataBase
    '类型参数：顶部高度；底部高度；顶部标高；底部标高、平面位置、备注、所属楼层；依附构件
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        ' The first element is the representative and the only source of the naming fields.
        Me.m_OneElem = elems(0)
        Dim flag_TopLevel As Boolean = False '顶标高
        Dim flag_BotLevel As Boolean = False '底标高
        Dim flag_TopHeight As Boolean = False '顶高度
        Dim flag_BotHeight As Boolean = False '底高度
        Dim flag_PMPosition As Boolean = False '平面位置
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False '所属楼层
        Dim flag_YFElem As Boolean = False '依附构件
        Dim index As Integer = 0
        For Each elem In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                ' TopLevel and BotLevel are seeded here as text, and are the only level values any
                ' class here reads.
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _YFElem = GetKeyAndProperValue(elem, "依附构件", doc)
                index += 1
                Continue For
            End If
            If flag_TopHeight = False Then
                If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                    flag_TopHeight = True
                    _TopHeight = ""
                End If
            End If
            If flag_BotHeight = False Then
                If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                    flag_BotHeight = True
                    _BotHeight = ""
                End If
            End If
            ' Unlike the other classes, the level flags are used here, so mixed levels are blanked
            ' just like mixed heights.
            If flag_TopLevel = False Then
                If _TopLevel <> GetKeyAndProperValue(elem, "顶标高m", doc) Then
                    flag_TopLevel = True
                    _TopLevel = ""
                End If
            End If
            If flag_BotLevel = False Then
                If _BotLevel <> GetKeyAndProperValue(elem, "底标高m", doc) Then
                    flag_BotLevel = True
                    _BotLevel = ""
                End If
            End If
            If flag_PMPosition = False Then
                If _PMPosition <> GetKeyAndProperValue(elem, "平面位置", doc) Then
                    flag_PMPosition = True
                    _PMPosition = ""
                End If
            End If
            If flag_BeiZhu = False Then
                If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                    flag_BeiZhu = True
                    _BeiZhu = ""
                End If
            End If
            If flag_SSLC = False Then
                If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                    flag_SSLC = True
                    _SSLC = ""
                End If
            End If
            ' YFElem is compared as text; if any element differs, the field shows as blank.
            If flag_YFElem = False Then
                If _YFElem <> GetKeyAndProperValue(elem, "依附构件", doc) Then
                    flag_YFElem = True
                    _YFElem = ""
                End If
            End If
            index += 1
        Next
        ' Hide everything first so that only the names listed below remain visible.
        For Each sFieldName In m_AllPNames
            Me.SetPropertyVisibility(Me, sFieldName, False)
        Next

        Dim pNeeadShows As String()
        ' This is the only list here that shows TopLevel and BotLevel together with the heights.
        pNeeadShows = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "YFElem", "PMPosition", "BeiZhu", "SSLC"}
        For Each sPName In pNeeadShows
            Me.SetPropertyVisibility(Me, sPName, True)
        Next
    End Sub
End Class
