''' <summary>
''' Flat tree record: each item links to its parent through ParentID and carries display Text, an
''' Order that is 0 unless given, and two free string tags. The empty constructor leaves every
''' property at its default.
''' </summary>
Public Class TreeNodeItem
    Public Property ID As Integer
    Public Property ParentID As Integer
    Public Property Text As String
    Public Property Order As Integer
    Public Property Tag As String
    Public Property Tag1 As String
    Public Sub New(id As Integer, parentId As Integer, text As String, Optional order As Integer = 0)
        Me.ID = id
        Me.ParentID = parentId
        Me.Text = text
        Me.Order = order
    End Sub
    Public Sub New()
    End Sub
End Class
