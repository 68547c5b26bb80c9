Imports Autodesk.Revit.DB
Imports CadLib

''' <summary>
''' Revit geometry (feet) as the CAD library's drawing objects (millimetres, angles in degrees
''' counter-clockwise from +X, as Func.ComponentMath and LayerObjectClass.ConstructGraphy take them).
''' A module, so callers that import the namespace call its members without the module name.
''' </summary>
Partial Public Module TransformGraphy
    ''' <summary>Millimetres per foot, Revit's internal length unit.</summary>
    Private Const MILLIMETERS As Double = 304.8

    ''' <summary>The point's X and Y in millimetres; Z is dropped.</summary>
    Public Function XYToPointDouble(ByVal pt As XYZ) As PointDouble
        Return New PointDouble(pt.X * MILLIMETERS, pt.Y * MILLIMETERS)
    End Function

    ''' <summary>
    ''' The start and end angle of the arc seen from above, running counter-clockwise: an arc turning
    ''' clockwise (normal pointing down) starts at its end point. A whole circle (unbound arc) gives 0 to 360.
    ''' </summary>
    Public Sub TransAngle(ByVal arc As Arc, ByRef BegAng As Double, ByRef EndAng As Double)
        If Not arc.IsBound Then
            BegAng = 0
            EndAng = 360
            Return
        End If
        Dim startPt As XYZ = If(arc.Normal.Z < 0, arc.GetEndPoint(1), arc.GetEndPoint(0))
        BegAng = Func.ComponentMath.GetLineAngle(XYToPointDouble(startPt), XYToPointDouble(arc.Center))
        EndAng = BegAng + arc.Length / arc.Radius * 180 / Math.PI
    End Sub

    ''' <summary>
    ''' The edges of an outline one by one: each leg of a polyline as a two-point PolyLineBlock, arcs as they
    ''' are, the members of a union in turn. Nothing for Nothing.
    ''' </summary>
    Public Function TransAreaobjToLineObj(ByVal obj As GraphicsBlock) As Collection
        If obj Is Nothing Then Return Nothing
        Dim lines As New Collection
        AddEdges(obj, lines)
        Return lines
    End Function

    Private Sub AddEdges(ByVal obj As GraphicsBlock, ByVal lines As Collection)
        If TypeOf obj Is UnionBlock Then
            For Each member As GraphicsBlock In CType(obj, UnionBlock).data
                AddEdges(member, lines)
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
            If ps Is Nothing Then Return
            For i As Integer = 0 To ps.Length - 2
                lines.Add(Func.LayerObjectClass.ConstructGraphy(ps(i), ps(i + 1)))
            Next
        Else
            lines.Add(obj)
        End If
    End Sub
End Module
