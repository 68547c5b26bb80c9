''' <summary>
''' Holds a block's name, layer, base point, collection of entities and numeric id.
''' </summary>
Public Class BlockClass
    Public blockName As String
    Public layerName As String
    Public x As Double
    Public y As Double
    Public entityCol As Collection = New Collection
    Public id As Integer
End Class
