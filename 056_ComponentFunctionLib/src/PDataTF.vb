' Builds the property-grid data for a selection of earthwork elements. Text parameters are kept as
' read, while working-face width and slope start are parsed with Val and the three elevations are
' converted from the stored number to a value divided by 1000. The first element fills every
' field. Each later element is compared after the same conversion, and a mismatch writes a marker
' into the field and sets its flag: "" for text fields, and -9999 for the two numeric fields. 所属构件
' holds an element id whose own 构件类型 is shown. The grid then hides everything in m_AllPNames
' before showing the fixed list.
Imports Autodesk.Revit.DB

'土方
Public Class PDataTF
    Inherits PDataBase

    '构  造  函  数 ****************************************************
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))

        '类型名称**
        Me.doc = doc
        ' An empty list throws here, so at least one element must be passed; it is kept as
        ' m_OneElem.
        Me.m_OneElem = elems(0)

        Dim flag_ClassName As Boolean = False               '族名称标识
        Dim flag_FamilyName As Boolean = False              '类型名称标识
        Dim flag_JCGZMK As Boolean = False                  '基础工作面宽
        Dim flag_TFFPXS As Boolean = False                  '土方放坡系数
        Dim flag_FPQD As Boolean = False                    '放坡起点
        Dim flag_WTTopLevel = False                  '挖土顶部标高
        Dim flag_WTBotLevel = False                  '挖土底部标高
        Dim flag_HTTopLevel = False                  '回填顶标高
        Dim flag_BeiZhu As Boolean = False                  '备注
        Dim flag_SSLC As Boolean = False                    '所属楼层
        Dim flag_SSGJ = False                 '所属构件
        Dim flag_TFLB = False                 '土方类别

        Dim index As Integer = 0                            'elems的索引
        For Each bl As Element In elems
            If index = 0 Then
                '----------------------------------------------类型—构件类型 ----------- 
                _ClassName = GetKeyAndProperValue(bl, "构件类型", doc)
                '族名称、类型
                _FamilyName = GetKeyAndProperValue(bl, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(bl, "族类型", doc)

                ' Val yields 0 for an empty or non-numeric value, so a missing parameter reads as
                ' 0 rather than failing.
                _JCGZMK = Val(GetKeyAndProperValue(bl, "基础工作面宽", doc))
                _TFFPXS = GetKeyAndProperValue(bl, "土方放坡系数", doc)
                _FPQD = Val(GetKeyAndProperValue(bl, "放坡起点", doc))
                ' Example: 挖土顶标高 of 1500 gives Val 1500, then 1.5, stored as "1.5"; an empty value
                ' gives "0".
                _WTTopLevel = CStr(Val(GetKeyAndProperValue(bl, "挖土顶标高", doc)) / 1000)
                _WTBotLevel = CStr(Val(GetKeyAndProperValue(bl, "挖土底标高", doc)) / 1000)
                _HTTopLevel = CStr(Val(GetKeyAndProperValue(bl, "回填顶标高", doc)) / 1000)
                _BeiZhu = GetKeyAndProperValue(bl, "备注", doc)
                _SSLC = GetKeyAndProperValue(bl, "所属楼层", doc)
                ' 所属构件 stores an element id as text. When that id is empty, or no element has it,
                ' _SSGJ is not assigned for the first element.
                Dim sd As String = GetKeyAndProperValue(bl, "所属构件", doc)
                If sd <> "" Then
                    ' CInt throws on text that is not a whole number, so a malformed id stops
                    ' construction.
                    If doc.GetElement(New ElementId(CInt(sd))) IsNot Nothing Then
                        ' Shows the referenced element's 构件类型 rather than the raw id; when that
                        ' type is empty, the field is set to "".
                        Dim od As String = GetKeyAndProperValue(doc.GetElement(New ElementId(CInt(sd))), "构件类型", doc)
                        If od <> "" Then
                            _SSGJ = od
                        Else
                            _SSGJ = ""
                        End If
                    End If
                End If
                _TFLB = GetKeyAndProperValue(bl, "土方类别", doc)

                index += 1
                Continue For

            Else
                If flag_TFLB = False Then
                    If CStr(_TFLB) <> GetKeyAndProperValue(bl, "土方类别", doc) Then
                        flag_TFLB = True
                        _TFLB = ""
                    End If
                End If


                '----------------------------------------------类型—材料 ----------- 

                If flag_JCGZMK = False Then
                    ' Compared as numbers, so 300 and 300.0 count as equal; a difference stores
                    ' -9999 to mark the mixed value.
                    If CDbl(_JCGZMK) <> Val(GetKeyAndProperValue(bl, "基础工作面宽", doc)) Then
                        flag_JCGZMK = True
                        _JCGZMK = -9999
                    End If
                End If

                If flag_TFFPXS = False Then
                    If CStr(_TFFPXS) <> GetKeyAndProperValue(bl, "土方放坡系数", doc) Then
                        flag_TFFPXS = True
                        _TFFPXS = ""
                    End If
                End If

                If flag_FPQD = False Then
                    If CDbl(_FPQD) <> Val(GetKeyAndProperValue(bl, "放坡起点", doc)) Then
                        flag_FPQD = True
                        _FPQD = -9999
                    End If
                End If

                If flag_WTTopLevel = False Then
                    ' The same Val and /1000 conversion is applied to both sides, so the
                    ' comparison matches the text stored for the first element.
                    If CStr(_WTTopLevel) <> CStr(Val(GetKeyAndProperValue(bl, "挖土顶标高", doc)) / 1000) Then
                        flag_WTTopLevel = True
                        _WTTopLevel = ""
                    End If
                End If
                If flag_WTBotLevel = False Then
                    If CStr(_WTBotLevel) <> CStr(Val(GetKeyAndProperValue(bl, "挖土底标高", doc)) / 1000) Then
                        flag_WTBotLevel = True
                        _WTBotLevel = ""
                    End If
                End If

                If flag_HTTopLevel = False Then
                    If CStr(_HTTopLevel) <> CStr(Val(GetKeyAndProperValue(bl, "回填顶标高", doc)) / 1000) Then
                        flag_HTTopLevel = True
                        _HTTopLevel = ""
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
                If flag_SSGJ = False Then
                    ' Elements with an empty 所属构件, or whose id resolves to nothing, are skipped
                    ' and never blank _SSGJ.
                    Dim dj As String = GetKeyAndProperValue(bl, "所属构件", doc)
                    If dj <> "" Then
                        If doc.GetElement(New ElementId(CInt(dj))) IsNot Nothing Then
                            ' Each element's owner is looked up again and its 构件类型 is compared, so
                            ' two different owners of the same type still count as equal.
                            If CStr(_SSGJ) <> GetKeyAndProperValue(doc.GetElement(New ElementId(CInt(dj))), "构件类型", doc) Then
                                flag_SSGJ = True
                                _SSGJ = ""
                            End If
                        End If
                    End If
                End If

            End If
            index = index + 1
        Next

        '设置全部不可见
        Dim _arr0 = Me.m_AllPNames
        ' Hidden first, so only the names listed next end up visible.
        For Each pname In _arr0
            SetPropertyVisibility(Me, pname, False)
        Next


        '设置显示哪些属性
        Dim _arr = {"ClassName", "FamilyName", "FamilyType", "JCGZMK", "TFFPXS", "FPQD", "WTTopLevel", "WTBotLevel", "HTTopLevel", "BeiZhu", "SSLC", "SSGJ"}

        For Each pname In _arr
            '设置全部可见
            SetPropertyVisibility(Me, pname, True)
        Next

    End Sub
End Class
