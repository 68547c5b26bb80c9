' Fallback property data for elements of other kinds: only the first element's 构件名称 is read, and
' of all names in m_AllPNames only FamilyName is switched back on.
Imports Autodesk.Revit.DB

Public Class PDataOther
    Inherits PDataBase

    Public Sub New(doc As Document, elems As List(Of Element))
        Me.doc = doc
        m_OneElem = elems(0)
        _FamilyName = GetKeyAndProperValue(m_OneElem, "构件名称", doc)

        Dim OnlyShowNames As String() = {"FamilyName"}

        Dim AllNames As String() = m_AllPNames

        For Each StrName As String In AllNames
            SetPropertyVisibility(Me, StrName, False)
        Next
        For Each StrName As String In OnlyShowNames
            SetPropertyVisibility(Me, StrName, True)
        Next
    End Sub

End Class
