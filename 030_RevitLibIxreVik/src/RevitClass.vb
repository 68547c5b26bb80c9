''' <summary>
''' State of the open project that the library's callers share.
''' </summary>
Public Class RevitClass
    ''' <summary>
    ''' Floors that a caller has already worked out (027 sets it before a calculation run); while it holds floors,
    ''' RevitDBOClass.GetRevitFloor returns it instead of reading the levels again.
    ''' </summary>
    Public Shared RevitFloorList As List(Of FloorDefinition)

    ''' <summary>
    ''' True while a whole-project run is going on: RevitFloorClass then keeps its floor-level caches between calls
    ''' instead of building them again on each call.
    ''' </summary>
    Public Shared IsPro As Boolean = False
End Class
