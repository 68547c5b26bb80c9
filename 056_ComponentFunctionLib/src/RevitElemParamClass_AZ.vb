' Derives an element's bottom elevation and its height above its floor level, in millimetres.
' GetAZLevel picks a reference point: the location point, or else the centre point GeometryGraphy
' returns for the location curve. It drops a vertical probe line through that point and takes the
' lowest Z where the line passes through the element's solids. GetAZHeight subtracts the floor
' level's elevation from that value, and both results go through RevitElemParamClass.ChangeType.
Imports Autodesk.Revit.UI
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RevitGeometryLib

Public Class RevitElemParamClass_AZ

    ''' <summary>
    ''' 获得构件的底标高
    ''' </summary>
    ''' <param name="elem">构件（单个）。</param>
    ''' <returns>返回竖直线与构件实体相交部分的最低标高值；无定位时返回 -9999</returns>
    Public Shared Function GetAZLevel(ByVal doc As Document, ByVal elem As Element) As Double
        Dim locationPoint As XYZ = GeometryGraphy.GetLocationPoint(elem)
        If locationPoint Is Nothing Then
            Dim crv As Curve = GeometryGraphy.GetLocationCurve(elem)
            If crv Is Nothing Then
                Return -9999
            Else
                locationPoint = GeometryGraphy.GetCenterPtForCurve(crv)
            End If
        End If
        ' The probe reaches 65 internal units (feet) below and above the point, so it still
        ' crosses solids whose bottom lies far from the location point.
        Dim checkLine As Line = Line.CreateBound(locationPoint - New XYZ(0, 0, 65), locationPoint + New XYZ(0, 0, 65))
        ' 9999 serves as a not-found marker, and each segment endpoint can only lower it.
        Dim result As Double = 9999
        Dim sd As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, elem)
        For Each sld As Solid In sd
            Dim intersectionWithWallCurve As SolidCurveIntersection = sld.IntersectWithCurve(CType(checkLine, Curve), Nothing)
            If intersectionWithWallCurve.SegmentCount = 0 Then Continue For
            For i As Integer = 0 To intersectionWithWallCurve.SegmentCount - 1
                Dim c As Curve = intersectionWithWallCurve.ElementAt(i)
                result = Math.Min(result, c.GetEndPoint(0).Z)
                result = Math.Min(result, c.GetEndPoint(1).Z)
            Next
        Next
        ' If no solid met the line, the marker survives and the location point's own Z is used.
        ' Example: a solid from Z 3 to 10 ft yields endpoints 3 and 10, so the result is 3, and 3
        ' × 304.8 = 914.4 mm goes to ChangeType.
        If result > 9990 Then result = locationPoint.Z
        Return RevitElemParamClass.ChangeType(result * 304.8)
    End Function

    ''' <summary>
    ''' 获得构件相对所在楼层的高度
    ''' </summary>
    ''' <param name="elem">构件（单个）。</param>
    ''' <returns>返回构件底标高与所在楼层标高之差；无法获取时返回 0</returns>
    Public Shared Function GetAZHeight(ByVal doc As Document, ByVal elem As Element) As Double
        Dim levelAZ As Double = GetAZLevel(doc, elem)
        ' -9999 is returned unconverted by GetAZLevel when the element has no location, so that case is tested directly.
        If GeometryGraphy.GetLocationPoint(elem) Is Nothing AndAlso GeometryGraphy.GetLocationCurve(elem) Is Nothing Then Return 0
        Dim floorLevel As Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
        If floorLevel Is Nothing Then Return 0
        ' Both terms are in millimetres here: levelAZ was converted inside GetAZLevel, and the
        ' level elevation in feet is multiplied by 304.8 to match.
        Dim levelcAZ = levelAZ - floorLevel.Elevation * 304.8

        Return RevitElemParamClass.ChangeType(levelcAZ)
    End Function
End Class
