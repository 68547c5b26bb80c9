' Builds the property-grid data for a selection of elements described by top and bottom heights,
' top and bottom levels, remarks and owning floor. The first element fills each field. Every later
' element is compared against it, and the first difference in a parameter blanks that field to ""
' and sets its flag, so the grid shows a blank for mixed values and the parameter is not read
' again. ClassName, FamilyName and FamilyType come from the first element only. Finally every name
' in m_AllPNames is hidden and the fixed list is made visible, in that order.
Imports Autodesk.Revit.DB

Public Class PDataZJC
    Inherits PDataBase

    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))

        '类型名称
        Me.doc = doc
        ' elems(0) throws on an empty list, so callers must supply at least one element; it is
        ' stored on the base as m_OneElem.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False     '族名称标识
        Dim flag_FamilyName As Boolean = False    '类型名称标识
        Dim flag_TopHeight As Boolean = False                     '洞高度顶（坡道）
        Dim flag_BotHeight As Boolean = False                     '洞高度底（坡道）
        Dim flag_TopLevel As Boolean = False                     '洞口轮廓顶（坡道）
        Dim flag_BotLevel As Boolean = False                     '洞口轮廓底（坡道）
        Dim flag_BeiZhu As Boolean = False      '备注
        Dim flag_SSLC As Boolean = False        '所属楼层

        Dim index As Integer = 0              'elems的索引
        For Each ps As Element In elems
            If index = 0 Then
                '类型参数
                _ClassName = GetKeyAndProperValue(ps, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(ps, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(ps, "族类型", doc)

                _TopHeight = GetKeyAndProperValue(ps, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(ps, "底高度mm", doc)
                _TopLevel = GetKeyAndProperValue(ps, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(ps, "底标高m", doc)
                _BeiZhu = GetKeyAndProperValue(ps, "备注", doc)
                _SSLC = GetKeyAndProperValue(ps, "所属楼层", doc)

                index += 1
                ' Skips the increment at the end of the loop, so index grows by one per element
                ' either way.
                Continue For

            Else

                If flag_TopHeight = False Then
                    ' Example: 顶高度mm of 3000 on every element leaves _TopHeight at 3000; a single
                    ' 2800 anywhere after the first element blanks it.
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
        ' Every property is hidden first, so anything left out of the list below stays hidden.
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next

        '设置显示哪些属性
        Dim _arr = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "BeiZhu", "SSLC"}

        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next

    End Sub
End Class
