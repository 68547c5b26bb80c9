' Builds property data for selected walls. It sets the shared EnumData.MBZCDGD_T to the wall
' label, seeds every field from the first element, then compares fifteen labels on each later
' element. Any label that differs is blanked and latched after its first mismatch. Afterwards the
' first element's 构件类型 chooses a list of names to show. Every name in m_AllPNames is switched off
' first and the chosen list is switched back on.
Imports Autodesk.Revit.DB

Public Class PDataWall
    Inherits PDataBase

    ''' <summary>
    ''' elems(0) throws on an empty list, so at least one wall is required.
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        ' This is a shared value: a later column construction writes the column label over it, and
        ' a wall construction writes it back.
        EnumData.MBZCDGD_T = "墙"
        Dim TopHeightReadly As Boolean = False
        Dim BotHeightReadly As Boolean = False '底高度mm 
        Dim MBZCBotHeightReadly As Boolean = False '模板支撑底高度 
        Dim TopLevelReadly As Boolean = False '顶标高
        Dim BotLevelReadly As Boolean = False '是否已经判断了
        Dim TQDGradeReadly As Boolean = False '是否已经判断了
        Dim ZHReadly As Boolean = False '是否已经判断了
        Dim PMPositionReadly As Boolean = False
        Dim LCPositionReadly As Boolean = False
        Dim BeiZhuReadly As Boolean = False
        Dim SSLCReadly As Boolean = False
        Dim BYXWallReadly As Boolean = False
        Dim KSLevelReadly As Boolean = False
        Dim CcdgdReadly As Boolean = False
        Dim JggdReadly As Boolean = False


        Dim ind As Integer = 0
        For Each elem As Element In elems
            If ind = 0 Then
                ' 设置默认值
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _MBZCBotHeight = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _ZH = GetKeyAndProperValue(elem, "砖厚mm", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _LCPosition = GetKeyAndProperValue(elem, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _BYXWall = GetKeyAndProperValue(elem, "是否为轮廓编辑", doc)
                ' 是否扣门窗洞 is read from the first element only and has no latch, so it keeps that
                ' value even when other walls differ.
                _MCDReduce = GetKeyAndProperValue(elem, "是否扣门窗洞", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                ' 成槽顶高度 and 加灌高度 are compared like the other labels, but only the 地下连续墙 list shows
                ' them.
                _Ccdgd = GetKeyAndProperValue(elem, "成槽顶高度", doc)
                _Jggd = GetKeyAndProperValue(elem, "加灌高度", doc)
                ind += 1
            Else
                ' Example: top heights 3000, 2800, 3000. The second wall blanks _TopHeight and
                ' latches, so the third wall is never read for this label.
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
                        ' A strength mismatch also marks TQDGrade read-only, and nothing in this
                        ' constructor sets it back.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If Not ZHReadly Then
                    If _ZH <> GetKeyAndProperValue(elem, "砖厚mm", doc) Then
                        ZHReadly = True
                        _ZH = ""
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
                If Not BYXWallReadly Then
                    If _BYXWall <> GetKeyAndProperValue(elem, "是否为轮廓编辑", doc) Then
                        BYXWallReadly = True
                        _BYXWall = ""
                    End If
                End If
                If Not KSLevelReadly Then
                    If _KSLevel <> GetKeyAndProperValue(elem, "抗渗等级", doc) Then
                        KSLevelReadly = True
                        _KSLevel = ""
                    End If
                End If
                If Not CcdgdReadly Then
                    If _Ccdgd <> GetKeyAndProperValue(elem, "成槽顶高度", doc) Then
                        CcdgdReadly = True
                        _Ccdgd = ""
                    End If
                End If
                If Not JggdReadly Then
                    If _Jggd <> GetKeyAndProperValue(elem, "加灌高度", doc) Then
                        JggdReadly = True
                        _Jggd = ""
                    End If
                End If
                ind += 1
            End If
        Next
        ' 判断类型，显示不同的属性
        Dim names As String() = Nothing
        ' The two masonry wall types show 砖厚 (ZH) and leave out strength and the impermeability
        ' grade.
        If _ClassName = "砌体外墙" OrElse _ClassName = "砌体内墙" Then
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "ZH", "LCPosition", "BeiZhu", "SSLC", "BYXWall"}
        ElseIf _ClassName = "砖基础" Then
            ' 砖基础 has the shortest list: it drops 模板支撑底高度, 楼层位置, strength and BYXWall.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "TopLevel", "BotLevel", "BeiZhu", "SSLC"}
        ElseIf _ClassName = "砼外墙" OrElse _ClassName = "砼内墙" OrElse _ClassName = "预制外墙" OrElse _ClassName = "预制内墙" OrElse _ClassName = "预制女儿墙" Then
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "BYXWall", "KSLevel"}
        ElseIf _ClassName = "地下连续墙" Then
            ' 地下连续墙 replaces 模板支撑底高度 with 成槽顶高度 and 加灌高度, and otherwise matches the concrete list.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "Ccdgd", "Jggd", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "BYXWall", "KSLevel"}
        ElseIf _ClassName = "人防门框墙" Then
            ' Holds the same names as the concrete list, with KSLevel placed right after TQDGrade.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "KSLevel", "LCPosition", "BeiZhu", "SSLC", "BYXWall"}
        Else
            ' The fallback for any other type label, including an empty one, shows neither ZH nor
            ' KSLevel.
            names = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight", "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "BYXWall"}
        End If
        ' Everything is switched off before the chosen list is switched on; reversing the loops
        ' would hide every property.
        For Each StrName As String In m_AllPNames
            SetPropertyVisibility(Me, StrName, False)
        Next
        For Each StrName As String In names
            SetPropertyVisibility(Me, StrName, True)
        Next
    End Sub

End Class
