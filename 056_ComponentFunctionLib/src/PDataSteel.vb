' Builds property data for selected steel members from the first element's labels. The per-metre
' weight factor and the remark are blanked when another element disagrees, and then every name in
' m_AllPNames is switched off.
Imports Autodesk.Revit.DB

Public Class PDataSteel
    Inherits PDataBase
    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        Dim bzReadly As Boolean = False

        Dim ind As Integer = 0
        For Each elem As Element In elems
            If ind = 0 Then
                _ClassName = GetKeyAndProperValue(elem, "构件类型", doc)
                _FamilyName = GetKeyAndProperValue(elem, "构件名称", doc)
                _FamilyType = GetKeyAndProperValue(elem, "族类型", doc)
                _ZLHSXS = GetKeyAndProperValue(elem, "每延米重量系数", doc)
                _BeiZhu = GetKeyAndProperValue(elem, "备注", doc)
            Else
                ' There is no latch for this label, so every later element is compared. Once
                ' blanked it stays blank, because each later comparison either matches "" or sets
                ' "" again.
                If _ZLHSXS <> GetKeyAndProperValue(elem, "每延米重量系数", doc) Then _ZLHSXS = ""
                If Not bzReadly Then
                    If _BeiZhu <> GetKeyAndProperValue(elem, "备注", doc) Then
                        bzReadly = True
                        _BeiZhu = ""
                    End If
                End If
            End If
            ' ind is incremented for every element here, so only the first pass seeds the fields.
            ind += 1
        Next
        Dim AllNames As String() = m_AllPNames

        For Each StrName As String In AllNames
            SetPropertyVisibility(Me, StrName, False)
        Next
    End Sub

End Class
