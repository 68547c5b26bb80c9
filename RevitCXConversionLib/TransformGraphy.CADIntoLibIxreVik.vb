Imports Autodesk.Revit.DB
Imports CadLib

' What 069 CADIntoLibIxreVik (RevitCPUClass, a side face seen flat) calls on TransformGraphy, written from that
' caller: the point on a vertical plane, in millimetres as XYToPointDouble gives it on the plan.
Partial Public Module TransformGraphy
    ''' <summary>The point's X and Z in millimetres (seen along Y); Y is dropped.</summary>
    Public Function XZToPointDouble(ByVal pt As XYZ) As PointDouble
        Return New PointDouble(pt.X * MILLIMETERS, pt.Z * MILLIMETERS)
    End Function

    ''' <summary>The point's Y and Z in millimetres (seen along X); X is dropped.</summary>
    Public Function YZToPointDouble(ByVal pt As XYZ) As PointDouble
        Return New PointDouble(pt.Y * MILLIMETERS, pt.Z * MILLIMETERS)
    End Function
End Module
