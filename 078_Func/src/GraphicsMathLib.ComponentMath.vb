' Members that the Revit add-in's parts call on GraphicsMathLib.ComponentMath (003, 009, 015, 019, 024, 027, 036,
' 055, 056, 058, 059, 061, 069) and Func.ComponentMath lacks, written from those callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>
        ''' Gives a point that the library takes for "no point" (0,0; see IsPtDblNothing) a place 0.01 off it, so that
        ''' a real centre or end at the origin still builds its block. Any other point stays as it is.
        ''' </summary>
        Public Shared Sub ConstructPointdouble(ByRef pt As PointDouble)
            If IsPtDblNothing(pt) Then pt = New PointDouble(0.01, 0.01)
        End Sub

        ''' <summary>
        ''' 获取两个部件之间的距离: two lines, the distance of obj2's first point from obj1's line; two arcs, the
        ''' difference of their radii. -1 when the two are of different kinds, 0 for other blocks.
        ''' </summary>
        Public Shared Function GetTwoObjDist(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
            If TypeOf obj1 Is PolyLineBlock Then
                If Not TypeOf obj2 Is PolyLineBlock Then Return -1
                Dim ps1() As PointDouble = DirectCast(obj1, PolyLineBlock).ps
                Return GetPtToLine(ps1(0), ps1(1), DirectCast(obj2, PolyLineBlock).ps(0))
            ElseIf TypeOf obj1 Is ArcBlock Then
                If Not TypeOf obj2 Is ArcBlock Then Return -1
                Return Math.Abs(GetRadiusByMbr(obj1.DblMbr) - GetRadiusByMbr(obj2.DblMbr))
            End If
            Return 0
        End Function

        ''' <summary>
        ''' 获取线或弧的中点: a line's, the middle of the chord between its first and last points; an arc's, the
        ''' point halfway round it. Other blocks give an empty point.
        ''' </summary>
        Public Shared Function GetLineArcMiddlePoint(ByVal graphy As GraphicsBlock) As PointDouble
            If TypeOf graphy Is PolyLineBlock Then
                Dim startPoint, endPoint As PointDouble
                graphy.GetBegEndPoint(startPoint, endPoint)
                Return New PointDouble((startPoint.X + endPoint.X) / 2, (startPoint.Y + endPoint.Y) / 2)
            ElseIf TypeOf graphy Is ArcBlock Then
                Dim arc As ArcBlock = CType(graphy, ArcBlock)
                Return MathClass.GetEllipseAnglePTDbl(arc.DblMbr, arc.StartAng + arc.GetAngleVal() / 2)
            End If
            Return New PointDouble
        End Function
    End Class
End Namespace
