' Projects points, lines and arcs onto a plane using Revit geometry. An instance stores the plane
' through three points as the coefficients of Ax+By+Cz+D=0, and from them gives a signed distance
' and an orthogonal projection. The shared overloads take either a Plane or a normal and origin
' and move a point along the normal by a cosine-scaled distance. CurveToPlane rebuilds a line from
' projected endpoints, or an arc from projected endpoints plus the projected midpoint. It returns
' Nothing for other curve types, for creation errors and for lines shorter than the CreateLine
' threshold.
Imports Autodesk.Revit.DB

Public Class PlaneLineOperation
    ''' <summary>
    ''' The normal (A,B,C) is the cross product of the two unit edge directions, so its length is
    ''' the sine of the angle at pt1. D makes pt3 satisfy the equation. Example: (0,0,0), (1,0,0),
    ''' (0,1,0) give normal (0,0,1) and D=0, the plane z=0.
    ''' </summary>
    Public Sub New(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ)
        Dim pt21 As XYZ = (pt2 - pt1).Normalize
        Dim pt31 As XYZ = (pt3 - pt1).Normalize
        Dim v1a As XYZ = pt21.CrossProduct(pt31)
        Dim a As Double = v1a.X
        Dim b As Double = v1a.Y
        Dim c As Double = v1a.Z
        Dim d As Double = -v1a.X * pt3.X - v1a.Y * pt3.Y - v1a.Z * pt3.Z
        Me._A = a
        Me._B = b
        Me._C = c
        Me._D = d
    End Sub
    Dim _A As Double
    Dim _B As Double
    Dim _C As Double
    Dim _D As Double

    ''' <summary>
    ''' Signed distance, positive on the side the normal points to; dividing by the normal's length
    ''' removes its scale. Example: for plane z=0 and point (2,3,5), it is 5.
    ''' </summary>
    Public Function GetDis(ByVal pt As XYZ) As Double
        Return (Me._A * pt.X + Me._B * pt.Y + Me._C * pt.Z + Me._D) / Math.Sqrt(Me._A * Me._A + Me._B * Me._B + Me._C * Me._C)
    End Function
    Public Function GetPointToPlane(ByVal pt As XYZ) As XYZ
        ' t is the signed distance divided by the normal's length, negated, so stepping t times
        ' (A,B,C) moves the point exactly back onto the plane. Example: for (2,3,5) on z=0, t=-5
        ' and the result is (2,3,0).
        Dim t As Double = -1.0 * Me.GetDis(pt) / Math.Sqrt(Me._A * Me._A + Me._B * Me._B + Me._C * Me._C)
        Dim x1 As Double = pt.X + t * Me._A
        Dim y1 As Double = pt.Y + t * Me._B
        Dim z1 As Double = pt.Z + t * Me._C
        Dim pt1 As XYZ = New XYZ(x1, y1, z1)
        Return pt1
    End Function
    Public Function GetLineToPlane(ByVal lin As Line) As Line
        ' Only the two endpoints are projected. Line.CreateBound throws if they land on the same
        ' spot, as for a line along the normal.
        Dim pt0 As XYZ = GetPointToPlane(lin.GetEndPoint(0))
        Dim pt1 As XYZ = GetPointToPlane(lin.GetEndPoint(1))
        Return Line.CreateBound(pt0, pt1)
    End Function
    ''' <summary>
    ''' Create a new XYZ point by projecting the given pt onto the plane 
    ''' defined by normal and origin
    ''' </summary>
    Public Shared Function PointToPlane(ByVal pt As XYZ, ByVal normal As XYZ, ByVal origin As XYZ) As XYZ
        ' a is the angle between the normal and the vector toward the origin. If it is obtuse, the
        ' direction is flipped and a is replaced by its supplement, so cos(a)*d is never negative
        ' and the step always heads toward the plane. Example: normal (0,0,1), origin (0,0,0), pt
        ' (1,0,4): the angle is obtuse, the height is 4 and the result is (1,0,0).
        Dim v As XYZ = origin - pt
        Dim newdir As XYZ = normal
        Dim a As Double = v.AngleTo(normal)  ' radians
        Dim bxTribase As Double = pt.AngleOnPlaneTo(origin, normal)  ' radians
        Dim bxVertical As Boolean = a > Math.PI / 2
        If bxVertical Then
            newdir = -normal
            a = Math.PI - a
        End If

        Dim d As Double = pt.DistanceTo(origin)
        Dim height As Double = Math.Cos(a) * d
        ' Heights under 1e-6 count as already on the plane, and the input point is returned
        ' unchanged.
        Dim bxSamePt As Boolean = height < 0.000001
        Dim p As XYZ
        If bxSamePt Then
            p = pt
        Else
            p = pt + newdir * height
        End If

        Return p
    End Function


    ''' <summary>
    ''' Same algorithm as the normal-and-origin overload, with both values read from the Plane.
    ''' </summary>
    Public Shared Function PointToPlane(ByVal pt As XYZ, ByVal plane As Plane) As XYZ
        Dim origin As XYZ = plane.Origin
        Dim normal As XYZ = plane.Normal
        Dim v As XYZ = origin - pt
        Dim newdir As XYZ = normal
        Dim a As Double = v.AngleTo(normal)  ' radians
        Dim bxTribase As Double = pt.AngleOnPlaneTo(origin, normal)  ' radians
        Dim bxVertical As Boolean = a > Math.PI / 2
        If bxVertical Then
            newdir = -normal
            a = Math.PI - a
        End If

        Dim d As Double = pt.DistanceTo(origin)
        Dim height As Double = Math.Cos(a) * d
        Dim bxSamePt As Boolean = height < 0.000001
        Dim p As XYZ
        If bxSamePt Then
            p = pt
        Else
            p = pt + newdir * height
        End If

        Return p
    End Function
    '投影曲线至平面
    Public Shared Function CurveToPlane(ByVal cur As Curve, ByVal plane As Plane) As Curve
        Dim pt0 As XYZ = PointToPlane(cur.GetEndPoint(0), plane)
        Dim pt1 As XYZ = PointToPlane(cur.GetEndPoint(1), plane)
        ' The midpoint is projected too, because Arc.Create needs a third point on the arc to keep
        ' its bulge side.
        Dim midpt As XYZ = PointToPlane(GetCenterPtForCurve(cur), plane)

        Dim curNew As Curve = Nothing
        ' Any exception from line or arc creation is caught, and the method then returns Nothing,
        ' the same result as for an unsupported curve type.
        Try
            If TypeOf (cur) Is Line Then
                curNew = CreateLine(pt0, pt1)
            ElseIf TypeOf (cur) Is Arc Then
                curNew = Arc.Create(pt0, pt1, midpt)
            End If
        Catch ex As Exception

        End Try
        Return curNew
    End Function

    Public Shared Function CreateLine(ByVal pt0 As XYZ, ByVal pt1 As XYZ) As Line
        ' Endpoints closer than 0.00263 model units return Nothing instead of reaching
        ' CreateBound.
        If pt0.DistanceTo(pt1) < 0.00263 Then Return Nothing
        Return Line.CreateBound(pt0, pt1)
    End Function
    ''' <summary>
    ''' Return an estimate of the "center" of a curve, by returning its midpoint.
    ''' We are just using this to help us order the sequence of curve segments 
    ''' before they are joined. 
    ''' </summary>
    Public Shared Function GetCenterPtForCurve(ByVal curve As Curve) As XYZ
        ' Parameter 0.5 on the normalized range is halfway along the curve's parameter, which is
        ' the geometric midpoint for lines and arcs.
        Return curve.Evaluate(0.5, True)
    End Function

    ''' <summary>
    ''' Same projection as PointToPlane with a normal and origin; the CurveToPlane overload below
    ''' calls it.
    ''' </summary>
    Public Shared Function PointToNormalAndOrigin(ByVal pt As XYZ, ByVal normal As XYZ, ByVal origin As XYZ) As XYZ
        Dim v As XYZ = origin - pt
        Dim newdir As XYZ = normal
        Dim a As Double = v.AngleTo(normal)  ' radians
        Dim bxTribase As Double = pt.AngleOnPlaneTo(origin, normal)  ' radians
        Dim bxVertical As Boolean = a > Math.PI / 2
        If bxVertical Then
            newdir = -normal
            a = Math.PI - a
        End If

        Dim d As Double = pt.DistanceTo(origin)
        Dim height As Double = Math.Cos(a) * d
        Dim bxSamePt As Boolean = height < 0.000001
        Dim p As XYZ
        If bxSamePt Then
            p = pt
        Else
            p = pt + newdir * height
        End If

        Return p
    End Function

    Public Shared Function CurveToPlane(ByVal cur As Curve, ByVal normal As XYZ, ByVal origin As XYZ) As Curve
        ' Mirrors the Plane overload of CurveToPlane, but takes the plane as a normal and origin.
        Dim pt0 As XYZ = PointToNormalAndOrigin(cur.GetEndPoint(0), normal, origin)
        Dim pt1 As XYZ = PointToNormalAndOrigin(cur.GetEndPoint(1), normal, origin)
        Dim midpt As XYZ = PointToNormalAndOrigin(GetCenterPtForCurve(cur), normal, origin)

        Dim curNew As Curve = Nothing
        Try
            If TypeOf (cur) Is Line Then
                curNew = CreateLine(pt0, pt1)
            ElseIf TypeOf (cur) Is Arc Then
                curNew = Arc.Create(pt0, pt1, midpt)
            End If
        Catch ex As Exception

        End Try
        Return curNew
    End Function

End Class
