' Pairs a Revit element id with a current name, an original name and a list of element ids; both
' constructors fill every field.
Imports Autodesk.Revit.DB

Public Class ElementReplaceItem
    Public Id As ElementId

    Private _nameStr As String

    Private _originName As String

    ''' <summary>
    ''' Created empty here, so constructors append to it; AddRange copies the entries, so later
    ''' changes to the caller's list don't show here.
    ''' </summary>
    Public ListElemIds As New List(Of ElementId)

    Public Property Name As String
        Get
            Return _nameStr
        End Get
        Set(value As String)
            _nameStr = value
        End Set
    End Property

    Public Property OriginName As String
        Get
            Return _originName
        End Get
        Set(value As String)
            _originName = value
        End Set
    End Property

    Public Sub New(id As ElementId, name As String, originName As String, list As List(Of ElementId))
        Me.Id = id
        Me.Name = name
        Me.OriginName = originName
        Me.ListElemIds.AddRange(list)
    End Sub

    ''' <summary>
    ''' Same as above, but starts the list with one id.
    ''' </summary>
    Public Sub New(id As ElementId, name As String, originName As String, elementId As ElementId)
        Me.Id = id
        Me.Name = name
        Me.OriginName = originName
        Me.ListElemIds.Add(elementId)
    End Sub
End Class
