' Merges parameter values of several selected elements into one record. A field keeps the first
' element's value while later elements match it, and blanks to "" on the first mismatch. Top
' height, bottom height, bottom level, strength, remark, floor and the "抗渗等级" key are compared.
' The identity fields come from the first element alone. A strength mismatch also sends TQDGrade
' to SetPropertyReadOnly, and the visible names are reset at the end.
Imports Autodesk.Revit.DB

Public Class PDataPD
    Inherits PDataBase
    ''' <summary>
    ''' 配电 项目
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' elems must hold at least one element, because elems(0) is read unconditionally.
        m_OneElem = elems(0)
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bTopLevelDiff As Boolean = False
        Dim bBotLevelDiff As Boolean = False
        Dim bTQDGradeDiff As Boolean = False
        Dim bPMPositionDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False
        Dim bKSLevelDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            ' No "顶标高m" or "平面位置" value is read for this type, so those fields keep whatever value
            ' they already had.
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
                ' Each flag stops further lookups for its key once a difference is found. This
                ' saves GetKeyAndProperValue calls and keeps the blank result fixed.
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
                        ' The read-only call happens at most once, at the first element whose
                        ' strength differs from the first element's.
                        SetPropertyReadOnly(Me, "TQDGrade", True)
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

                ' Only the zero test on index matters; it marks the first element as the seed.
                index += 1
            End If
        Next

        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' Resetting all names to hidden before showing this list makes the visible set
            ' independent of what was visible before.
            SetPropertyVisibility(Me, pName, False)
        Next
        ' Shown names, used as they stand; TopLevel is absent here, so that field stays hidden.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight",
             "BotLevel", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
