' Builds one property record for a multi-element selection. It reads keyed values through
' GetKeyAndProperValue and keeps each value only while all elements agree. Alongside the usual
' heights, levels, strength, remark, floor and "抗渗等级" values, it also tracks "模板支撑底高度" in
' MBZCBotHeight. On the first mismatch for a key the field becomes "" and that key is no longer
' read. A strength mismatch calls SetPropertyReadOnly on TQDGrade. Visibility is reset at the end
' to the twelve names listed.
Imports Autodesk.Revit.DB

Public Class PDataStair
    Inherits PDataBase
    ''' <summary>
    ''' 楼梯 项目
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' An empty selection fails here with ArgumentOutOfRangeException; m_OneElem keeps the
        ' first element.
        m_OneElem = elems(0)
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bgjmbzcheightDiff As Boolean = False

        Dim bTopLevelDiff As Boolean = False
        Dim bBotLevelDiff As Boolean = False
        Dim bTQDGradeDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False
        Dim bKSLevelDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            ' The first element seeds every field; ClassName, FamilyName and FamilyType are never
            ' checked against other elements.
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                ' MBZCBotHeight is read from the "模板支撑底高度" key and compared like the other values.
                _MBZCBotHeight = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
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

                ' Example: values "120", "120", "150" leave "120" after the second element and ""
                ' after the third. Any later elements are no longer read for this key.
                If bgjmbzcheightDiff = False Then
                    Dim bzcheight As String = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                    If _MBZCBotHeight <> bzcheight Then
                        bgjmbzcheightDiff = True
                        _MBZCBotHeight = ""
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
                        ' Strength is the only compared field whose mismatch also changes a
                        ' property's read-only state.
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

                ' index counts elements, but the code only checks whether it is zero.
                index += 1
            End If
        Next
        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' All names are hidden first so that the list below defines the complete visible set.
            SetPropertyVisibility(Me, pName, False)
        Next

        ' MBZCBotHeight is included here, so its merged value, or "" when the values differ, is
        ' shown.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "TopHeight", "BotHeight",
             "MBZCBotHeight", "TopLevel", "BotLevel", "TQDGrade", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
