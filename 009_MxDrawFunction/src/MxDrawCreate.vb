Imports MxDrawXLib

' MxDrawCreate (absent from the tree): the drawing's values that the rebar tool's commands make, written from their
' calls.
Public Class MxDrawCreate
    ''' <summary>A point of the drawing at (x, y), z 0.</summary>
    Public Shared Function NewMxDrawPoint(ByVal x As Double, ByVal y As Double) As MxDrawPoint
        Dim pt As New MxDrawPointClass
        pt.x = x
        pt.y = y
        Return pt
    End Function
End Class
