' Builds the property-grid data for a selection of curtain-wall elements, covering heights,
' formwork-support bottom height, levels, plan and floor positions, material, remarks, owning
' floor and the outline-edit flag. The first element fills all fields. Every later element is
' compared with those values, one parameter at a time, and a mismatch replaces the field with ""
' and sets its flag, so a mixed value shows blank and that parameter is skipped afterwards.
' ClassName, FamilyName and FamilyType stay as read from the first element. Visibility is reset
' last: everything in m_AllPNames is hidden, then the listed names are shown.
Imports Autodesk.Revit.DB

Public Class PDataMQ
    Inherits PDataBase

    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))

        '类型名称
        Me.doc = doc
        ' Requires a non-empty list, because elems(0) throws otherwise; that first element is kept
        ' as m_OneElem on the base.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False     '族名称标识
        Dim flag_FamilyName As Boolean = False    '类型名称标识
        Dim flag_TopHeight As Boolean = False
        Dim flag_BotHeight As Boolean = False
        Dim flag_MBZCBotHeight As Boolean = False             '模板支撑底高度
        Dim flag_TopLevel As Boolean = False
        Dim flag_BotLevel As Boolean = False
        Dim flag_PMPosition As Boolean = False
        Dim flag_LCPosition As Boolean = False
        Dim flag_MQmaterial As Boolean = False
        Dim flag_BeiZhu As Boolean = False
        Dim flag_SSLC As Boolean = False
        Dim flag_BYXWall As Boolean = False

        Dim index As Integer = 0              'elems的索引
        ' The comparisons use each element's own parameters, so elements can be given in any order
        ' and still blank the same fields.
        For Each ps As Element In elems
            If index = 0 Then
                '类型参数
                _ClassName = GetKeyAndProperValue(ps, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(ps, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(ps, "族类型", doc)

                _TopHeight = GetKeyAndProperValue(ps, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(ps, "底高度mm", doc)
                _MBZCBotHeight = GetKeyAndProperValue(ps, "模板支撑底高度", doc)
                _TopLevel = GetKeyAndProperValue(ps, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(ps, "底标高m", doc)
                _PMPosition = GetKeyAndProperValue(ps, "平面位置", doc)
                _LCPosition = GetKeyAndProperValue(ps, "楼层位置", doc)
                _MQmaterial = GetKeyAndProperValue(ps, "幕墙材质", doc)
                _BYXWall = GetKeyAndProperValue(ps, "是否为轮廓编辑", doc)
                _BeiZhu = GetKeyAndProperValue(ps, "备注", doc)
                _SSLC = GetKeyAndProperValue(ps, "所属楼层", doc)

                index += 1
                ' Skips the bottom increment, so each element adds exactly one to index.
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

                If flag_MBZCBotHeight = False Then
                    ' Example: 模板支撑底高度 of 0, 0, 50 keeps _MBZCBotHeight at 0 through the second
                    ' element, and the third blanks it to "".
                    If CStr(_MBZCBotHeight) <> GetKeyAndProperValue(ps, "模板支撑底高度", doc) Then
                        flag_MBZCBotHeight = True
                        _MBZCBotHeight = ""
                    End If
                End If

                If flag_TopLevel = False Then
                    If CStr(_TopLevel) <> GetKeyAndProperValue(ps, "顶标高m", doc) Then
                        flag_TopLevel = True
                        _TopLevel = ""
                    End If
                End If

                If flag_BotLevel = False Then
                    If CStr(_BotLevel) <> GetKeyAndProperValue(ps, "底标高m", doc) Then
                        flag_BotLevel = True
                        _BotLevel = ""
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

                If flag_MQmaterial = False Then
                    If CStr(_MQmaterial) <> GetKeyAndProperValue(ps, "幕墙材质", doc) Then
                        flag_MQmaterial = True
                        _MQmaterial = ""
                    End If
                End If

                If flag_BYXWall = False Then
                    ' The outline-edit flag is compared like the other parameters, so a selection
                    ' that mixes edited and unedited walls shows it blank.
                    If CStr(_BYXWall) <> GetKeyAndProperValue(ps, "是否为轮廓编辑", doc) Then
                        flag_BYXWall = True
                        _BYXWall = ""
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

            End If
            index = index + 1
        Next

        '设置全部不可见
        Dim _arr0 = Me.m_AllPNames
        ' Hiding every property first means that only the names in the list below end up visible.
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next

        '设置显示哪些属性
        Dim _arr = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight",
                    "TopLevel", "BotLevel", "PMPosition", "LCPosition", "MQmaterial",
                    "BeiZhu", "SSLC", "BYXWall"}

        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next

    End Sub
End Class
