Imports Autodesk.Revit.DB

' What 024's DrawBitmapClass calls on TransformGraphy for 068 LogoInfomation's rebar sketches, written from the
' caller: the plane frame of GetRelativeCoordinate, with its X axis set along the world's X.
Partial Public Module TransformGraphy
    ''' <summary>
    ''' The plane frame of a flat outline (as GetRelativeCoordinate), its X axis the world X laid into the plane
    ''' (the world Y where X stands across the plane), Y the X axis turned a quarter about the plane's normal.
    ''' False when the outline spans no plane.
    ''' </summary>
    Public Function GetRelativeCoordinateDefineXAxis(ByVal closeCurveArr As CurveArray, ByRef cutLine As Line, ByRef normalLine As Line, ByRef basePnt As XYZ,
                                                     ByRef RDirVec As XYZ, ByRef UDirVec As XYZ, ByRef projectDir As String) As Boolean
        If Not GetRelativeCoordinate(closeCurveArr, cutLine, normalLine, basePnt, RDirVec, UDirVec, projectDir) Then Return False
        Dim normal As XYZ = RDirVec.CrossProduct(UDirVec).Normalize()
        Dim x As XYZ = XYZ.BasisX - normal * XYZ.BasisX.DotProduct(normal)
        If x.GetLength() < 0.000001 Then x = XYZ.BasisY - normal * XYZ.BasisY.DotProduct(normal)
        RDirVec = x.Normalize()
        UDirVec = normal.CrossProduct(RDirVec).Normalize()
        cutLine = Line.CreateBound(basePnt, basePnt + RDirVec)
        normalLine = Line.CreateBound(basePnt, basePnt + UDirVec)
        Return True
    End Function
End Module
