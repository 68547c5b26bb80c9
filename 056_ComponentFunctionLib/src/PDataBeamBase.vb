' Builds one combined property record for a multi-element selection. For each element it reads
' keyed parameter values through GetKeyAndProperValue and keeps a value only when every element
' agrees. The first element seeds every field. Each later element is compared key by key, and the
' first mismatch blanks that field to "" and stops further lookups for that key. A mismatch on the
' "强度" key also calls SetPropertyReadOnly for TQDGrade. Finally every name in m_AllPNames is
' hidden and a fixed list of names is made visible again.
Imports Autodesk.Revit.DB

Public Class PDataBeamBase
    Inherits PDataBase
    ''' <summary>
    ''' 梁 框架 只读 只读 只读
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' elems(0) is read before the loop, so an empty list raises ArgumentOutOfRangeException
        ' and a null list a NullReferenceException. The first element is kept in m_OneElem for
        ' later use.
        m_OneElem = elems(0)
        ' One flag per compared key. Once a flag is True the key is known to differ and is not
        ' read again, so a blanked field is never compared with a later element that happens to
        ' carry "".
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bTopLevelDiff As Boolean = False
        Dim bBotLevelDiff As Boolean = False
        Dim bTQDGradeDiff As Boolean = False
        Dim bPMPositionDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False ' 所属楼层
        Dim bKSLevelDiff As Boolean = False ' 抗渗等级
        ' index only separates the first element from the rest; any value above zero sends an
        ' element to the comparison branch.
        Dim index As Integer = 0
        For Each elem As Element In elems
            If index = 0 Then
                ' ClassName, FamilyName and FamilyType come from the first element only and are
                ' never compared with the other elements.
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
                ' Example: top heights "300", "300", "450", "300" keep "300" through the second
                ' element and blank the field at the third. The fourth element is not read, so the
                ' result is "".
                If bTopHeightDiff = False Then
                    Dim height1 As String = GetKeyAndProperValue(elem, "顶高度mm", doc)
                    If _TopHeight <> height1 Then
                        bTopHeightDiff = True
                        _TopHeight = ""
                    End If
                End If
                If bBotHeightDiff = False Then
                    Dim height2 As String = GetKeyAndProperValue(elem, "底高度mm", doc)
                    If _BotHeight <> height2 Then
                        bBotHeightDiff = True
                        _BotHeight = ""
                    End If
                End If

                If bTopLevelDiff = False Then
                    Dim toplevel As String = GetKeyAndProperValue(elem, "顶标高m", doc)
                    If _TopLevel <> toplevel Then
                        bTopLevelDiff = True
                        _TopLevel = ""
                    End If
                End If
                If bBotLevelDiff = False Then
                    Dim botlevel As String = GetKeyAndProperValue(elem, "底标高m", doc)
                    If _BotLevel <> botlevel Then
                        bBotLevelDiff = True
                        _BotLevel = ""
                    End If
                End If

                If bTQDGradeDiff = False Then
                    Dim lc_prop As String = GetKeyAndProperValue(elem, "强度", doc)
                    If Me._TQDGrade <> lc_prop Then
                        bTQDGradeDiff = True
                        Me._TQDGrade = ""
                        ' Besides blanking the value, a strength mismatch calls
                        ' SetPropertyReadOnly on TQDGrade with True; when all elements agree, this
                        ' constructor never makes that call.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If

                If bPMPositionDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "平面位置", doc)
                    If Me._PMPosition <> _prop Then
                        bPMPositionDiff = True
                        Me._PMPosition = ""
                    End If
                End If
                If bBeiZhuDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "备注", doc)
                    If Me._BeiZhu <> _prop Then
                        bBeiZhuDiff = True
                        Me._BeiZhu = ""
                    End If
                End If

                If bSSLCDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "所属楼层", doc)
                    If Me._SSLC <> _prop Then
                        bSSLCDiff = True
                        Me._SSLC = ""
                    End If
                End If

                If bKSLevelDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "抗渗等级", doc)
                    If Me._KSLevel <> _prop Then
                        bKSLevelDiff = True
                        Me._KSLevel = ""
                    End If
                End If

                index += 1
            End If
        Next
        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' Every name in m_AllPNames is hidden first, so only the names listed below end up
            ' shown; running the two loops in the other order would leave everything hidden.
            SetPropertyVisibility(Me, pName, False)
        Next
        ' Only the names in this array are switched back on, passed as they stand. A field filled
        ' above stays hidden unless its property name appears here.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "QDDGD", "ZDDGD",
            "QDDBG", "ZDDBG", "TQDGrade", "PMPosition", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
