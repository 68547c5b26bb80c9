' Builds the property-grid data for a selection of waterproofing elements from named parameters
' read through GetKeyAndProperValue. The first element fills every field. Each later element is
' compared parameter by parameter, and the first mismatch blanks that field and sets its flag, so
' the parameter is not read again. ClassName, FamilyName and FamilyType come from the first
' element only. After the loop every name in m_AllPNames is hidden and then a fixed list is shown,
' so the hide pass must run before the show pass.
Imports Autodesk.Revit.DB

Public Class PDataFS
    Inherits PDataBase
    '构造函数
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' elems(0) throws on an empty list, so callers must pass at least one element; the first
        ' element is kept on the base as m_OneElem.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False           '族名称标识
        Dim flag_FamilyName As Boolean = False          '类型名称标识
        Dim flag_ZFDescrib As Boolean = False           '做法描述标识
        Dim flag_BeiZhu As Boolean = False              '备注
        Dim flag_SSLC As Boolean = False                '所属楼层
        Dim flag_BYXWall As Boolean = False             '是否为轮廓墙

        ' This shared value is overwritten every time an instance is built, before any parameter
        ' is read.
        EnumData.ZFMS_T = "防水"

        Dim index As Integer = 0                        'elems的索引
        For Each bl As Element In elems
            ' index only tells the first element from the rest. Here it grows only inside the two
            ' branches, once per element.
            If index = 0 Then
                '----------------------------------------------类型—构件类型 ----------- 
                _ClassName = GetKeyAndProperValue(bl, "构件类型", doc)
                '族名称、类型
                _FamilyName = GetKeyAndProperValue(bl, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(bl, "族类型", doc)
                _ZFDescrib = GetKeyAndProperValue(bl, "做法描述", doc)
                _BeiZhu = GetKeyAndProperValue(bl, "备注", doc)
                _SSLC = GetKeyAndProperValue(bl, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(bl, "是否为轮廓编辑", doc)
                index += 1
                Continue For
            Else

                '做法描述
                If flag_ZFDescrib = False Then
                    ' For example, if 做法描述 reads A, A, B across three elements, the third blanks
                    ' _ZFDescrib to "" and later elements are not checked.
                    If CStr(_ZFDescrib) <> GetKeyAndProperValue(bl, "做法描述", doc) Then
                        flag_ZFDescrib = True
                        _ZFDescrib = ""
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
                If flag_BYXWall = False Then
                    If CStr(_BYXWall) <> GetKeyAndProperValue(bl, "是否为轮廓编辑", doc) Then
                        flag_BYXWall = True
                        _BYXWall = ""
                    End If
                End If
                index += 1

            End If
        Next

        '设置全部不可见
        Dim _arr0 = Me.m_AllPNames
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next
        '设置显示哪些属性
        Dim _arr As String()
        ' The decision uses the first element's 构件类型, so BYXWall is shown only when that element
        ' is 侧壁防水.
        If _ClassName = "侧壁防水" Then
            _arr = {"ClassName", "FamilyName", "FamilyType", "ZFDescrib", "BeiZhu", "SSLC", "BYXWall"}
        Else
            _arr = {"ClassName", "FamilyName", "FamilyType", "ZFDescrib", "BeiZhu", "SSLC"}
        End If


        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next
    End Sub
End Class
