' Builds property data for selected steel staircases. All labels, including the per-metre weight
' factor, are seeded from the first element. Each later element is then compared on eight labels,
' and any mismatch blanks that field and latches. Weight factor, plane position and strength keep
' the first element's values and are never compared. At the end every name in m_AllPNames is
' switched off and none is switched back on.
Imports Autodesk.Revit.DB

Public Class PDataSteelStaircase
    Inherits PDataBase
    ''' <summary>
    ''' Needs at least one element; elems(0) throws on an empty list.
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        ' Each flag records that its label already disagreed. Once set, the label is skipped for
        ' every remaining element.
        Dim TopHeightReadly As Boolean = False
        Dim BotHeightReadly As Boolean = False
        Dim MBZCBotHeightReadly As Boolean = False
        Dim TopLevelReadly As Boolean = False
        Dim BotLevelReadly As Boolean = False
        Dim LCPositionReadly As Boolean = False
        Dim BeiZhuReadly As Boolean = False
        Dim SSLCReadly As Boolean = False

        Dim ind As Integer = 0
        For Each elem As Element In elems
            If ind = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _TopHeight = GetKeyAndProperValue(elem, "顶高度mm", doc)
                _BotHeight = GetKeyAndProperValue(elem, "底高度mm", doc)
                ' The weight factor, the plane position and the strength below are taken from the
                ' first element alone.
                _ZLHSXS = GetKeyAndProperValue(elem, "每延米重量系数", doc)
                _MBZCBotHeight = GetKeyAndProperValue(elem, "模板支撑底高度", doc)
                _PMPosition = GetKeyAndProperValue(elem, "平面位置", doc)
                _TopLevel = GetKeyAndProperValue(elem, "顶标高m", doc)
                _BotLevel = GetKeyAndProperValue(elem, "底标高m", doc)
                _TQDGrade = GetKeyAndProperValue(elem, "强度", doc)
                _LCPosition = GetKeyAndProperValue(elem, "楼层位置", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                ind += 1
            Else
                ' Example: bottom heights 0, 0, 300. The first two agree, the third differs, so
                ' _BotHeight becomes "" and stays blank.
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
                ' Floor membership is the last compared label, and it is blanked and latched the
                ' same way as the others.
                If Not SSLCReadly Then
                    If _SSLC <> GetKeyAndProperValue(elem, "所属楼层", doc) Then
                        SSLCReadly = True
                        _SSLC = ""
                    End If
                End If

                ind += 1
            End If
        Next
        ' All names are switched off with no list shown afterwards, unlike the wall and column
        ' types.
        Dim AllNames As String() = m_AllPNames
        For Each StrName As String In AllNames
            SetPropertyVisibility(Me, StrName, False)
        Next
    End Sub

End Class
