' Builds the property-grid data for a selection of insulated wall elements, covering heights,
' insulation material, plan and floor positions, remarks, owning floor, the outline-edit flag and
' wall thickness. Instance parameters come from each element, while thickness is read from the
' element's type. The first element fills every field. Later elements are compared one parameter
' at a time, and any difference blanks that field to "" and sets its flag, so the value shows
' empty and is not checked again. Visibility is reset last: all of m_AllPNames is hidden, then the
' listed names are shown.
Imports Autodesk.Revit.DB

Public Class PDataZLBW
    Inherits PDataBase

    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))

        '类型名称
        Me.doc = doc
        ' Indexing needs a non-empty list, since an empty one throws here; the first element
        ' becomes m_OneElem on the base.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False     '族名称标识
        Dim flag_FamilyName As Boolean = False    '类型名称标识
        Dim flag_TopHeight As Boolean = False
        Dim flag_BotHeight As Boolean = False
        Dim flag_BWCMaterial As Boolean = False             '保温层材料
        Dim flag_PMPosition As Boolean = False
        Dim flag_LCPosition As Boolean = False
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False
        Dim flag_BYXWall As Boolean = False
        Dim flag_WallHD As Boolean = False               '基本墙厚度

        Dim index As Integer = 0              'elems的索引
        For Each ps As Element In elems
            ' Only the first element sets ClassName, FamilyName and FamilyType, because none of
            ' the three is compared later.
            If index = 0 Then
                '类型参数
                _ClassName = GetKeyAndProperValue(ps, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(ps, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(ps, "族类型", doc)

                _TopHeight = GetKeyAndProperValue(ps, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(ps, "底高度mm", doc)
                _BWCMaterial = GetKeyAndProperValue(ps, "保温层材料", doc)
                _PMPosition = GetKeyAndProperValue(ps, "平面位置", doc)
                _LCPosition = GetKeyAndProperValue(ps, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(ps, "备注", doc)
                _SSLC = GetKeyAndProperValue(ps, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(ps, "是否为轮廓编辑", doc)
                ' 厚度 is read from the type, where the property handler writes it.
                _WallHD = GetKeyAndProperValue(doc.GetElement(ps.GetTypeId()), "厚度", doc)

                index += 1
                ' Skips the bottom increment, so index still rises by one per element.
                Continue For

            Else

                If flag_TopHeight = False Then
                    If CStr(_TopHeight) <> GetKeyAndProperValue(ps, "顶高度mm", doc) Then
                        flag_TopHeight = True
                        _TopHeight = ""
                    End If
                End If

                If flag_BotHeight = False Then
                    If CStr(_BotHeight) <> GetKeyAndProperValue(ps, "底高度mm", doc) Then
                        flag_BotHeight = True
                        _BotHeight = ""
                    End If
                End If

                If flag_BWCMaterial = False Then
                    ' Example: 保温层材料 reading A for the first element and B for the second blanks
                    ' _BWCMaterial at the second, and later elements are not read for it.
                    If CStr(_BWCMaterial) <> GetKeyAndProperValue(ps, "保温层材料", doc) Then
                        flag_BWCMaterial = True
                        _BWCMaterial = ""
                    End If
                End If

                If flag_PMPosition = False Then
                    If CStr(_PMPosition) <> GetKeyAndProperValue(ps, "平面位置", doc) Then
                        flag_PMPosition = True
                        _PMPosition = ""
                    End If
                End If

                If flag_LCPosition = False Then
                    If CStr(_LCPosition) <> GetKeyAndProperValue(ps, "楼层位置", doc) Then
                        flag_LCPosition = True
                        _LCPosition = ""
                    End If
                End If

                If flag_BeiZhu = False Then
                    If CStr(_BeiZhu) <> GetKeyAndProperValue(ps, "备注", doc) Then
                        flag_BeiZhu = True
                        _BeiZhu = ""
                    End If
                End If

                If flag_SSLC = False Then
                    If CStr(_SSLC) <> GetKeyAndProperValue(ps, "所属楼层", doc) Then
                        flag_SSLC = True
                        _SSLC = ""
                    End If
                End If

                If flag_BYXWall = False Then
                    If CStr(_BYXWall) <> GetKeyAndProperValue(ps, "是否为轮廓编辑", doc) Then
                        flag_BYXWall = True
                        _BYXWall = ""
                    End If
                End If
                If flag_WallHD = False Then
                    ' Each element's own type is looked up, so elements that share one wall type
                    ' always agree here, and only a selection that mixes types can blank
                    ' thickness.
                    If CStr(_WallHD) <> GetKeyAndProperValue(doc.GetElement(ps.GetTypeId()), "厚度", doc) Then
                        flag_WallHD = True
                        _WallHD = ""
                    End If
                End If

            End If
            index = index + 1
        Next

        '设置全部不可见
        Dim _arr0 = Me.m_AllPNames
        ' Hide everything first, so only the names listed next are visible afterwards.
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next

        '设置显示哪些属性
        Dim _arr = {"ClassName", "FamilyName", "FamilyType",'@类型名称,族名称1 
                    "WallHD", "BWCMaterial", "TopHeight", "BotHeight",            '@厚度2
                    "PMPosition", "LCPosition",
                    "BeiZhu", "SSLC", "BYXWall"}

        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next

    End Sub
End Class
