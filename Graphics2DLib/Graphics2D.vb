' Graphics2DLib: the program's library that draws Revit elements (feet) as the CAD library's objects
' (CadLib.GraphicsBlock, millimetres), written from its callers. This file: Revit curves and faces as lines,
' arcs and closed outlines.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Func

''' <summary>
''' Revit geometry as plan and section drawing objects: points in millimetres, arcs counter-clockwise in
''' degrees (the convention of LayerObjectClass.ConstructGraphy).
''' </summary>
Partial Public Class Graphics2D
    ''' <summary>Millimetres per foot, Revit's internal length unit.</summary>
    Private Const MILLIMETERS As Double = 304.8

    ''' <summary>
    ''' A drawing plane: a point is drawn at its distances from Origin along U and V (unit vectors), in
    ''' millimetres. Plan is the XY plane of the model.
    ''' </summary>
    Private NotInheritable Class DrawPlane
        Public ReadOnly Origin As XYZ
        Public ReadOnly U As XYZ
        Public ReadOnly V As XYZ

        Public Sub New(ByVal origin As XYZ, ByVal u As XYZ, ByVal v As XYZ)
            Me.Origin = origin
            Me.U = u
            Me.V = v
        End Sub

        Public Shared ReadOnly Plan As New DrawPlane(XYZ.Zero, XYZ.BasisX, XYZ.BasisY)

        Public Function ToPoint(ByVal p As XYZ) As PointDouble
            Dim d As XYZ = p.Subtract(Origin)
            Return New PointDouble(d.DotProduct(U) * MILLIMETERS, d.DotProduct(V) * MILLIMETERS)
        End Function

        Public ReadOnly Property Normal As XYZ
            Get
                Return U.CrossProduct(V)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 从传入的对象集合中获得当前图形: one Revit curve gives its line or arc (in plan); several give the
    ''' largest closed outline that they make. Items that are no curves are passed over. False, with obj left as
    ''' it is, for an empty collection or when the curves close no outline.
    ''' </summary>
    Public Shared Function GetGraphyByObjCol(ByVal ObjCol As Collection, ByRef obj As GraphicsBlock) As Boolean
        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then Return False
        Dim segments As New List(Of GraphicsBlock)
        For Each item As Object In ObjCol
            Dim curve As Curve = TryCast(item, Curve)
            If curve Is Nothing Then Continue For
            Dim segment As GraphicsBlock = CurveToGraphy(curve, DrawPlane.Plan)
            If segment IsNot Nothing Then segments.Add(segment)
        Next
        If segments.Count = 0 Then Return False
        If ObjCol.Count = 1 Then
            obj = segments(0)
            Return True
        End If
        Dim area As GraphicsBlock = MaxClosedArea(segments)
        If area Is Nothing Then Return False
        obj = area
        Return True
    End Function

    ''' <summary>The face's outline in plan: the largest closed loop of its edges (the outer one). Nothing for no face.</summary>
    Public Shared Function GetAreaGraphyByFace(ByVal face As Face) As GraphicsBlock
        Return FaceToGraphy(face, DrawPlane.Plan)
    End Function

    ''' <summary>The edges of all the face's loops drawn on the plane, closed into the largest outline.</summary>
    Private Shared Function FaceToGraphy(ByVal face As Face, ByVal plane As DrawPlane) As GraphicsBlock
        If face Is Nothing Then Return Nothing
        Dim segments As New List(Of GraphicsBlock)
        For Each edges As EdgeArray In face.EdgeLoops
            For Each edge As Edge In edges
                Dim segment As GraphicsBlock = CurveToGraphy(edge.AsCurve(), plane)
                If segment IsNot Nothing Then segments.Add(segment)
            Next
        Next
        Return MaxClosedArea(segments)
    End Function

    ''' <summary>
    ''' A curve drawn on the plane: a line as a two-point line; an arc that lies parallel to the plane as an arc
    ''' (a whole circle 0 to 360, an arc too flat to tell from its chord as a line); any other curve, or an arc
    ''' seen at a slant, as the polyline of its tessellation. Nothing for a curve that shrinks to a point.
    ''' </summary>
    Private Shared Function CurveToGraphy(ByVal curve As Curve, ByVal plane As DrawPlane) As GraphicsBlock
        If TypeOf curve Is Line Then
            Dim p0 As PointDouble = plane.ToPoint(curve.GetEndPoint(0))
            Dim p1 As PointDouble = plane.ToPoint(curve.GetEndPoint(1))
            If Distance(p0, p1) < 0.001 Then Return Nothing
            Return LayerObjectClass.ConstructGraphy(p0, p1)
        End If
        If TypeOf curve Is Arc Then
            Dim arc As Arc = CType(curve, Arc)
            Dim facing As Double = arc.Normal.DotProduct(plane.Normal)
            If Math.Abs(Math.Abs(facing) - 1) < 0.000001 Then
                Dim center As PointDouble = plane.ToPoint(arc.Center)
                Dim radius As Double = arc.Radius * MILLIMETERS
                If Not arc.IsBound Then Return LayerObjectClass.ConstructGraphy(center, radius, 0, 360)
                Dim sweep As Double = arc.Length / arc.Radius
                Dim p0 As PointDouble = plane.ToPoint(arc.GetEndPoint(0))
                Dim p1 As PointDouble = plane.ToPoint(arc.GetEndPoint(1))
                If radius * (1 - Math.Cos(sweep / 2)) < 0.01 Then Return LayerObjectClass.ConstructGraphy(p0, p1)
                ' seen from the plane's back the arc turns clockwise, so it starts at its far end
                Dim first As PointDouble = If(facing > 0, p0, p1)
                Dim startAng As Double = AngleOf(center, first)
                Return LayerObjectClass.ConstructGraphy(center, radius, startAng, startAng + sweep * 180 / Math.PI)
            End If
        End If
        Dim ps As New List(Of PointDouble)
        For Each p As XYZ In curve.Tessellate()
            Dim pt As PointDouble = plane.ToPoint(p)
            If ps.Count = 0 OrElse Distance(ps(ps.Count - 1), pt) >= 0.001 Then ps.Add(pt)
        Next
        If ps.Count < 2 Then Return Nothing
        Return LayerObjectClass.ConstructGraphy(ps.ToArray())
    End Function

    ''' <summary>
    ''' The largest closed outline that the lines and arcs make (LayerObjectClass.ConstructAreaGraphy closes the
    ''' loop through the first free end point; a piece on no closed loop is dropped). Nothing when none closes.
    ''' </summary>
    Private Shared Function MaxClosedArea(ByVal segments As List(Of GraphicsBlock)) As GraphicsBlock
        Dim rest As New List(Of GraphicsBlock)(segments)
        Dim best As GraphicsBlock = Nothing
        Dim bestArea As Double = -1
        While rest.Count > 0
            Dim lines() As PolyLineBlock = rest.OfType(Of PolyLineBlock)().ToArray()
            Dim arcs() As ArcBlock = rest.OfType(Of ArcBlock)().ToArray()
            If lines.Length = 0 AndAlso arcs.Length = 0 Then Exit While
            Dim area As UnionBlock = TryCast(LayerObjectClass.ConstructAreaGraphy(If(lines.Length = 0, Nothing, lines), If(arcs.Length = 0, Nothing, arcs)), UnionBlock)
            If area Is Nothing OrElse area.data.Count = 0 Then
                ' the loop through the first end point is open: that piece closes nothing
                rest.Remove(If(lines.Length > 0, CType(lines(0), GraphicsBlock), arcs(0)))
                Continue While
            End If
            For Each piece As GraphicsBlock In area.data
                rest.Remove(piece)
            Next
            Dim size As Double = Math.Abs(area.CalcArea())
            If size > bestArea Then
                best = area
                bestArea = size
            End If
        End While
        Return best
    End Function

    ''' <summary>The direction from the centre to the point, in degrees counter-clockwise from +X, 0 to 360.</summary>
    Private Shared Function AngleOf(ByVal center As PointDouble, ByVal pt As PointDouble) As Double
        Dim angle As Double = Math.Atan2(pt.Y - center.Y, pt.X - center.X) * 180 / Math.PI
        If angle < 0 Then angle += 360
        Return angle
    End Function

    Private Shared Function Distance(ByVal p0 As PointDouble, ByVal p1 As PointDouble) As Double
        Return Math.Sqrt((p1.X - p0.X) ^ 2 + (p1.Y - p0.Y) ^ 2)
    End Function

    ''' <summary>
    ''' The extent of the drawing object: lines by their points, arcs by the points along them, circles and
    ''' ellipses by their box, unions by their members. False for Nothing.
    ''' </summary>
    Private Shared Function GetExtent(ByVal obj As GraphicsBlock, ByRef minX As Double, ByRef minY As Double, ByRef maxX As Double, ByRef maxY As Double) As Boolean
        minX = Double.MaxValue : minY = Double.MaxValue
        maxX = Double.MinValue : maxY = Double.MinValue
        AddExtent(obj, minX, minY, maxX, maxY)
        Return minX <= maxX
    End Function

    Private Shared Sub AddExtent(ByVal obj As GraphicsBlock, ByRef minX As Double, ByRef minY As Double, ByRef maxX As Double, ByRef maxY As Double)
        If obj Is Nothing Then Return
        Dim pts As New List(Of PointDouble)
        If TypeOf obj Is UnionBlock Then
            For Each member As GraphicsBlock In CType(obj, UnionBlock).data
                AddExtent(member, minX, minY, maxX, maxY)
            Next
            Return
        ElseIf TypeOf obj Is PolyLineBlock Then
            If CType(obj, PolyLineBlock).ps IsNot Nothing Then pts.AddRange(CType(obj, PolyLineBlock).ps)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc As ArcBlock = CType(obj, ArcBlock)
            Dim sweep As Double = arc.GetAngleVal()
            Const steps As Integer = 72
            For i As Integer = 0 To steps
                pts.Add(MathClass.GetEllipseAnglePTDbl(arc.DblMbr, arc.StartAng + sweep * i / steps))
            Next
        Else
            pts.Add(New PointDouble(obj.DblMbr.XMin, obj.DblMbr.YMin))
            pts.Add(New PointDouble(obj.DblMbr.XMax, obj.DblMbr.YMax))
        End If
        For Each p As PointDouble In pts
            minX = Math.Min(minX, p.X) : maxX = Math.Max(maxX, p.X)
            minY = Math.Min(minY, p.Y) : maxY = Math.Max(maxY, p.Y)
        Next
    End Sub
End Class
