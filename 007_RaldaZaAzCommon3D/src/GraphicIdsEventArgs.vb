' Passes a set of graphic IDs to event handlers as a read-only view; a null array leaves
' GraphicIdItem as Nothing, not an empty collection.
Imports System.Collections.ObjectModel

Public Class GraphicIdsEventArgs
    Inherits EventArgs
    Private ReadOnly _graphicIdItem As ReadOnlyCollection(Of Integer)
    Public ReadOnly Property GraphicIdItem As ReadOnlyCollection(Of Integer)
        Get
            Return _graphicIdItem
        End Get
    End Property
    Public Sub New(graphicIds() As Integer)
        _graphicIdItem = Nothing
        If graphicIds IsNot Nothing Then _graphicIdItem = New ReadOnlyCollection(Of Integer)(graphicIds)
    End Sub
End Class
