' Builds one set of display values for a selection of Revit elements of a single kind. Each
' constructor stores doc and the first element, then reads named parameters from that first
' element. It then compares the same parameters on every later element and blanks any field whose
' values disagree, so a shown value is one the whole selection shares. One Boolean per compared
' field ensures that a field, once blanked, is never looked up again. After the scan, every name
' in m_AllPNames is hidden and only the names listed for that kind are shown again, so the hide
' loop must run before the show loop.
Imports Autodesk.Revit.DB

''' <summary>
''' Summarises the "顶高度mm", "底高度mm", "防水层材料", "备注", "所属楼层" and "是否为轮廓编辑" parameters across the
''' selection, and ends with nine visible names.
''' </summary>
Public Class PDataWQFS
    Inherits PDataBase
    ''' <summary>
    ''' The list must not be empty: elems(0) on an empty List(Of Element) throws
    ''' ArgumentOutOfRangeException before any field is set.
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        ' m_OneElem keeps the first element only, and the loop below reads that same element again
        ' on its first pass.
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim TopHeightDiff As Boolean = False
        Dim BotHeightDiff As Boolean = False
        Dim FSCMaterialDiff As Boolean = False
        Dim BeiZhuDiff As Boolean = False
        Dim SSLCDiff As Boolean = False
        Dim BYXWallDiff As Boolean = False

        ' nIndex only separates the first pass, which fills every field, from the later passes,
        ' which only compare.
        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                ' Class, family name and family type come from the first element alone and are
                ' never compared, so a mixed selection still shows the first element's names.
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _FSCMaterial = GetKeyAndProperValue(elem, "防水层材料", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(elem, "是否为轮廓编辑", doc)
                nIndex += 1
            Else
                ' Once a field's flag is True its key is no longer looked up. This freezes the
                ' blank, so a later element that matches the first again cannot restore the value,
                ' and it also saves the remaining lookups.
                If Not TopHeightDiff Then
                    ' Worked example with top heights "3000", "3000", "2800" and "3000": the
                    ' second matches, the third differs, so _TopHeight becomes "" and
                    ' TopHeightDiff is set, and the fourth is not read at all. A blank result
                    ' therefore means either that the values differ or that the first element's
                    ' value was itself empty.
                    If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                        TopHeightDiff = True
                        _TopHeight = ""
                    End If
                End If

                If Not BotHeightDiff Then
                    If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                        BotHeightDiff = True
                        _BotHeight = ""
                    End If
                End If

                If Not FSCMaterialDiff Then
                    If _FSCMaterial <> GetKeyAndProperValue(elem, "防水层材料", doc) Then
                        FSCMaterialDiff = True
                        _FSCMaterial = ""
                    End If
                End If

                If Not BeiZhuDiff Then
                    If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                        BeiZhuDiff = True
                        _BeiZhu = ""
                    End If
                End If

                If Not SSLCDiff Then
                    If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        SSLCDiff = True
                        _SSLC = ""
                    End If
                End If

                ' The check is plain string inequality on what GetKeyAndProperValue returns, so
                ' text that differs only in formatting counts as a mismatch.
                If Not BYXWallDiff Then
                    If _BYXWall <> GetKeyAndProperValue(elem, "是否为轮廓编辑", doc) Then
                        BYXWallDiff = True
                        _BYXWall = ""
                    End If
                End If

                nIndex += 1
            End If
        Next

        ' Hide everything named in m_AllPNames first, then re-show only this kind's names; the
        ' show loop has to run last so its names win over the blanket hide.
        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        Dim aryNames As String()
        ' Names are passed as plain strings, so a renamed property has to be renamed in this list
        ' too.
        aryNames = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "FSCMaterial",
                                "BeiZhu", "SSLC", "BYXWall"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next

    End Sub
End Class

''' <summary>
''' Summarises section type, "顶高度mm", "顶标高m", "强度", "备注", "所属楼层" and "抗渗等级" across the selection. An
''' empty elems list throws at elems(0).
''' </summary>
Public Class PDataHJD
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim JMTypeDiff As Boolean = False
        Dim TopHeightDiff As Boolean = False
        Dim TopLevelDiff As Boolean = False
        Dim TQDGradeDiff As Boolean = False
        Dim BeiZhuDiff As Boolean = False
        Dim SSLCDiff As Boolean = False
        Dim KSLevelDiff As Boolean = False

        Dim nIndex As Integer = 0
        ' Here nIndex is incremented only on the first pass, which is enough because the counter
        ' is only ever tested against 0.
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                ' An element without a type returns an invalid id whose IntegerValue is -1, and
                ' for it the category name is shown instead of the "构件名称" parameter. OrElse
                ' short-circuits, so IntegerValue is not read when GetTypeId returns Nothing. Only
                ' the first element goes through this branch, because the family name is never
                ' compared.
                If elem.GetTypeId() Is Nothing OrElse elem.GetTypeId().IntegerValue = -1 Then
                    _FamilyName = elem.Category.Name
                Else
                    _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                End If
                _JMType = GetKeyAndProperValue(elem, "截面类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                nIndex += 1
            Else
                If Not JMTypeDiff Then
                    If _JMType <> GetKeyAndProperValue(elem, "截面类型", doc) Then
                        JMTypeDiff = True
                        _JMType = ""
                    End If
                End If

                If Not TopHeightDiff Then
                    If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                        TopHeightDiff = True
                        _TopHeight = ""
                    End If
                End If

                If Not TopLevelDiff Then
                    If _TopLevel <> GetKeyAndProperValue(elem, "顶标高m", doc) Then
                        TopLevelDiff = True
                        _TopLevel = ""
                    End If
                End If

                If Not TQDGradeDiff Then
                    If _TQDGrade <> GetKeyAndProperValue(elem, "强度", doc) Then
                        TQDGradeDiff = True
                        _TQDGrade = ""
                        ' A mixed strength is also marked read-only on this object. The flag keeps
                        ' this to at most one call, and nothing in the constructor sets it back.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If

                If Not BeiZhuDiff Then
                    If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                        BeiZhuDiff = True
                        _BeiZhu = ""
                    End If
                End If

                If Not SSLCDiff Then
                    If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        SSLCDiff = True
                        _SSLC = ""
                    End If
                End If
                ' A mixed "抗渗等级" is blanked like the other fields but, unlike strength, is not
                ' marked read-only.
                If Not KSLevelDiff Then
                    If _KSLevel <> GetKeyAndProperValue(elem, "抗渗等级", doc) Then
                        KSLevelDiff = True
                        _KSLevel = ""
                    End If
                End If
            End If
        Next

        ' Same hide-all-then-show order as in PDataWQFS.
        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        ' Nine names are shown; FamilyType stays hidden for this kind, and JMType and TopLevel are
        ' shown only here.
        Dim aryNames As String() = {"ClassName", "FamilyName", "JMType", "TopHeight", "TopLevel",
                                "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class

'梁加腋
Public Class PDataLJY
    Inherits PDataBase
    ''' <summary>
    ''' Runs the same first-element-then-compare scan over "模板支撑底高度", "强度", "加腋类型", "备注", "所属楼层" and
    ''' "抗渗等级". Class and family name come from the first element only, and an empty list throws at
    ''' elems(0).
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim MBZCBotHeightDiff As Boolean = False
        Dim TQDGradeDiff As Boolean = False
        Dim JYTypeDiff As Boolean = False
        Dim BeiZhuDiff As Boolean = False
        Dim SSLCDiff As Boolean = False
        Dim KSLevelDiff As Boolean = False

        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _MBZCBotHeight = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _JYType = GetKeyAndProperValue(elem, "加腋类型", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                nIndex += 1
            Else
                If Not MBZCBotHeightDiff Then
                    If _MBZCBotHeight <> GetKeyAndProperValue(elem, "模板支撑底高度", doc) Then
                        MBZCBotHeightDiff = True
                        _MBZCBotHeight = ""
                    End If
                End If

                If Not TQDGradeDiff Then
                    If _TQDGrade <> GetKeyAndProperValue(elem, "强度", doc) Then
                        TQDGradeDiff = True
                        _TQDGrade = ""
                        ' As in PDataHJD, a strength that differs within the selection is blanked
                        ' and marked read-only at the first mismatch.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If

                If Not JYTypeDiff Then
                    If _JYType <> GetKeyAndProperValue(elem, "加腋类型", doc) Then
                        JYTypeDiff = True
                        _JYType = ""
                    End If
                End If

                If Not BeiZhuDiff Then
                    If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                        BeiZhuDiff = True
                        _BeiZhu = ""
                    End If
                End If

                If Not SSLCDiff Then
                    If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        SSLCDiff = True
                        _SSLC = ""
                    End If
                End If
                If Not KSLevelDiff Then
                    If _KSLevel <> GetKeyAndProperValue(elem, "抗渗等级", doc) Then
                        KSLevelDiff = True
                        _KSLevel = ""
                    End If
                End If

                nIndex += 1
            End If
        Next

        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        ' Eight names are shown; MBZCBotHeight and JYType appear in no other list in this file.
        Dim aryNames As String() = {"ClassName", "FamilyName", "MBZCBotHeight", "TQDGrade", "JYType",
                                "BeiZhu", "SSLC", "KSLevel"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next

    End Sub
End Class

''' <summary>
''' Summarises brand, model, "参数要求", "质保期", "所属楼层" and "使用区域". Which of them become visible depends
''' on the first element's class name, which is decided after the scan.
''' </summary>
Public Class PDataDQ
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim GSLCDiff As Boolean = False
        Dim MakerDiff As Boolean = False
        Dim ModelNumberDiff As Boolean = False
        Dim ParaRequirDiff As Boolean = False
        Dim ExpDataDiff As Boolean = False
        Dim UsingZonesDiff As Boolean = False

        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                ' The floor comes from the same "所属楼层" key that the earlier classes store in
                ' _SSLC, but here it goes into _GSLC, and the name lists below use "GSLC" to
                ' match.
                _GSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _Maker = GetKeyAndProperValue(elem, "品牌", doc)
                _ModelNumber = GetKeyAndProperValue(elem, "型号", doc)
                _ParaRequir = GetKeyAndProperValue(elem, "参数要求", doc)
                _ExpData = GetKeyAndProperValue(elem, "质保期", doc)
                _UsingZones = GetKeyAndProperValue(elem, "使用区域", doc)
                nIndex += 1
            Else
                ' The compare order differs from the read order above. This has no effect, because
                ' each field is checked only against its own first value.
                If Not MakerDiff Then
                    If _Maker <> GetKeyAndProperValue(elem, "品牌", doc) Then
                        MakerDiff = True
                        _Maker = ""
                    End If
                End If

                If Not ModelNumberDiff Then
                    If _ModelNumber <> GetKeyAndProperValue(elem, "型号", doc) Then
                        ModelNumberDiff = True
                        _ModelNumber = ""
                    End If
                End If
                If Not ParaRequirDiff Then
                    If _ParaRequir <> GetKeyAndProperValue(elem, "参数要求", doc) Then
                        ParaRequirDiff = True
                        _ParaRequir = ""
                    End If
                End If
                If Not ExpDataDiff Then
                    If _ExpData <> GetKeyAndProperValue(elem, "质保期", doc) Then
                        ExpDataDiff = True
                        _ExpData = ""
                    End If
                End If

                If Not GSLCDiff Then
                    If _GSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        GSLCDiff = True
                        _GSLC = ""
                    End If
                End If

                If Not UsingZonesDiff Then
                    If _UsingZones <> GetKeyAndProperValue(elem, "使用区域", doc) Then
                        UsingZonesDiff = True
                        _UsingZones = ""
                    End If
                End If


                nIndex += 1
            End If
        Next

        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        ' Starts as Nothing, and both branches below assign it, so the show loop always receives
        ' an array.
        Dim aryNames As String() = Nothing
        ' The choice rests only on the first element's _ClassName. "电器辅材" leaves four visible
        ' names (class, family, floor, usage area), and any other value leaves eight. Maker,
        ' ModelNumber, ParaRequir and ExpData are computed in both cases and are only hidden in
        ' the first.
        If _ClassName = "电器辅材" Then
            aryNames = {"ClassName", "FamilyName", "GSLC", "UsingZones"}
        Else
            aryNames = {"ClassName", "FamilyName", "GSLC", "Maker", "ModelNumber", "ParaRequir", "ExpData", "UsingZones"}
        End If

        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class

''' <summary>
''' Summarises "选型编号", "使用位置", "效果质感", "规格", "做法明细" and "所属楼层". All eight gathered values, class and
''' family name included, end up visible.
''' </summary>
Public Class PDataJJ
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim GSLCDiff As Boolean = False
        Dim UserLocationDiff As Boolean = False
        Dim XGZGDiff As Boolean = False
        Dim XXBHDiff As Boolean = False
        Dim NormsDiff As Boolean = False
        Dim ZFMXDiff As Boolean = False

        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _GSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _XXBH = GetKeyAndProperValue(elem, "选型编号", doc)
                _UserLocation = GetKeyAndProperValue(elem, "使用位置", doc)
                _XGZG = GetKeyAndProperValue(elem, "效果质感", doc)
                _Norms = GetKeyAndProperValue(elem, "规格", doc)
                _ZFMX = GetKeyAndProperValue(elem, "做法明细", doc)
                nIndex += 1
            Else
                ' Each field has its own flag and value, so these blocks are independent and can
                ' be reordered without changing the result.
                If Not XXBHDiff Then
                    If _XXBH <> GetKeyAndProperValue(elem, "选型编号", doc) Then
                        XXBHDiff = True
                        _XXBH = ""
                    End If
                End If
                If Not UserLocationDiff Then
                    If _UserLocation <> GetKeyAndProperValue(elem, "使用位置", doc) Then
                        UserLocationDiff = True
                        _UserLocation = ""
                    End If
                End If
                If Not XGZGDiff Then
                    If _XGZG <> GetKeyAndProperValue(elem, "效果质感", doc) Then
                        XGZGDiff = True
                        _XGZG = ""
                    End If
                End If
                If Not NormsDiff Then
                    If _Norms <> GetKeyAndProperValue(elem, "规格", doc) Then
                        NormsDiff = True
                        _Norms = ""
                    End If
                End If

                If Not GSLCDiff Then
                    If _GSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        GSLCDiff = True
                        _GSLC = ""
                    End If
                End If

                If Not ZFMXDiff Then
                    If _ZFMX <> GetKeyAndProperValue(elem, "做法明细", doc) Then
                        ZFMXDiff = True
                        _ZFMX = ""
                    End If
                End If

                nIndex += 1
            End If
        Next

        ' Same hide-all-then-show order; none of this class's names are conditional.
        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        Dim aryNames As String()
        aryNames = {"ClassName", "FamilyName", "GSLC", "XXBH", "UserLocation", "XGZG", "Norms", "ZFMX"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class

''' <summary>
''' Summarises "窗洞尺寸", "使用位置", "褶皱系数", "材质", "所属楼层", "延伸高度", "窗帘辅料延伸宽度" and "轨道延伸宽度". Ten names end
''' up visible, the most of any kind in this file.
''' </summary>
Public Class PDataCL
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim GSLCDiff As Boolean = False
        Dim HoleSizeDiff As Boolean = False
        Dim UserLocationDiff As Boolean = False
        Dim QTZCZDiff As Boolean = False
        Dim ExtendHDiff As Boolean = False
        Dim ExtendBDiff As Boolean = False
        Dim GdExtendBDiff As Boolean = False
        Dim ZZXSDiff As Boolean = False

        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _GSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _HoleSize = GetKeyAndProperValue(elem, "窗洞尺寸", doc)
                _UserLocation = GetKeyAndProperValue(elem, "使用位置", doc)
                _ZZXS = GetKeyAndProperValue(elem, "褶皱系数", doc)
                _QTZCZ = GetKeyAndProperValue(elem, "材质", doc)
                _ExtendH = GetKeyAndProperValue(elem, "延伸高度", doc)
                _GdExtendB = GetKeyAndProperValue(elem, "轨道延伸宽度", doc)
                _ExtendB = GetKeyAndProperValue(elem, "窗帘辅料延伸宽度", doc)
                nIndex += 1
            Else
                If Not HoleSizeDiff Then
                    If _HoleSize <> GetKeyAndProperValue(elem, "窗洞尺寸", doc) Then
                        HoleSizeDiff = True
                        _HoleSize = ""
                    End If
                End If

                If Not UserLocationDiff Then
                    If _UserLocation <> GetKeyAndProperValue(elem, "使用位置", doc) Then
                        UserLocationDiff = True
                        _UserLocation = ""
                    End If
                End If

                If Not ZZXSDiff Then
                    ' For "褶皱系数", later elements are looked up through their type element, fetched
                    ' with doc.GetElement on the element's type id. The same route is used below
                    ' for "延伸高度", "窗帘辅料延伸宽度" and "轨道延伸宽度".
                    If _ZZXS <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId()), "褶皱系数", doc) Then
                        ZZXSDiff = True
                        _ZZXS = ""
                    End If
                End If

                If Not QTZCZDiff Then
                    If _QTZCZ <> GetKeyAndProperValue(elem, "材质", doc) Then
                        QTZCZDiff = True
                        _QTZCZ = ""
                    End If
                End If

                If Not GSLCDiff Then
                    If _GSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        GSLCDiff = True
                        _GSLC = ""
                    End If
                End If

                If Not ExtendHDiff Then
                    If _ExtendH <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId()), "延伸高度", doc) Then
                        ExtendHDiff = True
                        _ExtendH = ""
                    End If
                End If
                If Not ExtendBDiff Then
                    If _ExtendB <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId()), "窗帘辅料延伸宽度", doc) Then
                        ExtendBDiff = True
                        _ExtendB = ""
                    End If
                End If
                If Not GdExtendBDiff Then
                    If _GdExtendB <> GetKeyAndProperValue(doc.GetElement(elem.GetTypeId()), "轨道延伸宽度", doc) Then
                        GdExtendBDiff = True
                        _GdExtendB = ""
                    End If
                End If

                nIndex += 1
            End If
        Next

        ' Same hide-all-then-show order as the other classes.
        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        Dim aryNames As String()
        aryNames = {"ClassName", "FamilyName", "GSLC", "HoleSize", "UserLocation", "ZZXS", "QTZCZ", "ExtendH", "ExtendB", "GdExtendB"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class
''' <summary>
''' Summarises "编号", "使用位置", "品名", "参数要求" and "所属楼层" across the selection, and ends with seven
''' visible names.
''' </summary>
Public Class PDataLocal
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim GSLCDiff As Boolean = False
        Dim UserLocationDiff As Boolean = False
        Dim LocalNumberDiff As Boolean = False
        Dim LocalNameDiff As Boolean = False
        Dim ParaRequirDiff As Boolean = False

        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _GSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _LocalNumber = GetKeyAndProperValue(elem, "编号", doc)
                _UserLocation = GetKeyAndProperValue(elem, "使用位置", doc)
                _LocalName = GetKeyAndProperValue(elem, "品名", doc)
                _ParaRequir = GetKeyAndProperValue(elem, "参数要求", doc)
                nIndex += 1
            Else
                If Not LocalNumberDiff Then
                    If _LocalNumber <> GetKeyAndProperValue(elem, "编号", doc) Then
                        LocalNumberDiff = True
                        _LocalNumber = ""
                    End If
                End If

                If Not UserLocationDiff Then
                    If _UserLocation <> GetKeyAndProperValue(elem, "使用位置", doc) Then
                        UserLocationDiff = True
                        _UserLocation = ""
                    End If
                End If
                If Not LocalNameDiff Then
                    If _LocalName <> GetKeyAndProperValue(elem, "品名", doc) Then
                        LocalNameDiff = True
                        _LocalName = ""
                    End If
                End If
                If Not ParaRequirDiff Then
                    If _ParaRequir <> GetKeyAndProperValue(elem, "参数要求", doc) Then
                        ParaRequirDiff = True
                        _ParaRequir = ""
                    End If
                End If

                If Not GSLCDiff Then
                    If _GSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        GSLCDiff = True
                        _GSLC = ""
                    End If
                End If
                nIndex += 1
            End If
        Next

        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        Dim aryNames As String()
        aryNames = {"ClassName", "FamilyName", "GSLC", "LocalNumber", "UserLocation", "LocalName", "ParaRequir"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class

'边节点
Public Class PDataSlabEdge
    Inherits PDataBase
    ''' <summary>
    ''' Besides class and family name, the only compared parameter is "所属构件". It follows the same
    ''' blank-on-mismatch rule, and an empty list throws at elems(0).
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        MyBase.New
        Me.doc = doc
        m_OneElem = elems(0)
        '先获取第一个构件的属性
        Dim GJDiff As Boolean = False
        Dim nIndex As Integer = 0
        For Each elem As Element In elems
            If nIndex = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _SSGJ = GetKeyAndProperValue(elem, "所属构件", doc)
                nIndex += 1
            Else
                ' A single flag covers the one compared field, so _SSGJ is blanked at the first
                ' element whose "所属构件" differs from the first element's.
                If Not GJDiff Then
                    If _SSGJ <> GetKeyAndProperValue(elem, "所属构件", doc) Then
                        GJDiff = True
                        _SSGJ = ""
                    End If
                End If
                nIndex += 1
            End If
        Next

        For Each strPName As String In m_AllPNames
            SetPropertyVisibility(Me, strPName, False)
        Next
        Dim aryNames As String()
        ' Only class and family name are re-shown for this kind; every other name in m_AllPNames
        ' stays hidden by the loop above.
        aryNames = {"ClassName", "FamilyName"}
        For Each strPName As String In aryNames
            SetPropertyVisibility(Me, strPName, True)
        Next
    End Sub
End Class
