''' <summary>
''' The project's floors, in the order of the model's levels, as the modelling module last read them.
''' </summary>
Public Class FloorManager
    Public Sub New(ByVal floors As List(Of FloorLevel))
        Me.Floors = floors
    End Sub

    Public ReadOnly Property Floors As List(Of FloorLevel)
End Class
