' Pairs an element id and a name with a list of beam element ids, which is filled at construction
' either from a whole list or from a single id.
Imports Autodesk.Revit.DB

Public Class BeamReplaceItem
    Public Id As ElementId
    Private _nameStr As String
    Public Property Name() As String
        Get
            Return Me._nameStr
        End Get
        Set(ByVal value As String)
            Me._nameStr = value
        End Set
    End Property
    Public ListBeam As List(Of ElementId) = New List(Of ElementId)
    Public Sub New(ByVal id As ElementId, ByVal name As String, ByVal list As List(Of ElementId))
        Me.Id = id
        Me.Name = name
        ' AddRange copies the ids into this item's own list, so later changes to the passed list
        ' do not change ListBeam.
        Me.ListBeam.AddRange(list)
    End Sub

    Public Sub New(id As ElementId, name As String, elementId As ElementId)
        Me.Id = id
        Me.Name = name
        Me.ListBeam.Add(elementId)
    End Sub

End Class
