' Converts a CxBoundingBox to a GeRange3d, turning its Min and Max into points via ToPoint3d.
Imports CXSolidClass
Imports BIMBaseCS.Geometry
Imports BIMBaseCS

Public Module CxBoundingBoxExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToRange3d(a As CxBoundingBox) As GeRange3d
        Return GeRange3d.create(a.Min.ToPoint3d(), a.Max.ToPoint3d())
    End Function
End Module
