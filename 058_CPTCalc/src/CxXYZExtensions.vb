' Converts a CxXYZ to a GePoint3d by copying its X, Y and Z.
Imports CXSolidClass
Imports BIMBaseCS.Geometry
Imports BIMBaseCS

Public Module CxXYZExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPoint3d(a As CxXYZ) As GePoint3d
        Return New GePoint3d(a.X, a.Y, a.Z)
    End Function
End Module
