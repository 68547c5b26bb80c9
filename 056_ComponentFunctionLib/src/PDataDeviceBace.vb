' Merges the keyed parameter values of several selected elements into one record. A field keeps
' the first element's value while all later elements match it, and is blanked to "" on the first
' mismatch. Lookups go through GetKeyAndProperValue with the document passed in. TQDGrade
' additionally goes through SetPropertyReadOnly when strengths differ. Visibility is reset
' afterwards: all of m_AllPNames is hidden, then the eleven names filled here are shown.
Imports Autodesk.Revit.DB

Public Class PDataDeviceBace
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' An empty or null elems list fails here, before any value is read; m_OneElem holds the
        ' first element.
        m_OneElem = elems(0)
        Dim bDHeightDiff As Boolean = False
        Dim bBDHeightDiff As Boolean = False

        Dim bFTopLevelDiff As Boolean = False
        Dim bFBotLevelDiff As Boolean = False
        Dim bQDGradeDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False
        Dim bKSLevelDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            ' The first element fills every field, including the three identity fields that are
            ' never compared later; no "平面位置" value is read for this type.
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
                ' Each guard skips the lookup once its flag is set, so at most one mismatch per
                ' key is recorded. The blank "" is never compared against a later element's empty
                ' value.
                If bDHeightDiff = False Then
                    Dim height1 As String = GetKeyAndProperValue(elem, "顶高度mm", doc)
                    If _TopHeight <> height1 Then
                        bDHeightDiff = True
                        _TopHeight = ""
                    End If
                End If
                If bBDHeightDiff = False Then
                    Dim height2 As String = GetKeyAndProperValue(elem, "底高度mm", doc)
                    If _BotHeight <> height2 Then
                        bBDHeightDiff = True
                        _BotHeight = ""
                    End If
                End If

                If bFTopLevelDiff = False Then
                    Dim toplevel As String = GetKeyAndProperValue(elem, "顶标高m", doc)
                    If _TopLevel <> toplevel Then
                        bFTopLevelDiff = True
                        _TopLevel = ""
                    End If
                End If
                If bFBotLevelDiff = False Then
                    Dim botlevel As String = GetKeyAndProperValue(elem, "底标高m", doc)
                    If _BotLevel <> botlevel Then
                        bFBotLevelDiff = True
                        _BotLevel = ""
                    End If
                End If

                If bQDGradeDiff = False Then
                    Dim lc_prop As String = GetKeyAndProperValue(elem, "强度", doc)
                    If Me._TQDGrade <> lc_prop Then
                        bQDGradeDiff = True
                        Me._TQDGrade = ""
                        ' Only a differing strength triggers the read-only call; matching
                        ' strengths leave TQDGrade's read-only state to whatever was already set.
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

                ' index is only tested against zero, so its exact count does not matter beyond the
                ' first element.
                index += 1
            End If
        Next
        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' Hiding every known name before showing the chosen ones makes the shown set exactly
            ' this class's list, whatever an earlier state left visible.
            SetPropertyVisibility(Me, pName, False)
        Next
        ' These names must match the property names SetPropertyVisibility looks up; a misspelt
        ' entry would simply leave that field hidden.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight",
            "TopLevel", "BotLevel", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next

    End Sub
End Class
