''' <summary>
''' Calls whose form differs between Revit versions, in one form for the callers.
''' </summary>
Public Class VesionHelper
    ''' <summary>The plane through the origin with the normal (Plane.CreateByNormalAndOrigin from 2017 on).</summary>
    Public Shared Function CreateByNormalAndOriginEx(ByVal normal As XYZ, ByVal origin As XYZ) As Plane
        Return Plane.CreateByNormalAndOrigin(normal, origin)
    End Function
End Class
