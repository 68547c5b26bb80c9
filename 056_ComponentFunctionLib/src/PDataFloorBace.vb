' Builds the property-panel data for selected elements that have a brick thickness. The first
' element seeds each field, and later elements blank any field that differs, using one latching
' flag per field. Unlike the other panels, this one also compares ClassName and FamilyName. After
' the loop, every name in m_AllPNames is hidden and one fixed list is shown, whatever the class.
Imports Autodesk.Revit.DB

Public Class PDataFloorBace
    Inherits PDataBase
    ''' <summary>
    ''' elems must contain at least one element, because elems(0) is read before the loop.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        ' These locals are Boolean flags that share names with the fields. The Me. prefix below is
        ' what selects the field, so removing it would assign to the flag instead. The flag for
        ' FloorHD is named _FloorHDDiffers.
        Dim _ClassName As Boolean = False
        Dim _FamilyName As Boolean = False
        Dim _TopHeight As Boolean = False
        Dim _TopLevel As Boolean = False
        Dim _FloorHDDiffers As Boolean = False
        Dim _TQDGrade As Boolean = False
        Dim _BeiZhu As Boolean = False
        Dim _SSLC As Boolean = False
        Dim _KSLevel As Boolean = False

        Dim calct = 0 '第一个循环放最简单的赋值：
        Dim eletypes() As String
        For Each eachelem In elems
            If calct = 0 Then
                Me._ClassName = GetKeyAndProperValue(eachelem, "构件类型", doc)
                Me._FamilyName = GetKeyAndProperValue(eachelem, "构件名称", doc)
                ' FamilyType is taken from the first element and is never compared. Unlike
                ' ClassName and FamilyName, it keeps the first element's value for a mixed
                ' selection.
                Me._FamilyType = GetKeyAndProperValue(eachelem, "族类型", doc)
                Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)
                Me._TopLevel = GetKeyAndProperValue(eachelem, "顶标高m", doc)
                Me._FloorHD = GetKeyAndProperValue(eachelem, "砖厚mm", doc)
                Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)
                Me._BeiZhu = GetKeyAndProperValue(eachelem, "备注", doc)
                Me._SSLC = GetKeyAndProperValue(eachelem, "所属楼层", doc)
                Me._KSLevel = GetKeyAndProperValue(eachelem, "抗渗等级", doc)
                calct += 1
            Else '当第二个选择的板与之前不一样时，返回空,随后只需比较topheight,TopLevel,BotLevel,是否一致值！
                ' Blanking ClassName has no effect on visibility here, because the list shown
                ' below does not depend on ClassName.
                If Not _ClassName Then
                    If Not (Me._ClassName = GetKeyAndProperValue(eachelem, "构件类型", doc)) Then
                        _ClassName = True
                        Me._ClassName = ""
                    End If
                End If
                If Not _FamilyName Then
                    If Not (Me._FamilyName = GetKeyAndProperValue(eachelem, "构件名称", doc)) Then
                        _FamilyName = True
                        Me._FamilyName = ""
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
                If Not _FloorHDDiffers Then
                    ' For example, 砖厚mm values of 60 and 60 keep 60, while 60 and 90 blank FloorHD
                    ' at the second element.
                    If Not (Me._FloorHD = GetKeyAndProperValue(eachelem, "砖厚mm", doc)) Then
                        _FloorHDDiffers = True
                        Me._FloorHD = ""
                    End If
                End If
                If Not _TQDGrade Then
                    If Not (Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)) Then
                        _TQDGrade = True
                        Me._TQDGrade = ""
                        ' A differing strength also marks TQDGrade read-only. This constructor
                        ' never makes it writable again.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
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
            ' Every known name is hidden before the fixed list below is shown, so names outside
            ' that list stay hidden.
            SetPropertyVisibility(Me, PNAME, False)
        Next
        '选还可选的：
        eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "TopLevel", "FloorHD", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        ' The same list is made visible for every selection, including one whose ClassName was
        ' blanked by a mismatch.
        For Each eachPNAME In eletypes
            SetPropertyVisibility(Me, eachPNAME, True)
        Next
    End Sub
End Class
