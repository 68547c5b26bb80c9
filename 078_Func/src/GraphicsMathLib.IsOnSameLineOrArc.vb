' What 055 PlaneDrawLib's GridClass (IsSameLine: a wall's edge and a grid line) calls on GraphicsMathLib.ComponentMath and
' the tree lacks here; written from that caller, as 058 CPTCalc's GraphyMath.IsOnSameLineOrArc does it for its own blocks.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>
        ''' True when two lines lie on one straight line (IsOnSameLine of their begin and end points), or two arcs on one
        ''' circle (the same centre and radius). A line and an arc, or any other blocks, are not.
        ''' </summary>
        Public Shared Function IsOnSameLineOrArc(ByVal line1 As GraphicsBlock, ByVal line2 As GraphicsBlock) As Boolean
            If TypeOf line1 Is PolyLineBlock AndAlso TypeOf line2 Is PolyLineBlock Then
                Dim startPoint1 As New PointDouble
                Dim endPoint1 As New PointDouble
                line1.GetBegEndPoint(startPoint1, endPoint1)
                Dim startPoint2 As New PointDouble
                Dim endPoint2 As New PointDouble
                line2.GetBegEndPoint(startPoint2, endPoint2)
                Return IsOnSameLine(startPoint1, endPoint1, startPoint2, endPoint2)
            ElseIf TypeOf line1 Is ArcBlock AndAlso TypeOf line2 Is ArcBlock Then
                Return IsSamePoint(GetOriginPtByMbr(line1.DblMbr), GetOriginPtByMbr(line2.DblMbr)) AndAlso
                       GetRadiusByMbr(line1.DblMbr) = GetRadiusByMbr(line2.DblMbr)
            End If
            Return False
        End Function
    End Class
End Namespace
