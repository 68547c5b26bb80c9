' Builds property data for selected rooms. The labels and the six output switches are seeded from
' the first element. Only 备注 and 所属楼层 are compared across the remaining elements, and either is
' blanked for good on its first mismatch. The family name is replaced by the room's own 名称
' parameter. At the end every name in m_AllPNames is switched off and none is switched back on.
Imports Autodesk.Revit.DB
Public Class PDataRoom
    Inherits PDataBase
    ''' <summary>
    ''' elems(0) throws on an empty list, so at least one element is required.
    ''' </summary>
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        Dim IsOutLDMReadly As Boolean = False 'IsOutLDM
        Dim IsOutTPReady As Boolean = False 'IsOutTP
        Dim IsOutTJXReady As Boolean = False 'IsOutTJX
        Dim IsOutQQReady As Boolean = False 'IsOutQQ
        Dim IsOutNQMReady As Boolean = False 'IsOutNQM
        Dim IsOutFSReady As Boolean = False 'IsOutFS
        Dim BeiZhuReadly As Boolean = False
        Dim SSLCReadly As Boolean = False

        Dim ind As Integer = 0
        For Each elem As Element In elems
            If ind = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
                _SSLC = GetKeyAndProperValue(elem, "所属楼层", doc)
                ' The six 是否输出 values come from the first element alone; later elements never
                ' change them.
                _IsOutLDM = GetKeyAndProperValue(elem, "是否输出楼地面", doc)
                _IsOutTP = GetKeyAndProperValue(elem, "是否输出天棚", doc)
                _IsOutTJX = GetKeyAndProperValue(elem, "是否输出踢脚线", doc)
                _IsOutQQ = GetKeyAndProperValue(elem, "是否输出墙裙", doc)
                _IsOutNQM = GetKeyAndProperValue(elem, "是否输出内墙面", doc)
                _IsOutFS = GetKeyAndProperValue(elem, "是否输出防水", doc)

                ' FamilyType is a fixed label here, and the 构件名称 value read just above is
                ' overwritten below.
                _FamilyType = "房间"

                ' Takes the first parameter named 名称. If the element has none, the fixed room
                ' label is used instead.
                Dim RoomNames As IList(Of Parameter) = elem.GetParameters("名称")
                If RoomNames IsNot Nothing AndAlso RoomNames.Count <> 0 Then
                    _FamilyName = RoomNames(0).AsString
                Else
                    _FamilyName = "房间"
                End If
                ind += 1
            Else
                ' Example: remarks "A", "B", "A". The second element differs, so _BeiZhu becomes
                ' "" and latches; the third "A" is never read.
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

                ind += 1
            End If
        Next
        Dim AllNames As String() = m_AllPNames
        For Each StrName As String In AllNames
            SetPropertyVisibility(Me, StrName, False)
        Next
    End Sub
End Class
