' Holds descriptive data about one Revit element: its names, group, speciality, type, family,
' description, ElementId, optional link type id and source document path. RevitDocName has no
' setter of its own and is filled only when PathName is assigned.
Imports Autodesk.Revit.DB

Public Class ElemInfo
    Public Sub New()

    End Sub
    Property ElemName As String = ""
    Property GroupName As String = ""
    Property SpecialityName As String = ""
    Property TypeName As String = ""
    Property FamilyName As String = ""
    Property Description As String = ""
    Property ElemId As New ElementId(-1)
    Property AlreadyClass As String = ""
    ReadOnly Property RevitDocName As String
        Get
            Return m_RevitDocName
        End Get
    End Property
    Dim m_RevitDocName As String = ""
    Dim m_PathName As String = ""
    Property PathName() As String
        Get
            Return m_PathName
        End Get
        Set(value As String)
            ' The name is taken from after the last backslash and then cut at the last dot:
            ' "C:\Proj\Tower.v2.rvt" gives "Tower.v2", and a value with neither character is kept
            ' whole.
            If value.LastIndexOf("\") > -1 Then
                m_RevitDocName = value.Substring(value.LastIndexOf("\") + 1)
            Else
                m_RevitDocName = value
            End If
            If m_RevitDocName.LastIndexOf(".") > -1 Then
                m_RevitDocName = m_RevitDocName.Substring(0, m_RevitDocName.LastIndexOf("."))
            End If
            m_PathName = value
        End Set
    End Property

    Public Property LinkTypeId As ElementId = Nothing
End Class
