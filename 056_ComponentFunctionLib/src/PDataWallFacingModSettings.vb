' Gathers parameter values from a selection of Revit elements into property-panel data objects,
' one class per decoration kind, each inheriting PDataBase. Each constructor reads every parameter
' from the first element through PDataBase.GetKeyAndProperValue, then compares later elements
' against it and blanks any field on which they disagree. Only a field on which the whole
' selection agrees keeps a value. It then hides every name in m_AllPNames and re-shows the names
' that apply to its kind. Most constructors also assign the shared EnumData.ZFMS_T, so that value
' follows whichever of them ran last.
Imports Autodesk.Revit.DB

''' <summary>
''' 装饰灰线 
''' </summary>
Public Class PDataWMDecorate
    Inherits PDataBase
    ''' <summary>
    ''' Requires at least one element, and all elements should be of the same kind, because every
    ''' parameter key is read from each one. The base members doc and m_OneElem are set first so
    ''' that the reads and visibility calls below can rely on them.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' Indexing an empty list throws ArgumentOutOfRangeException before any field is filled.
        ' m_OneElem keeps only the first element as the representative.
        m_OneElem = elems(0)

        ' Each flag starts False and becomes True at the first element that differs. From then on,
        ' that parameter is neither read nor compared for the rest of the loop. The flags declared
        ' but never tested below play no part in the result.
        Dim m_TopLevelSame As Boolean = False 'Top标高是否一致
        Dim m_TopHeightSame As Boolean = False '高度mm
        Dim m_BotLevelSame As Boolean = False 'Bot标高是否一致
        Dim m_BotHeightSame As Boolean = False '高度mm
        Dim m_JQHeightSame As Boolean = False '卷起高度
        Dim m_ZFDescribSame As Boolean = False '做法描述是否一致
        Dim m_BeiZhuSame As Boolean = False '备注是否一致
        Dim m_SSLCSame As Boolean = False '所属楼层是否一致
        ' This shared value is written before the loop runs, so it is set even when the selection
        ' holds only one element.
        EnumData.ZFMS_T = "屋面装饰"
        ' dataIndex only separates the first element, which fills the fields, from the rest, which
        ' are compared against them.
        Dim dataIndex As Integer = 0
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                ' TopHeight and TopLevel are filled from the keys "底高度mm" and "底标高m". Later
                ' comparisons use those same keys, so the agreement check stays consistent.
                Me._TopHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc)
                Me._TopLevel = PDataBase.GetKeyAndProperValue(e, "底标高m", doc)
                Me._JQHeight = PDataBase.GetKeyAndProperValue(e, "卷起高度", doc)
                Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                dataIndex += 1
            Else
                If Not m_TopHeightSame Then
                    ' Example: heights "100", "100", "120". The second element matches and leaves
                    ' "100". The third differs, so the field becomes "" and the flag is set. A
                    ' fourth element with "100" would not restore the value, because it is no
                    ' longer read.
                    If _TopHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc) Then
                    Else
                        m_TopHeightSame = True
                        Me._TopHeight = ""
                    End If
                End If
                If Not m_TopLevelSame Then
                    ' An empty "" marks a field on which the selection is mixed. It is the value
                    ' the panel then receives for TopLevel.
                    If Me._TopLevel = PDataBase.GetKeyAndProperValue(e, "底标高m", doc) Then
                    Else
                        m_TopLevelSame = True
                        Me._TopLevel = ""
                    End If
                End If

                If Not m_JQHeightSame Then
                    If _JQHeight = PDataBase.GetKeyAndProperValue(e, "卷起高度", doc) Then
                    Else
                        m_JQHeightSame = True
                        Me._JQHeight = ""
                    End If
                End If
                If Not m_ZFDescribSame Then
                    If Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc) Then
                    Else
                        m_ZFDescribSame = True
                        Me._ZFDescrib = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If

                dataIndex += 1
            End If
        Next
        ' Hiding everything first and then showing the list leaves exactly the listed names
        ' visible. Reversing the two loops would hide them all.
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        ' These are property names without the leading underscore of the fields filled above.
        ' Visibility is switched by name.
        Dim allProperty() As String = { _
            "ClassName", "FamilyName", "FamilyType", "TopHeight", "TopLevel", "ZFDescrib", "BeiZhu", "SSLC" _
            }
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
        ' Read-only is a separate setting from visibility. These two names are locked here, but
        ' this constructor never fills them.
        SetPropertyReadOnly(Me, "BotHeight", True)
        SetPropertyReadOnly(Me, "BotLevel", True)
    End Sub
End Class

''' <summary>
''' 墙裙
''' </summary>
Public Class PDataWMQJ
    Inherits PDataBase
    ''' <summary>
    ''' Same fill-then-compare scheme as the other constructors. It does not assign EnumData.ZFMS_T,
    ''' so that shared value stays as whatever earlier code set.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' An empty elems list throws here. m_OneElem is the first element.
        m_OneElem = elems(0)

        ' Each flag turns True on the first mismatch for its parameter and stops further reads of
        ' that key.
        Dim m_HeightSame As Boolean = False '高度是否一致
        Dim m_BeiZhuSame As Boolean = False '备注是否一致
        Dim m_SSLCSame As Boolean = False '所属楼层是否一致
        Dim m_BYXWallSame As Boolean = False '是否为轮廓编辑是否一致
        Dim dataIndex As Integer = 0
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                Me._Height = PDataBase.GetKeyAndProperValue(e, "高度mm", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                ' The "是否为轮廓编辑" value is stored as returned and compared as a value, not
                ' interpreted.
                Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc)
                dataIndex += 1
            Else

                If Not m_HeightSame Then
                    ' Example: two elements with "高度mm" 300 and 300 keep 300, while 300 and 250
                    ' blank the field to "".
                    If Me._Height = PDataBase.GetKeyAndProperValue(e, "高度mm", doc) Then
                    Else
                        m_HeightSame = True
                        Me._Height = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If
                If Not m_BYXWallSame Then
                    If Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc) Then
                    Else
                        m_BYXWallSame = True
                        Me._BYXWall = ""
                    End If
                End If
                dataIndex += 1
            End If
        Next
        ' All names in m_AllPNames are hidden before the listed ones are shown, so any property
        ' not named in the list stays hidden.
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        Dim allProperty() As String = {
            "ClassName", "FamilyName", "FamilyType",
            "Height", "BeiZhu", "SSLC", "BYXWall"
            }
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
    End Sub
End Class
''' <summary>
''' 踢脚线
''' </summary>
Public Class PDataTJLine
    Inherits PDataBase
    ''' <summary>
    ''' Fills the same common fields as the other kinds, plus a thickness taken from each element's
    ''' type rather than from the element itself.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' Throws on an empty list. Only the first element is kept in m_OneElem.
        m_OneElem = elems(0)

        Dim m_HeightSame As Boolean = False
        Dim m_ZFDescribSame As Boolean = False
        Dim m_BeiZhuSame As Boolean = False
        Dim m_SSLCSame As Boolean = False
        Dim m_BYXWallSame As Boolean = False
        Dim m_wallhdsame As Boolean = False
        Dim dataIndex As Integer = 0
        ' Set before the loop and shared with the other constructors, which overwrite it with
        ' their own value.
        EnumData.ZFMS_T = "房间装饰"
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                Me._Height = PDataBase.GetKeyAndProperValue(e, "高度mm", doc)
                Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc)
                ' Thickness is read from the element returned by doc.GetElement(e.GetTypeId). So
                ' two instances of one type always agree, and different types agree only when
                ' their "厚度" values match.
                Me._WallHD = PDataBase.GetKeyAndProperValue(doc.GetElement(e.GetTypeId), "厚度", doc)

                dataIndex += 1
            Else
                ' Each comparison re-reads the parameter from the current element and runs only
                ' while its flag is still False.
                If Not m_HeightSame Then
                    If Me._Height = PDataBase.GetKeyAndProperValue(e, "高度mm", doc) Then
                    Else
                        m_HeightSame = True
                        Me._Height = ""
                    End If
                End If
                If Not m_ZFDescribSame Then
                    If Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc) Then
                    Else
                        m_ZFDescribSame = True
                        Me._ZFDescrib = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If
                If Not m_BYXWallSame Then
                    If Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc) Then
                    Else
                        m_BYXWallSame = True
                        Me._BYXWall = ""
                    End If
                End If
                If Not m_wallhdsame Then
                    ' The type lookup is repeated for every later element until the first
                    ' thickness mismatch, after which it is skipped.
                    If Me._WallHD = PDataBase.GetKeyAndProperValue(doc.GetElement(e.GetTypeId), "厚度", doc) Then
                    Else
                        m_wallhdsame = True
                        Me._WallHD = ""
                    End If
                End If


                ' The counter is only advanced here, so every element after the first takes the
                ' comparison branch.
                dataIndex += 1
            End If
        Next
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        ' WallHD is shown alongside the instance parameters, even though its value comes from the
        ' element types.
        Dim allProperty() As String = {
            "ClassName", "FamilyName", "FamilyType",
            "WallHD",
            "Height", "ZFDescrib", "BeiZhu", "SSLC", "BYXWall"
            }
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
    End Sub
End Class
''' <summary>
''' 天棚
''' </summary>
Public Class PDataTP
    Inherits PDataBase
    ''' <summary>
    ''' Collects ceiling-related heights, the method description, thickness and the "是否单独粉刷"
    ''' setting. Every value is read from the element instances.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' Throws on an empty list before any field is read.
        m_OneElem = elems(0)

        ' Flags turn True on the first disagreement and block further reads of that parameter.
        Dim m_MHeightSame As Boolean = False
        Dim m_TpDDHeightSame As Boolean = False
        Dim m_ZCDBotHeightSame As Boolean = False
        Dim m_ZFDescribSame As Boolean = False
        Dim m_BeiZhuSame As Boolean = False
        Dim m_SSLCSame As Boolean = False
        Dim m_WallHDSame As Boolean = False
        Dim m_BDDFSSame As Boolean = False
        Dim dataIndex As Integer = 0
        EnumData.ZFMS_T = "房间装饰"
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                Me._MHeight = PDataBase.GetKeyAndProperValue(e, "面高度mm", doc)
                Me._TPDDHeight = PDataBase.GetKeyAndProperValue(e, "天棚吊顶高度", doc)
                Me._ZCDBotHeight = PDataBase.GetKeyAndProperValue(e, "支撑点底高度", doc)
                Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                ' Unlike PDataTJLine and PDataDecorateWall, "厚度" is read from the instance e, not
                ' from its type.
                Me._WallHD = PDataBase.GetKeyAndProperValue(e, "厚度", doc)
                Me._BDDFS = PDataBase.GetKeyAndProperValue(e, "是否单独粉刷", doc)
                dataIndex += 1
            Else
                If Not m_MHeightSame Then
                    If Me._MHeight = PDataBase.GetKeyAndProperValue(e, "面高度mm", doc) Then
                    Else
                        m_MHeightSame = True
                        Me._MHeight = ""
                    End If
                End If
                If Not m_TpDDHeightSame Then
                    If Me._TPDDHeight = PDataBase.GetKeyAndProperValue(e, "天棚吊顶高度", doc) Then
                    Else
                        m_TpDDHeightSame = True
                        Me._TPDDHeight = ""
                    End If
                End If
                If Not m_ZCDBotHeightSame Then
                    ' ZCDBotHeight is compared the same way as the other fields, but its mixed
                    ' marker differs below.
                    If Me._ZCDBotHeight = PDataBase.GetKeyAndProperValue(e, "支撑点底高度", doc) Then
                    Else
                        m_ZCDBotHeightSame = True
                        ' A mismatch here stores -9999 instead of "", so mixed support-point
                        ' heights show that number rather than an empty field.
                        Me._ZCDBotHeight = -9999
                    End If
                End If
                If Not m_ZFDescribSame Then
                    If Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc) Then
                    Else
                        m_ZFDescribSame = True
                        Me._ZFDescrib = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If
                If Not m_WallHDSame Then
                    If Me._WallHD = PDataBase.GetKeyAndProperValue(e, "厚度", doc) Then
                    Else
                        m_WallHDSame = True
                        Me._WallHD = ""
                    End If
                End If
                If Not m_BDDFSSame Then
                    ' Example: "是否单独粉刷" values differing between the first and second elements
                    ' blank _BDDFS at the second, and the value is not read again.
                    If Me._BDDFS = PDataBase.GetKeyAndProperValue(e, "是否单独粉刷", doc) Then
                    Else
                        m_BDDFSSame = True
                        Me._BDDFS = ""
                    End If
                End If
                dataIndex += 1
            End If
        Next
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        ' Eleven names stay visible for this kind, covering every field filled in the loop.
        Dim allProperty() As String = { _
            "ClassName", "FamilyName", "FamilyType", _
            "MHeight", "TPDDHeight", "ZCDBotHeight", _
             "ZFDescrib", "WallHD", "BDDFS", "BeiZhu", "SSLC" _
            }
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
    End Sub
End Class
''' <summary>
''' 楼地面
''' </summary>
Public Class PDataLDM
    Inherits PDataBase
    ''' <summary>
    ''' Fills the floor fields, including "垫层", "回填土", "卷起高度" and "底高度mm", from the first element
    ''' and blanks each one where later elements differ.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' Throws on an empty list. m_OneElem is the first element.
        m_OneElem = elems(0)

        Dim m_MHeightSame As Boolean = False
        Dim m_DCHDSame As Boolean = False
        Dim m_HTTHeightSame As Boolean = False
        Dim m_JQHeightSame As Boolean = False
        Dim m_ZFDescribSame As Boolean = False
        Dim m_BeiZhuSame As Boolean = False
        Dim m_SSLCSame As Boolean = False
        Dim m_BotHeightSame As Boolean = False
        Dim dataIndex As Integer = 0
        ' Overwrites the shared EnumData.ZFMS_T with the same value that PDataTJLine and PDataTP
        ' use.
        EnumData.ZFMS_T = "房间装饰"
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                Me._MHeight = PDataBase.GetKeyAndProperValue(e, "面高度mm", doc)
                ' "垫层" fills _DCHD and "回填土" fills _HTTHeight. The comparisons below use the same
                ' key pairs.
                Me._DCHD = PDataBase.GetKeyAndProperValue(e, "垫层", doc)
                Me._HTTHeight = PDataBase.GetKeyAndProperValue(e, "回填土", doc)
                Me._JQHeight = PDataBase.GetKeyAndProperValue(e, "卷起高度", doc)
                Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                ' BotHeight comes from "底高度mm" and is compared last, in the same way as the
                ' others.
                Me._BotHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc)
                dataIndex += 1
            Else
                If Not m_MHeightSame Then
                    If Me._MHeight = PDataBase.GetKeyAndProperValue(e, "面高度mm", doc) Then
                    Else
                        m_MHeightSame = True
                        Me._MHeight = ""
                    End If
                End If
                If Not m_DCHDSame Then
                    If Me._DCHD = PDataBase.GetKeyAndProperValue(e, "垫层", doc) Then
                    Else
                        m_DCHDSame = True
                        Me._DCHD = ""
                    End If
                End If
                If Not m_HTTHeightSame Then
                    If Me._HTTHeight = PDataBase.GetKeyAndProperValue(e, "回填土", doc) Then
                    Else
                        m_HTTHeightSame = True
                        Me._HTTHeight = ""
                    End If
                End If
                If Not m_JQHeightSame Then
                    If Me._JQHeight = PDataBase.GetKeyAndProperValue(e, "卷起高度", doc) Then
                    Else
                        m_JQHeightSame = True
                        Me._JQHeight = ""
                    End If
                End If
                If Not m_ZFDescribSame Then
                    If Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc) Then
                    Else
                        m_ZFDescribSame = True
                        Me._ZFDescrib = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If
                If Not m_BotHeightSame Then
                    ' Example: bottom heights "0", "0", "-50". The field becomes "" at the third
                    ' element.
                    If Me._BotHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc) Then
                    Else
                        m_BotHeightSame = True
                        Me._BotHeight = ""
                    End If
                End If
                dataIndex += 1
            End If
        Next
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        ' Visibility is set by property name. Names missing from this list remain hidden after the
        ' loop above.
        Dim allProperty() As String = { _
            "ClassName", "FamilyName", "FamilyType", _
            "BotHeight", "DCHD", "HTTHeight", "JQHeight", _
             "ZFDescrib", "BeiZhu", "SSLC" _
            }
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
    End Sub
End Class

''' <summary>
''' 依附墙
''' </summary>
Public Class PDataDecorateWall
    Inherits PDataBase
    ''' <summary>
    ''' Fills wall-face fields for a mixed or uniform selection. It then picks which fields to show
    ''' from the first element's "构件类型" value.
    ''' </summary>
    Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' Throws on an empty list before any reading.
        m_OneElem = elems(0)

        ' Each flag turns True at the first mismatch and stops reading that key. A flag that is
        ' never tested has no effect.
        Dim m_YFQTMaterialSame As Boolean = False
        Dim m_BWJCSame As Boolean = False
        Dim m_MHeightSame As Boolean = False
        Dim m_TopHeightSame As Boolean = False
        Dim m_BotHeightSame As Boolean = False
        Dim m_DDGDSame As Boolean = False
        Dim m_ZFDescribSame As Boolean = False

        Dim m_BeiZhuSame As Boolean = False
        Dim m_SSLCSame As Boolean = False
        Dim m_BYXWallSame As Boolean = False
        Dim m_WallHDSame As Boolean = False
        Dim dataIndex As Integer = 0
        ' Sets the shared value before the loop, overwriting whatever an earlier constructor left.
        EnumData.ZFMS_T = "房间装饰"
        For Each e As Element In elems
            If dataIndex = 0 Then
                Me._ClassName = PDataBase.GetKeyAndProperValue(e, "构件类型", doc)
                Me._FamilyName = PDataBase.GetKeyAndProperValue(e, "构件名称", doc)
                Me._FamilyType = PDataBase.GetKeyAndProperValue(e, "族类型", doc)
                ' Material and insulation base are read as returned values and compared directly.
                Me._YFQTMaterial = PDataBase.GetKeyAndProperValue(e, "依附墙体材质", doc)
                Me._BWJC = PDataBase.GetKeyAndProperValue(e, "保温基层", doc)
                Me._TopHeight = PDataBase.GetKeyAndProperValue(e, "顶高度mm", doc)
                Me._BotHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc)
                ' DDGD is filled for every class name but shown only for "内墙面" below.
                Me._DDGD = PDataBase.GetKeyAndProperValue(e, "吊顶高度", doc)
                Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc)
                Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc)
                Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc)
                Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc)
                ' Thickness comes from the element's type via GetTypeId, as in PDataTJLine.
                Me._WallHD = PDataBase.GetKeyAndProperValue(doc.GetElement(e.GetTypeId), "厚度", doc)
                dataIndex += 1
            Else
                If Not m_YFQTMaterialSame Then
                    If Me._YFQTMaterial = PDataBase.GetKeyAndProperValue(e, "依附墙体材质", doc) Then
                    Else
                        m_YFQTMaterialSame = True
                        Me._YFQTMaterial = ""
                    End If
                End If
                If Not m_BWJCSame Then
                    If Me._BWJC = PDataBase.GetKeyAndProperValue(e, "保温基层", doc) Then
                    Else
                        m_BWJCSame = True
                        Me._BWJC = ""
                    End If
                End If

                ' Top and bottom heights are checked independently, so one can stay filled while
                ' the other is blanked.
                If Not m_TopHeightSame Then
                    If Me._TopHeight = PDataBase.GetKeyAndProperValue(e, "顶高度mm", doc) Then
                    Else
                        m_TopHeightSame = True
                        Me._TopHeight = ""
                    End If
                End If
                If Not m_BotHeightSame Then
                    If Me._BotHeight = PDataBase.GetKeyAndProperValue(e, "底高度mm", doc) Then
                    Else
                        m_BotHeightSame = True
                        Me._BotHeight = ""
                    End If
                End If
                If Not m_DDGDSame Then
                    If Me._DDGD = PDataBase.GetKeyAndProperValue(e, "吊顶高度", doc) Then
                    Else
                        m_DDGDSame = True
                        Me._DDGD = ""
                    End If
                End If
                If Not m_ZFDescribSame Then
                    If Me._ZFDescrib = PDataBase.GetKeyAndProperValue(e, "做法描述", doc) Then
                    Else
                        m_ZFDescribSame = True
                        Me._ZFDescrib = ""
                    End If
                End If
                If Not m_BeiZhuSame Then
                    If Me._BeiZhu = PDataBase.GetKeyAndProperValue(e, "备注", doc) Then
                    Else
                        m_BeiZhuSame = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not m_SSLCSame Then
                    If Me._SSLC = PDataBase.GetKeyAndProperValue(e, "所属楼层", doc) Then
                    Else
                        m_SSLCSame = True
                        Me._SSLC = ""
                    End If
                End If
                If Not m_BYXWallSame Then
                    If Me._BYXWall = PDataBase.GetKeyAndProperValue(e, "是否为轮廓编辑", doc) Then
                    Else
                        m_BYXWallSame = True
                        Me._BYXWall = ""
                    End If
                End If

                If Not m_WallHDSame Then
                    ' The type element is fetched again for each later element until thicknesses
                    ' first differ.
                    If Me._WallHD = PDataBase.GetKeyAndProperValue(doc.GetElement(e.GetTypeId), "厚度", doc) Then
                    Else
                        m_WallHDSame = True
                        Me._WallHD = ""
                    End If
                End If
                dataIndex += 1
            End If
        Next
        For Each value As String In m_AllPNames
            SetPropertyVisibility(Me, value, False)
        Next
        ' Starts empty. If _ClassName matches none of the cases below, no name is re-shown and the
        ' panel is left with everything hidden.
        Dim allProperty() As String = {}
        ' _ClassName is read only from the first element and never blanked, so the first element
        ' alone decides which list applies, even for a mixed selection.
        If Me._ClassName = "内墙面" Then
            allProperty = { _
          "ClassName", "FamilyName", "FamilyType", "WallHD", _
           "TopHeight", "BotHeight", _
           "YFQTMaterial", "DDGD", "BWJC", _
           "ZFDescrib", "BeiZhu", "SSLC", "BYXWall" _
          }
        ElseIf Me._ClassName = "外墙面" OrElse Me._ClassName = "墙裙" Then
            ' "外墙面" and "墙裙" share a list that drops DDGD but keeps the material and insulation
            ' fields.
            allProperty = { _
          "ClassName", "FamilyName", "FamilyType", "WallHD", _
           "TopHeight", "BotHeight", _
           "YFQTMaterial", "BWJC", _
           "ZFDescrib", "BeiZhu", "SSLC", "BYXWall" _
          }
        ElseIf Me._ClassName = "梁侧装饰" Then
            ' "梁侧装饰" shows neither material, insulation base nor DDGD, only the common fields with
            ' thickness and heights.
            allProperty = { _
          "ClassName", "FamilyName", "FamilyType", "WallHD", _
           "TopHeight", "BotHeight", _
              "ZFDescrib", "BeiZhu", "SSLC", "BYXWall" _
          }
        End If


        ' Runs after the hide-all loop, so exactly the chosen list ends up visible.
        For Each value As String In allProperty
            SetPropertyVisibility(Me, value, True)
        Next
    End Sub
End Class
