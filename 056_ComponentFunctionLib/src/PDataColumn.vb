' Builds property data for one or more selected column elements. Each labelled value is read from
' the first element, and every later element is compared label by label; any value that differs is
' blanked, so a multi-selection keeps only the values the elements share. After the loop, the
' first element's 构件类型 picks which property names stay visible. Every name in m_AllPNames is
' switched off first and the chosen ones are switched back on. Before any value is read, the
' shared EnumData.MBZCDGD_T is set to the column label.
Imports Autodesk.Revit.DB

Public Class PDataColumn
    Inherits PDataBase
    ''' <summary>
    ''' Needs a non-empty elems list: elems(0) is read before anything else, so an empty list throws
    ''' before any field is set. m_OneElem keeps the first element as the representative one.
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        ' This is a shared value written on every construction, so it holds whichever label the
        ' last column or wall constructor wrote.
        EnumData.MBZCDGD_T = "柱"
        ' One flag per compared label. A flag latches on the first mismatch; after that the label
        ' is not read again and the blank is never undone.
        Dim TopHeightReadly As Boolean = False
        Dim BotHeightReadly As Boolean = False
        Dim MBZCBotHeightReadly As Boolean = False
        Dim TopLevelReadly As Boolean = False
        Dim BotLevelReadly As Boolean = False
        Dim TQDGradeReadly As Boolean = False
        Dim PMPositionReadly As Boolean = False
        Dim LCPositionReadly As Boolean = False
        Dim BeiZhuReadly As Boolean = False
        Dim SSLCReadly As Boolean = False
        Dim QTZCZReadly As Boolean = False
        Dim KSLevelReadly As Boolean = False
        Dim BDLColumnReadly As Boolean = False

        ' ind only tells the first element, which seeds the fields, apart from the rest. It is
        ' never used as an index.
        Dim ind As Integer = 0
        For Each elem As Element In elems
            If ind = 0 Then
                ' 设置默认值
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                ' Type, name and family type come from the first element only and are never
                ' compared. In a mixed selection the first element's type therefore decides the
                ' visibility list below.
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _MBZCBotHeight = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _LCPosition = GetKeyAndProperValue(elem, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _QTZCZ = GetKeyAndProperValue(elem, "材质", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                _BDLColumn = GetKeyAndProperValue(elem, "是否独立柱", doc)

                ind += 1
            Else
                ' Example: three columns with 顶高度mm values 3000, 3000 and 3600. The second
                ' matches, so 3000 stays. The third differs, so _TopHeight becomes "" and the flag
                ' stops any further reads of that label.
                If Not TopHeightReadly Then
                    If _TopHeight <> GetKeyAndProperValue(elem, "顶高度mm", doc) Then
                        TopHeightReadly = True
                        _TopHeight = ""
                    End If
                End If
                If Not BotHeightReadly Then
                    If _BotHeight <> GetKeyAndProperValue(elem, "底高度mm", doc) Then
                        BotHeightReadly = True
                        _BotHeight = ""
                    End If
                End If
                If Not MBZCBotHeightReadly Then
                    If _MBZCBotHeight <> GetKeyAndProperValue(elem, "模板支撑底高度", doc) Then
                        MBZCBotHeightReadly = True
                        _MBZCBotHeight = ""
                    End If
                End If
                If Not TopLevelReadly Then
                    If _TopLevel <> GetKeyAndProperValue(elem, "顶标高m", doc) Then
                        TopLevelReadly = True
                        _TopLevel = ""
                    End If
                End If
                If Not BotLevelReadly Then
                    If _BotLevel <> GetKeyAndProperValue(elem, "底标高m", doc) Then
                        BotLevelReadly = True
                        _BotLevel = ""
                    End If
                End If
                If Not TQDGradeReadly Then
                    If _TQDGrade <> GetKeyAndProperValue(elem, "强度", doc) Then
                        TQDGradeReadly = True
                        _TQDGrade = ""
                        ' Strength is the only label that is also made read-only on a mismatch, on
                        ' top of being blanked.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If Not PMPositionReadly Then
                    If _PMPosition <> GetKeyAndProperValue(elem, "平面位置", doc) Then
                        PMPositionReadly = True
                        _PMPosition = ""
                    End If
                End If
                If Not LCPositionReadly Then
                    If _LCPosition <> GetKeyAndProperValue(elem, "楼层位置", doc) Then
                        LCPositionReadly = True
                        _LCPosition = ""
                    End If
                End If
                If Not BeiZhuReadly Then
                    If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                        BeiZhuReadly = True
                        _BeiZhu = ""
                    End If
                End If
                If Not SSLCReadly Then
                    If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        SSLCReadly = True
                        _SSLC = ""
                    End If
                End If
                If Not QTZCZReadly Then
                    If _QTZCZ <> GetKeyAndProperValue(elem, "材质", doc) Then
                        QTZCZReadly = True
                        _QTZCZ = ""
                    End If
                End If
                If Not KSLevelReadly Then
                    If _KSLevel <> GetKeyAndProperValue(elem, "抗渗等级", doc) Then
                        KSLevelReadly = True
                        _KSLevel = ""
                    End If
                End If
                If Not BDLColumnReadly Then
                    If _BDLColumn <> GetKeyAndProperValue(elem, "是否独立柱", doc) Then
                        BDLColumnReadly = True
                        _BDLColumn = ""
                    End If
                End If
                ind += 1
            End If
        Next

        ' The first element's type label selects the names to show. Any label not matched below,
        ' including an empty one, falls through to the last branch.
        Dim names As String() = Nothing
        If _ClassName = "柱帽" Then
            ' 柱帽 shows the fallback list without PMPosition.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
        ElseIf _ClassName = "砌体柱" Then
            ' 砌体柱 is the only branch that shows QTZCZ. It leaves out MBZCBotHeight, TQDGrade,
            ' PMPosition and KSLevel.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "LCPosition", "BeiZhu", "SSLC", "QTZCZ"}
        ElseIf _ClassName = "框架柱" Then
            ' 框架柱 is the only branch that shows BDLColumn; apart from that it matches the fallback
            ' list.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "PMPosition", "LCPosition", "BDLColumn", "BeiZhu", "SSLC", "KSLevel"}
        Else
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
        End If

        ' All of m_AllPNames is switched off before the chosen names are switched on. Swapping the
        ' two loops would leave every property hidden.
        For Each StrName As String In m_AllPNames
            SetPropertyVisibility(Me, StrName, False)
        Next

        For Each StrName As String In names
            SetPropertyVisibility(Me, StrName, True)
        Next
    End Sub

End Class
