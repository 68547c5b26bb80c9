' RebarFunc.GraphicOperation: the plane-geometry helpers that CxToolClass calls (the member's faces in order of
' height, the bounding rectangle of an outline, a plan segment made a model line), and the bounding outline of a
' member's lines that 009's and 027's rebar-tool documents set as CxToolElement.MbrObjGrapghy; written from those calls.
Imports Autodesk.Revit.DB
Imports CadLib

Partial Public Class GraphicOperation
    ''' <summary>Sorts the faces by height (their origin's Z), the highest first, as the member is seen from above.</summary>
    Public Shared Sub SortPlanarFace(ByVal faces As List(Of PlanarFace))
        If faces Is Nothing Then Return
        Dim sorted = faces.OrderByDescending(Function(f) f.Origin.Z).ToList()
        faces.Clear()
        faces.AddRange(sorted)
    End Sub

    ''' <summary>The bounding rectangle of an outline (CxGeometryLib's Cx2DGeometry.GetObjMbr).</summary>
    Public Shared Function GetObjMbr(ByVal obj As GraphicsBlock) As MBRVar
        Return CxGeometryLib.Cx2DGeometry.GetObjMbr(obj)
    End Function

    ''' <summary>
    ''' The bounding rectangle of all the blocks as a closed polyline (its first corner repeated at the end); Nothing
    ''' for no blocks.
    ''' </summary>
    Public Shared Function GetObjsMbrGraphy(ByVal objs() As GraphicsBlock) As GraphicsBlock
        If objs Is Nothing Then Return Nothing
        Dim first As Boolean = True
        Dim xMin, xMax, yMin, yMax As Double
        For Each obj As GraphicsBlock In objs
            If obj Is Nothing Then Continue For
            Dim mbr As MBRVar = GetObjMbr(obj)
            If first OrElse mbr.XMin < xMin Then xMin = mbr.XMin
            If first OrElse mbr.XMax > xMax Then xMax = mbr.XMax
            If first OrElse mbr.YMin < yMin Then yMin = mbr.YMin
            If first OrElse mbr.YMax > yMax Then yMax = mbr.YMax
            first = False
        Next
        If first Then Return Nothing
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy({New PointDouble(xMin, yMin), New PointDouble(xMax, yMin),
            New PointDouble(xMax, yMax), New PointDouble(xMin, yMax), New PointDouble(xMin, yMin)})
    End Function

    ''' <summary>
    ''' The model line (feet) from plan point sPt to ePt (mm) at height z (mm); ts, when given, then moves it into place.
    ''' </summary>
    Public Shared Function PointDoubleToCurve(ByVal sPt As PointDouble, ByVal ePt As PointDouble, ByVal z As Double,
                                              ByVal ts As Transform) As Curve
        Dim p1 As New XYZ(sPt.X / 304.8, sPt.Y / 304.8, z / 304.8)
        Dim p2 As New XYZ(ePt.X / 304.8, ePt.Y / 304.8, z / 304.8)
        If ts IsNot Nothing Then
            p1 = ts.OfPoint(p1)
            p2 = ts.OfPoint(p2)
        End If
        Return Line.CreateBound(p1, p2)
    End Function
End Class
