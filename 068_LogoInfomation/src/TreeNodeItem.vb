''' <summary>
''' Holds tree node data: an ID and parent ID that link nodes, display text, a sort order, and two
''' free string tags.
''' </summary>
Public Class TreeNodeItem
    Public Sub New(id As Integer, parentId As Integer, text As String, Optional order As Integer = 0)
        Me.ID = id
        Me.ParentID = parentId
        Me.Text = text
        Me.Order = order
    End Sub
    Public Sub New()

    End Sub

    Public Property ID As Integer
    Public Property ParentID As Integer
    Public Property Text As String
    Public Property Order As Integer
    Public Property Tag As String
    Public Property Tag1 As String
End Class
