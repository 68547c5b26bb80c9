' Builds the property-panel data for selected slab elements. The first element fills every field,
' and each later element blanks to "" any field whose value differs, latching a flag so the field
' is not compared again. A differing strength also makes TQDGrade read-only. The constructor then
' hides all names in m_AllPNames and shows a list picked by the first element's ClassName: 现浇板,
' 钢板, or everything else.
Imports Autodesk.Revit.DB

Public Class PDataFloor
    Inherits PDataBase
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        ' An empty elems list throws at elems(0), before any field is read.
        Me.m_OneElem = elems(0)
        Dim _TopHeight As Boolean = False
        Dim _BotHeight As Boolean = False
        Dim _MBZCBotHeight As Boolean = False
        Dim _TopLevel As Boolean = False
        Dim _BotLevel As Boolean = False
        Dim _TQDGrade As Boolean = False
        Dim _FloorHD As Boolean = False
        Dim _LCPosition As Boolean = False
        Dim _BeiZhu As Boolean = False
        Dim _SSLC As Boolean = False
        Dim _KSLevel As Boolean = False

        Dim calct = 0 '第一个循环放最简单的赋值：
        Dim eletypes() As String
        For Each eachelem In elems
            If calct = 0 Then
                ' The three name fields come from the first element only; the comparing branch
                ' never checks them.
                Me._ClassName = GetKeyAndProperValue(eachelem, "构件类型", doc)
                Me._FamilyName = GetKeyAndProperValue(eachelem, "构件名称", doc)
                Me._FamilyType = GetKeyAndProperValue(eachelem, "族类型", doc)
                Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)
                Me._MBZCBotHeight = GetKeyAndProperValue(eachelem, "模板支撑底高度", doc)
                Me._TopLevel = GetKeyAndProperValue(eachelem, "顶标高m", doc)
                ' FloorHD is read from the 砖厚mm key and is compared like the other fields. No
                ' visible list in this constructor includes FloorHD.
                Me._FloorHD = GetKeyAndProperValue(eachelem, "砖厚mm", doc)
                Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)
                Me._BotLevel = GetKeyAndProperValue(eachelem, "底标高m", doc)
                Me._BotHeight = GetKeyAndProperValue(eachelem, "底高度mm", doc)
                Me._LCPosition = GetKeyAndProperValue(eachelem, "楼层位置", doc)
                Me._BeiZhu = GetKeyAndProperValue(eachelem, "备注", doc)
                Me._SSLC = GetKeyAndProperValue(eachelem, "所属楼层", doc)
                Me._KSLevel = GetKeyAndProperValue(eachelem, "抗渗等级", doc)
                calct += 1
            Else '当第二个选择的板与之前不一样时，返回空,随后只需比较topheight,TopLevel,BotLevel,是否一致值！
                ' Comparison starts at the second element. For example, 模板支撑底高度 values of 100, 120
                ' and 100 blank the field at the second element, and the flag then skips the
                ' third.
                If Not _MBZCBotHeight Then
                    If Not (Me._MBZCBotHeight = GetKeyAndProperValue(eachelem, "模板支撑底高度", doc)) Then
                        _MBZCBotHeight = True
                        Me._MBZCBotHeight = ""
                    End If
                End If
                If Not _TopHeight Then
                    If Not (Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)) Then
                        _TopHeight = True
                        Me._TopHeight = ""
                    End If
                End If
                If Not _TopLevel Then
                    If Not (Me._TopLevel = GetKeyAndProperValue(eachelem, "顶标高m", doc)) Then
                        _TopLevel = True
                        Me._TopLevel = ""
                    End If
                End If
                If Not _BotLevel Then
                    If Not (Me._BotLevel = GetKeyAndProperValue(eachelem, "底标高m", doc)) Then
                        _BotLevel = True
                        Me._BotLevel = ""
                    End If
                End If
                If Not _BotHeight Then
                    If Not (Me._BotHeight = GetKeyAndProperValue(eachelem, "底高度mm", doc)) Then
                        _BotHeight = True
                        Me._BotHeight = ""
                    End If
                End If
                If Not _FloorHD Then
                    If Not (Me._FloorHD = GetKeyAndProperValue(eachelem, "砖厚mm", doc)) Then
                        _FloorHD = True
                        Me._FloorHD = ""
                    End If
                End If
                If Not _TQDGrade Then
                    If Not (Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)) Then
                        _TQDGrade = True
                        Me._TQDGrade = ""
                        ' TQDGrade is made read-only only when strengths differ. A single-element
                        ' selection, or one where every strength matches, leaves it as it was.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If Not _LCPosition Then
                    If Not (Me._LCPosition = GetKeyAndProperValue(eachelem, "楼层位置", doc)) Then
                        _LCPosition = True
                        Me._LCPosition = ""
                    End If
                End If
                If Not _BeiZhu Then
                    If Not (Me._BeiZhu = GetKeyAndProperValue(eachelem, "备注", doc)) Then
                        _BeiZhu = True
                        Me._BeiZhu = ""
                    End If
                End If
                If Not _SSLC Then
                    If Not (Me._SSLC = GetKeyAndProperValue(eachelem, "所属楼层", doc)) Then
                        _SSLC = True
                        Me._SSLC = ""
                    End If
                End If
                If Not _KSLevel Then
                    If Not (Me._KSLevel = GetKeyAndProperValue(eachelem, "抗渗等级", doc)) Then
                        _KSLevel = True
                        Me._KSLevel = ""
                    End If
                End If
                calct += 1
            End If
        Next
        '首先选反不再可选的所有属性：
        For Each PNAME In Me.m_AllPNames
            ' Hiding every name first means only the list chosen below ends up shown.
            SetPropertyVisibility(Me, PNAME, False)
        Next
        '选还可选的：
        If Me._ClassName = "现浇板" Then
            ' 现浇板 shows the fullest list, including MBZCBotHeight, TQDGrade and KSLevel.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
        ElseIf Me._ClassName = "钢板" Then
            ' 钢板 keeps MBZCBotHeight but drops TQDGrade and KSLevel. Their values are still read
            ' and compared above; they are only hidden.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "LCPosition", "BeiZhu", "SSLC"}
        Else
            ' The fallback list drops MBZCBotHeight and SSLC. This also covers a blank or unknown
            ' ClassName.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "KSLevel"}
        End If
        For Each eachPNAME In eletypes
            SetPropertyVisibility(Me, eachPNAME, True)
        Next
    End Sub
End Class
