' Merges the parameter values of several selected elements into one record, keeping a value only
' when all elements agree. It compares bottom height, bottom level, strength, the "楼层位置" value,
' remark, floor and "抗渗等级". The first element seeds the fields. Later elements blank a field to ""
' on the first mismatch, and a strength mismatch calls SetPropertyReadOnly on TQDGrade. Visibility
' is reset to a fixed list afterwards.
Imports Autodesk.Revit.DB

Public Class PDataStepAproll
    Inherits PDataBase
    ''' <summary>
    ''' 台阶架 只读 只读  只读
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' elems(0) must exist, so the caller needs to pass a non-empty list.
        m_OneElem = elems(0)
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bBotLevelDiff As Boolean = False
        Dim bTQDGradeDiff As Boolean = False
        Dim bLCPositionDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False
        Dim bKSLevelDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            If index = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                ' No top height or top level is read for this type; those fields are not set here.
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                ' LCPosition is filled from the "楼层位置" key, which only this type reads among these
                ' constructors.
                _LCPosition = GetKeyAndProperValue(elem, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                _KSLevel = GetKeyAndProperValue(elem, "抗渗等级", doc)
                index += 1
            Else
                ' Once a flag is True its key is skipped for every later element, so one mismatch
                ' is enough to blank the field for good.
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
                        ' The read-only call happens only on a strength mismatch; when all
                        ' strengths agree it is never made here.
                        bTQDGradeDiff = True
                        Me._TQDGrade = ""
                        SetPropertyReadOnly(Me, "TQDGrade", True)
                    End If
                End If

                ' Example: values "A", "A", "B" keep "A" through the second element and become ""
                ' at the third.
                If bLCPositionDiff = False Then
                    Dim _prop As String = GetKeyAndProperValue(elem, "楼层位置", doc)
                    If Me._LCPosition <> _prop Then
                        bLCPositionDiff = True
                        Me._LCPosition = ""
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
            ' Hiding every name in m_AllPNames before re-showing this list makes the visible set
            ' exactly the names below.
            SetPropertyVisibility(Me, pName, False)
        Next
        ' LCPosition is shown and no top height or top level name is listed, matching the values
        ' this constructor fills.
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType",
        "BotHeight",
           "BotLevel", "TQDGrade", "LCPosition", "BeiZhu", "SSLC", "KSLevel"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
