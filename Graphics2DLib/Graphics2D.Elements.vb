' Graphics2DLib: plan drawings of Revit elements — location lines, outlines of members and boards, and their
' top and bottom outlines.
Imports Autodesk.Revit.DB
Imports CadLib

Partial Public Class Graphics2D
    ''' <summary>Normals whose Z is within this of ±1 count as horizontal faces (up or down).</summary>
    Private Const LEVEL_FACE As Double = 0.001
    ''' <summary>Normals whose Z is beyond this face up (or down) at all, sloping faces included.</summary>
    Private Const FACING As Double = 0.01

    ''' <summary>
    ''' 获取实体location中心线: the location curve as a line or arc (plan); for an element placed at a point,
    ''' the line through the point along its host wall (or its own direction), as long as the element is
    ''' wide there. Nothing when it has neither.
    ''' </summary>
    Public Shared Function GetLocationGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As GraphicsBlock
        Dim obj As GraphicsBlock = Nothing
        GetGraphyByObjCol(GetLocationCurveToCollection(doc, app, elm), obj)
        Return obj
    End Function

    ''' <summary>The location line as above into Obj (Nothing when there is none); True when there is one.</summary>
    Public Shared Function GetLocationGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element, ByRef Obj As GraphicsBlock) As Boolean
        Obj = GetLocationGraphy(doc, app, elm)
        Return Obj IsNot Nothing
    End Function

    ''' <summary>
    ''' The element's location as Revit curves (one curve), for GetGraphyByObjCol: its location curve, or for an
    ''' element placed at a point the line described at GetLocationGraphy. Nothing when it has neither.
    ''' </summary>
    Public Shared Function GetLocationCurveToCollection(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As Collection
        If elm Is Nothing Then Return Nothing
        Dim curve As Curve = Nothing
        If TypeOf elm.Location Is LocationCurve Then
            curve = CType(elm.Location, LocationCurve).Curve
        ElseIf TypeOf elm.Location Is LocationPoint Then
            curve = GetPointElementLine(app, elm, CType(elm.Location, LocationPoint))
        End If
        If curve Is Nothing Then Return Nothing
        Dim col As New Collection
        col.Add(curve)
        Return col
    End Function

    ''' <summary>
    ''' A door, window or other element placed at a point, as the line through the point that it covers: along
    ''' its host wall (the wall's tangent there), else along its own rotation, from its least to its greatest
    ''' reach in that direction. Nothing for an element without geometry.
    ''' </summary>
    Private Shared Function GetPointElementLine(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element, ByVal lp As LocationPoint) As Curve
        Dim pt As XYZ = lp.Point
        Dim dir As XYZ = New XYZ(Math.Cos(lp.Rotation), Math.Sin(lp.Rotation), 0)
        Dim inst As FamilyInstance = TryCast(elm, FamilyInstance)
        If inst IsNot Nothing AndAlso inst.Host IsNot Nothing AndAlso TypeOf inst.Host.Location Is LocationCurve Then
            Dim wallCurve As Curve = CType(inst.Host.Location, LocationCurve).Curve
            If TypeOf wallCurve Is Line Then
                dir = wallCurve.GetEndPoint(1).Subtract(wallCurve.GetEndPoint(0))
            ElseIf TypeOf wallCurve Is Arc Then
                Dim radial As XYZ = pt.Subtract(CType(wallCurve, Arc).Center)
                dir = New XYZ(-radial.Y, radial.X, 0)
            End If
            dir = New XYZ(dir.X, dir.Y, 0).Normalize()
        End If
        Dim least As Double = Double.MaxValue
        Dim greatest As Double = Double.MinValue
        For Each v As XYZ In SolidVertices(GetSolids(elm, app))
            Dim along As Double = v.Subtract(pt).DotProduct(dir)
            least = Math.Min(least, along)
            greatest = Math.Max(greatest, along)
        Next
        If greatest - least < 0.001 Then Return Nothing
        Return Line.CreateBound(pt + dir * least, pt + dir * greatest)
    End Function

    ''' <summary>
    ''' 获取构件平面图形: the element's plan outline, the largest face that looks down (its bottom) seen from
    ''' above; boards (floors, roofs, ceilings) as GetBoardGraphy. graphy is Nothing and the result False when
    ''' the element has no such face.
    ''' </summary>
    Public Shared Function GetGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element, ByRef graphy As GraphicsBlock) As Boolean
        If IsBoard(elm) Then Return GetBoardGraphy(doc, app, elm, graphy)
        graphy = FaceToGraphy(LargestFace(GetSolids(elm, app), -1, FACING), DrawPlane.Plan)
        Return graphy IsNot Nothing
    End Function

    ''' <summary>The element's plan outline as above, or Nothing.</summary>
    Public Shared Function GetGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As GraphicsBlock
        Dim graphy As GraphicsBlock = Nothing
        GetGraphy(doc, app, elm, graphy)
        Return graphy
    End Function

    ''' <summary>
    ''' 获取板图形: a board's plan outline, its largest face that looks up (its top, sloping or not) seen from
    ''' above. graphy is Nothing and the result False when there is none.
    ''' </summary>
    Public Shared Function GetBoardGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal board As Element, ByRef graphy As GraphicsBlock) As Boolean
        graphy = FaceToGraphy(LargestFace(GetSolids(board, app), 1, FACING), DrawPlane.Plan)
        Return graphy IsNot Nothing
    End Function

    ''' <summary>The outline of the element's largest level face, top or bottom; Nothing when it has none.</summary>
    Public Shared Function GetMaxGraphy(ByVal doc As Document, ByVal elem As Element) As GraphicsBlock
        Dim solids As List(Of Solid) = GetSolids(elem, Nothing)
        Dim bottom As PlanarFace = LargestFace(solids, -1, 1 - LEVEL_FACE)
        Dim top As PlanarFace = LargestFace(solids, 1, 1 - LEVEL_FACE)
        Dim biggest As PlanarFace = bottom
        If biggest Is Nothing OrElse (top IsNot Nothing AndAlso top.Area > biggest.Area) Then biggest = top
        Return FaceToGraphy(biggest, DrawPlane.Plan)
    End Function

    ''' <summary>
    ''' 斜柱顶面: the outline (plan) of the highest face that looks up, as a skewed column's top is not above its
    ''' bottom. Nothing when there is none.
    ''' </summary>
    Public Shared Function GetSkewColumnTopFace(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As GraphicsBlock
        Return FaceToGraphy(ExtremeFace(GetSolids(elem, app), 1, FACING), DrawPlane.Plan)
    End Function

    ''' <summary>
    ''' 柱底面图形: the outline (plan) of the lowest face that looks down, of a column or of its type. Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetPoleBottomAreaGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As GraphicsBlock
        Return FaceToGraphy(ExtremeFace(GetSolids(elem, app), -1, FACING), DrawPlane.Plan)
    End Function

    ''' <summary>
    ''' 最低面、最高面图形: the outlines (plan) of the element's lowest level face looking down and highest level
    ''' face looking up, the top's and bottom's elevations (millimetres) and the height between them. Nothing is
    ''' changed when the element has no level top and bottom.
    ''' </summary>
    Public Shared Sub GetLowestTopestAreaGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element,
                                                ByRef lowestGraphy As GraphicsBlock, ByRef topestGraphy As GraphicsBlock,
                                                ByRef topestZ As Double, ByRef height As Double, ByRef lowestZ As Double)
        Dim solids As List(Of Solid) = GetSolids(elem, app)
        Dim bottom As PlanarFace = ExtremeFace(solids, -1, 1 - LEVEL_FACE)
        Dim top As PlanarFace = ExtremeFace(solids, 1, 1 - LEVEL_FACE)
        If bottom Is Nothing OrElse top Is Nothing Then Return
        lowestGraphy = FaceToGraphy(bottom, DrawPlane.Plan)
        topestGraphy = FaceToGraphy(top, DrawPlane.Plan)
        lowestZ = bottom.Origin.Z * MILLIMETERS
        topestZ = top.Origin.Z * MILLIMETERS
        height = topestZ - lowestZ
    End Sub

    ''' <summary>Floors, roofs and ceilings: drawn by their top.</summary>
    Private Shared Function IsBoard(ByVal elm As Element) As Boolean
        Return TypeOf elm Is Floor OrElse TypeOf elm Is RoofBase OrElse TypeOf elm Is Ceiling
    End Function

    ''' <summary>
    ''' The solids of the element (or element type) in model coordinates, those of its instances placed by them;
    ''' through the application's geometry options when there is one. Empty for an element without geometry.
    ''' </summary>
    Private Shared Function GetSolids(ByVal elem As Element, ByVal app As Autodesk.Revit.ApplicationServices.Application) As List(Of Solid)
        Dim solids As New List(Of Solid)
        If elem Is Nothing Then Return solids
        Dim opt As Options = If(app Is Nothing, New Options(), app.Create.NewGeometryOptions())
        opt.ComputeReferences = True
        AddSolids(elem.Geometry(opt), solids)
        Return solids
    End Function

    Private Shared Sub AddSolids(ByVal geo As GeometryElement, ByVal solids As List(Of Solid))
        If geo Is Nothing Then Return
        For Each obj As GeometryObject In geo
            If TypeOf obj Is Solid Then
                If CType(obj, Solid).Faces.Size > 0 Then solids.Add(CType(obj, Solid))
            ElseIf TypeOf obj Is GeometryInstance Then
                AddSolids(CType(obj, GeometryInstance).GetInstanceGeometry(), solids)
            End If
        Next
    End Sub

    ''' <summary>The planar faces whose normal's Z is beyond minZ in the given sense (1 up, -1 down).</summary>
    Private Shared Iterator Function FacingFaces(ByVal solids As List(Of Solid), ByVal sense As Integer, ByVal minZ As Double) As IEnumerable(Of PlanarFace)
        For Each s As Solid In solids
            For Each f As Face In s.Faces
                Dim pf As PlanarFace = TryCast(f, PlanarFace)
                If pf IsNot Nothing AndAlso pf.FaceNormal.Z * sense > minZ Then Yield pf
            Next
        Next
    End Function

    ''' <summary>The facing face that covers most of the plan (its area times its normal's Z); Nothing when none.</summary>
    Private Shared Function LargestFace(ByVal solids As List(Of Solid), ByVal sense As Integer, ByVal minZ As Double) As PlanarFace
        Dim best As PlanarFace = Nothing
        For Each pf As PlanarFace In FacingFaces(solids, sense, minZ)
            If best Is Nothing OrElse pf.Area * Math.Abs(pf.FaceNormal.Z) > best.Area * Math.Abs(best.FaceNormal.Z) Then best = pf
        Next
        Return best
    End Function

    ''' <summary>
    ''' The facing face that lies farthest that way (the highest looking up, the lowest looking down, by its
    ''' highest or lowest corner); of faces at one height the largest. Nothing when none.
    ''' </summary>
    Private Shared Function ExtremeFace(ByVal solids As List(Of Solid), ByVal sense As Integer, ByVal minZ As Double) As PlanarFace
        Dim best As PlanarFace = Nothing
        Dim bestZ As Double = 0
        For Each pf As PlanarFace In FacingFaces(solids, sense, minZ)
            Dim z As Double = Double.MinValue
            For Each v As XYZ In FaceVertices(pf)
                z = Math.Max(z, v.Z * sense)
            Next
            If best Is Nothing OrElse z > bestZ + 0.0001 OrElse (Math.Abs(z - bestZ) <= 0.0001 AndAlso pf.Area > best.Area) Then
                best = pf
                bestZ = z
            End If
        Next
        Return best
    End Function

    Private Shared Iterator Function FaceVertices(ByVal f As Face) As IEnumerable(Of XYZ)
        For Each edges As EdgeArray In f.EdgeLoops
            For Each e As Edge In edges
                Yield e.AsCurve().GetEndPoint(0)
            Next
        Next
    End Function

    Private Shared Iterator Function SolidVertices(ByVal solids As List(Of Solid)) As IEnumerable(Of XYZ)
        For Each s As Solid In solids
            For Each f As Face In s.Faces
                For Each v As XYZ In FaceVertices(f)
                    Yield v
                Next
            Next
        Next
    End Function
End Class
