' Builds the property-panel data for selected door and window elements. The first element seeds
' every field, and each later one blanks any field whose value differs, with a per-field flag that
' stops further checks. KH is read from the element's type rather than from the instance. After
' the loop, all names in m_AllPNames are hidden, and a list chosen by the first element's
' ClassName is made visible.
Imports Autodesk.Revit.DB

Public Class PDataDoorWindow
    Inherits PDataBase
    ''' <summary>
    ''' elems must not be empty, because elems(0) is read unconditionally and would throw on an
    ''' empty list.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        ' Each flag turns True at the first mismatch of its field, which freezes that field at ""
        ' for the rest of the loop.
        Dim _TopLevel As Boolean = False
        Dim _BotLevel As Boolean = False
        Dim _TopHeight As Boolean = False
        Dim _BotHeight As Boolean = False
        Dim _PMPosition As Boolean = False
        Dim _LCPosition As Boolean = False
        Dim _BeiZhu As Boolean = False
        Dim _SSLC As Boolean = False
        Dim _KH As Boolean = False
        Dim _KSLevel As Boolean = False

        Dim calct = 0 '第一个循环放最简单的赋值：
        Dim eletypes() As String
        For Each eachelem In elems
            If calct = 0 Then
                ' ClassName, FamilyName and FamilyType are taken from the first element only and
                ' are never compared against later elements.
                Me._ClassName = GetKeyAndProperValue(eachelem, "构件类型", doc)
                Me._FamilyName = GetKeyAndProperValue(eachelem, "构件名称", doc)
                Me._FamilyType = GetKeyAndProperValue(eachelem, "族类型", doc)
                Me._TopLevel = GetKeyAndProperValue(eachelem, "顶标高m", doc)
                Me._BotLevel = GetKeyAndProperValue(eachelem, "底标高m", doc)
                Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)
                Me._BotHeight = GetKeyAndProperValue(eachelem, "底高度mm", doc)
                Me._PMPosition = GetKeyAndProperValue(eachelem, "平面位置", doc)
                Me._LCPosition = GetKeyAndProperValue(eachelem, "楼层位置", doc)
                Me._BeiZhu = GetKeyAndProperValue(eachelem, "备注", doc)
                Me._SSLC = GetKeyAndProperValue(eachelem, "所属楼层", doc)
                ' 框厚 is read from the element fetched by doc.GetElement(eachelem.GetTypeId), so it
                ' is a value of the family type. Two instances of one type always agree on it, and
                ' only elements of different types can blank KH.
                Me._KH = GetKeyAndProperValue(doc.GetElement(eachelem.GetTypeId), "框厚", doc)
                Me._KSLevel = GetKeyAndProperValue(eachelem, "抗渗等级", doc)
                calct += 1
            Else '当第二个选择的门窗与之前不一样时，返回空,topLevel,botLevel,topHeight,botHeight,PMPosition,KH,是否一致值！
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
                If Not _TopHeight Then
                    If Not (Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)) Then
                        _TopHeight = True
                        Me._TopHeight = ""
                    End If
                End If
                If Not _BotHeight Then
                    If Not (Me._BotHeight = GetKeyAndProperValue(eachelem, "底高度mm", doc)) Then
                        _BotHeight = True
                        Me._BotHeight = ""
                    End If
                End If
                If Not _PMPosition Then
                    If Not (Me._PMPosition = GetKeyAndProperValue(eachelem, "平面位置", doc)) Then
                        _PMPosition = True
                        Me._PMPosition = ""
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
                If Not _KH Then
                    ' The type lookup is repeated for each element, so KH is compared type against
                    ' type, not instance against instance.
                    If Not (Me._KH = GetKeyAndProperValue(doc.GetElement(eachelem.GetTypeId), "框厚", doc)) Then
                        _KH = True
                        Me._KH = ""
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
            ' Everything is hidden first so that only the list chosen below is visible afterwards.
            SetPropertyVisibility(Me, PNAME, False)
        Next
        '选还可选的：
        If Me._ClassName = "门" OrElse Me._ClassName = "窗" OrElse Me._ClassName = "门联窗" Then
            ' 门, 窗 and 门联窗 show KH but not KSLevel, even though KSLevel is read and compared
            ' above.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopLevel", "BotLevel", "TopHeight", "BotHeight", "PMPosition", "KH", "LCPosition", "BeiZhu", "SSLC"}
        ElseIf Me._ClassName = "预制飘窗" Then
            ' 预制飘窗 is the reverse case: KSLevel is shown and KH is hidden.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopLevel", "BotLevel", "TopHeight", "BotHeight", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
        Else
            ' Any other class, including a blank or unknown one, gets the common list without KH
            ' or KSLevel.
            eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopLevel", "BotLevel", "TopHeight", "BotHeight", "PMPosition", "LCPosition", "BeiZhu", "SSLC"}
        End If
        For Each eachPNAME In eletypes
            SetPropertyVisibility(Me, eachPNAME, True)
        Next
    End Sub
End Class
