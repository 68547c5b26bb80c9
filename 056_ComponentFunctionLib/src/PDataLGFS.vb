' Combines the bottom height, bottom level, remark and floor values of a set of selected elements.
' Each value is kept only if every element agrees, otherwise it becomes "". Values come from
' GetKeyAndProperValue, and at the end only seven names stay visible.
Imports Autodesk.Revit.DB

Public Class PDataLGFS
    Inherits PDataBase
    ''' <summary>
    ''' 连廊飞随构件 梁 项目
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elems"></param>
    Public Sub New(doc As Document, elems As List(Of Element)) 'select more than one elem.
        Me.doc = doc
        ' Reading elems(0) requires a non-empty list; the first element is stored in m_OneElem.
        m_OneElem = elems(0)
        Dim bTopHeightDiff As Boolean = False
        Dim bBotHeightDiff As Boolean = False

        Dim bTopLevelDiff As Boolean = False
        Dim bBotLevelDiff As Boolean = False
        Dim bBeiZhuDiff As Boolean = False
        Dim bSSLCDiff As Boolean = False

        Dim index As Integer = 0
        For Each elem As Element In elems
            If index = 0 Then
                ' Identity fields are taken from the first element only; no top height, top level
                ' or strength is read for this type.
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                index += 1
            Else
                ' Example: bottom heights "0", "0", "-50" keep "0" until the third element, which
                ' blanks the field and sets the flag so no more lookups happen for that key.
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

                ' index moves past zero after the first element, so every later element takes this
                ' comparison branch.
                index += 1
            End If
        Next

        '默认是参数不可见
        For Each pName As String In m_AllPNames
            ' Hide everything in m_AllPNames first, then re-show the list below; the order decides
            ' which fields end up visible.
            SetPropertyVisibility(Me, pName, False)
        Next
        Dim propNames As String() = {"ClassName", "FamilyName", "FamilyType", "BotHeight", "BotLevel", "BeiZhu", "SSLC"}
        For Each pName As String In propNames
            SetPropertyVisibility(Me, pName, True)
        Next
    End Sub
End Class
