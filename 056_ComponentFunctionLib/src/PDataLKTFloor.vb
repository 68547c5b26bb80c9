' Builds the property-grid data for a selection of floor-type elements, covering heights, levels,
' strength, floor position, remarks, owning floor and 抗渗等级. The first element sets every field.
' Each later element is compared parameter by parameter, and a differing value blanks that field
' to "" and raises its flag, so the parameter stops being read. ClassName, FamilyName and
' FamilyType are never compared and always reflect the first element. The grid is then reset:
' every name in m_AllPNames is hidden before the fixed list is shown, so the order of the two
' passes matters.
Imports Autodesk.Revit.DB

Public Class PDataLKTFloor
    Inherits PDataBase


    '构  造  函  数 ****************************************************
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))

        '类型名称**
        Me.doc = doc
        ' Indexing an empty list throws here, so at least one element is required; the first
        ' element is also stored on the base as m_OneElem.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False               '族名称标识
        Dim flag_FamilyName As Boolean = False              '类型名称标识
        Dim flag_TopHeight As Boolean = False                     '洞高度顶（坡道）
        Dim flag_BotHeight As Boolean = False                     '洞高度底（坡道）
        Dim flag_TopLevel As Boolean = False                     '洞口轮廓顶（坡道）
        Dim flag_BotLevel As Boolean = False                     '洞口轮廓底（坡道）
        Dim flag_TQDGrade As Boolean = False                     '砼强度
        Dim flag_LCPosition As Boolean = False                     '楼层位置
        Dim flag_BeiZhu As Boolean = False                  '备注
        Dim flag_SSLC As Boolean = False                    '所属楼层
        Dim flag_ksdj As Boolean = False                    '抗渗等级

        Dim index As Integer = 0                            'elems的索引
        ' Example: for three elements whose 顶高度mm reads 100, 100, 200, the second keeps _TopHeight
        ' at 100, while the third blanks it and sets flag_TopHeight.
        For Each bl As Element In elems
            If index = 0 Then
                '----------------------------------------------类型—构件类型 ----------- 
                _ClassName = GetKeyAndProperValue(bl, "构件类型", doc)
                '族名称、类型
                _FamilyName = GetKeyAndProperValue(bl, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(bl, "族类型", doc)

                _TopHeight = GetKeyAndProperValue(bl, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(bl, "底高度mm", doc)
                _TopLevel = GetKeyAndProperValue(bl, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(bl, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(bl, "强度", doc)
                _LCPosition = GetKeyAndProperValue(bl, "楼层位置", doc)


                _BeiZhu = GetKeyAndProperValue(bl, "备注", doc)
                _SSLC = GetKeyAndProperValue(bl, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(bl, "抗渗等级", doc)

                index += 1
                ' Continue For skips the increment at the bottom of the loop, so index still rises
                ' by exactly one per element.
                Continue For

            Else
                ' A set flag short-circuits the check, so a blanked field is never compared
                ' against "" and never refilled.
                If flag_TopHeight = False Then
                    If CStr(_TopHeight) <> GetKeyAndProperValue(bl, "顶高度mm", doc) Then
                        flag_TopHeight = True
                        _TopHeight = ""
                    End If
                End If

                If flag_BotHeight = False Then
                    If CStr(_BotHeight) <> GetKeyAndProperValue(bl, "底高度mm", doc) Then
                        flag_BotHeight = True
                        _BotHeight = ""
                    End If
                End If

                If flag_TopLevel = False Then
                    If CStr(_TopLevel) <> GetKeyAndProperValue(bl, "顶标高m", doc) Then
                        flag_TopLevel = True
                        _TopLevel = ""
                    End If
                End If

                If flag_BotLevel = False Then
                    If CStr(_BotLevel) <> GetKeyAndProperValue(bl, "底标高m", doc) Then
                        flag_BotLevel = True
                        _BotLevel = ""
                    End If
                End If

                If flag_TQDGrade = False Then
                    If CStr(_TQDGrade) <> GetKeyAndProperValue(bl, "强度", doc) Then
                        flag_TQDGrade = True
                        _TQDGrade = ""
                        ' Strength is the only field that is also locked as read-only when the
                        ' values differ, so the blank shown for a mixed selection cannot be
                        ' edited.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If flag_LCPosition = False Then
                    If CStr(_LCPosition) <> GetKeyAndProperValue(bl, "楼层位置", doc) Then
                        flag_LCPosition = True
                        _LCPosition = ""
                    End If
                End If

                If flag_BeiZhu = False Then
                    If CStr(_BeiZhu) <> GetKeyAndProperValue(bl, "备注", doc) Then
                        flag_BeiZhu = True
                        _BeiZhu = ""
                    End If
                End If

                If flag_SSLC = False Then
                    If CStr(_SSLC) <> GetKeyAndProperValue(bl, "所属楼层", doc) Then
                        flag_SSLC = True
                        _SSLC = ""
                    End If
                End If
                If flag_ksdj = False Then
                    If CStr(_KSLevel) <> GetKeyAndProperValue(bl, "抗渗等级", doc) Then
                        flag_ksdj = True
                        _KSLevel = ""
                    End If
                End If

            End If
            index = index + 1
        Next

        '设置全部不可见
        Dim _arr0 = Me.m_AllPNames
        ' Every property is hidden first, so anything missing from the list below stays hidden.
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next

        '设置显示哪些属性
        Dim _arr = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}

        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next

    End Sub
End Class
