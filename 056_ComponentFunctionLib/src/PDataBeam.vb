' Builds the property-panel data for one or more selected beam-like elements, reading each value
' through GetKeyAndProperValue by its parameter key. The first element seeds every field, and each
' later element is compared field by field; a field that differs is blanked to "" and is no longer
' checked. The constructor then hides every name in m_AllPNames and shows only the list picked by
' the first element's ClassName. It also sets the shared EnumData.MBZCDGD_T before any value is
' read, so other code reading that value sees "梁" once a beam panel is built.
Imports Autodesk.Revit.DB

Public Class PDataBeam
    Inherits PDataBase
    ''' <summary>
    ''' elems must hold at least one element, because elems(0) is read before the loop. An empty
    ''' list throws here, before any field is set.
    ''' </summary>
    Public Sub New(ByVal doc As Document, ByVal elems As List(Of Element))
        Me.doc = doc
        Me.m_OneElem = elems(0)
        ' This writes shared static state rather than instance state, and the value persists after
        ' the constructor returns.
        EnumData.MBZCDGD_T = "梁"
        ' Each local flag latches to True on the first mismatch of its field. Once set, that field
        ' stays "" and no later element is compared for it.
        Dim _TopHeight As Boolean = False '一个bool变量区分顶高度是否一样
        Dim _BotHeight As Boolean = False
        Dim _MBZCBotHeight As Boolean = False '一个bool变量区分模板支撑底高度是否一样
        Dim _TopLevel As Boolean = False
        Dim _BotLevel As Boolean = False
        Dim _TQDGrade As Boolean = False
        Dim _DBGZLength As Boolean = False
        Dim _PMPosition As Boolean = False
        Dim _LCPosition As Boolean = False
        Dim _BeiZhu As Boolean = False
        Dim _SSLC As Boolean = False
        Dim _KSLevel As Boolean = False

        ' calct is 0 only on the first pass, which sends the first element to the seeding branch;
        ' every later element goes to the comparing branch.
        Dim calct = 0 '第一个循环放最简单的赋值：
        Dim eletypes() As String
        For Each eachelem In elems
            If calct = 0 Then
                ' ClassName, FamilyName and FamilyType come from the first element only and are
                ' never compared. A mixed selection therefore shows the first element's names and
                ' gets its visible list.
                Me._ClassName = GetKeyAndProperValue(eachelem, "构件类型", doc)
                Me._FamilyName = GetKeyAndProperValue(eachelem, "构件名称", doc)
                Me._FamilyType = GetKeyAndProperValue(eachelem, "族类型", doc)
                Me._TopHeight = GetKeyAndProperValue(eachelem, "顶高度mm", doc)
                Me._BotHeight = GetKeyAndProperValue(eachelem, "底高度mm", doc)
                Me._MBZCBotHeight = GetKeyAndProperValue(eachelem, "模板支撑底高度", doc)
                Me._TopLevel = GetKeyAndProperValue(eachelem, "顶标高m", doc)
                Me._BotLevel = GetKeyAndProperValue(eachelem, "底标高m", doc)
                Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)
                Me._DBGZLength = GetKeyAndProperValue(eachelem, "单边搁置长度", doc)
                Me._PMPosition = GetKeyAndProperValue(eachelem, "平面位置", doc)
                Me._LCPosition = GetKeyAndProperValue(eachelem, "楼层位置", doc)
                Me._BeiZhu = GetKeyAndProperValue(eachelem, "备注", doc)
                Me._SSLC = GetKeyAndProperValue(eachelem, "所属楼层", doc)
                Me._KSLevel = GetKeyAndProperValue(eachelem, "抗渗等级", doc)
                calct += 1
            Else '当第二个选择的梁与之前不一样时，返回空,随后只需比较topheight,botheight,topLevel,botLevel,是否一致。
                ' Example: 顶高度mm values of 300, 300 and 450 keep 300 through the second element,
                ' then blank the field at the third. A fourth element with 300 would not restore
                ' it, because the flag skips the check.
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
                If Not _MBZCBotHeight Then
                    If Not (Me._MBZCBotHeight = GetKeyAndProperValue(eachelem, "模板支撑底高度", doc)) Then
                        _MBZCBotHeight = True
                        Me._MBZCBotHeight = ""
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
                If Not _TQDGrade Then
                    If Not (Me._TQDGrade = GetKeyAndProperValue(eachelem, "强度", doc)) Then
                        _TQDGrade = True
                        Me._TQDGrade = ""
                        ' Unlike the other fields, a differing strength also marks TQDGrade
                        ' read-only. Nothing in this constructor sets it back to writable.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If
                If Not _DBGZLength Then
                    If Not (Me._DBGZLength = GetKeyAndProperValue(eachelem, "单边搁置长度", doc)) Then
                        _DBGZLength = True
                        Me._DBGZLength = ""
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
            ' Every name is hidden first so that only the list chosen below ends up visible.
            ' Running the two loops in the other order would leave all properties hidden.
            SetPropertyVisibility(Me, PNAME, False)
        Next
        '选还可选的：
        eletypes = New String() {}
        ' If the first element's ClassName matches no case, eletypes stays empty and every
        ' property remains hidden. DBGZLength is shown only for the 过梁 group, and MBZCBotHeight
        ' only for the first group.
        Select Case Me._ClassName
            Case "框架梁", "独立梁", "次梁", "连梁", "暗梁", "楼梯梁", "预制梁"
                eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "QDDGD", "ZDDGD", "MBZCBotHeight", "QDDBG", "ZDDBG", "TQDGrade", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
            Case "过梁", "窗台", "压顶"
                eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "QDDGD", "ZDDGD", "QDDBG", "ZDDBG", "TQDGrade", "DBGZLength", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
            Case "圈梁", "反梁"
                eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "QDDGD", "ZDDGD", "QDDBG", "ZDDBG", "TQDGrade", "PMPosition", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
            Case "腰线", "挑檐天沟"
                ' This group uses the TopHeight and TopLevel names where the other groups use
                ' QDDGD and QDDBG. It also leaves out the bottom values and both position
                ' properties.
                eletypes = New String() {"ClassName", "FamilyName", "FamilyType", "TopHeight", "TopLevel", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        End Select
        For Each eachPNAME In eletypes
            ' Each name passed here must match a property name that SetPropertyVisibility can find
            ' on this object.
            SetPropertyVisibility(Me, eachPNAME, True)
        Next
    End Sub
End Class
