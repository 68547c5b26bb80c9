''' <summary>
''' Plain data for one tree entry, which points to its parent through ParentID and ID.
''' </summary>
Public Class TreeNodeModel
    Public Property ParentID As Integer = -1
    Public Property ID As Integer = -1
    Public Property TxtName As String = String.Empty
    Public Property Remark As String = String.Empty
    Public Sub New()

    End Sub
    Public Sub New(pId As Integer, id As Integer, name As String, Optional reamrk As String = "")
        ParentID = pId
        Me.ID = id
        TxtName = name
        Me.Remark = reamrk

    End Sub

    ''' <summary>
    ''' Returning the name lets list and tree controls show the node text directly.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return TxtName
    End Function
End Class
