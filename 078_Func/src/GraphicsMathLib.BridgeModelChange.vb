' Members that 036 BridgeModelChange calls on GraphicsMathLib.OverlayClass, GraphicsMathLib.LayerObjectClass and
' RebarChange.CADCommGraphyClass (015, 019, 031, 055, 058 and 069 call the same) and the tree lacks, written from
' those callers. RebarChange.CADCommGraphyClass (the drawing-recognition helpers of 069 and 013) holds here only
' what 036 calls.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class OverlayClass
        ''' <summary>Whether the point lies in the closed graphic or on its outline.</summary>
        Public Shared Function IsPointInGraphy(ByVal graphy As GraphicsBlock, ByVal pt As PointDouble) As Boolean
            Return Global.Func.LayerObjectClass.IsVisible(graphy, pt) OrElse IsOnObjPath(graphy, pt)
        End Function
    End Class

    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' The arc from beginPt to endPt through midPt (angles counter-clockwise from +X, as the centre-radius-angles
        ''' form takes them); a line from beginPt to endPt when the three points lie on one line.
        ''' </summary>
        Public Overloads Shared Function ConstructGraphy(ByVal beginPt As PointDouble, ByVal endPt As PointDouble, ByVal midPt As PointDouble) As GraphicsBlock
            Dim ax As Double = beginPt.X, ay As Double = beginPt.Y
            Dim bx As Double = midPt.X, by As Double = midPt.Y
            Dim cx As Double = endPt.X, cy As Double = endPt.Y
            Dim d As Double = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by))
            Dim size As Double = Math.Max(Math.Abs(cx - ax) + Math.Abs(cy - ay), 1)
            If Math.Abs(d) < 0.000001 * size * size Then Return ConstructGraphy(beginPt, endPt)
            Dim a2 As Double = ax * ax + ay * ay, b2 As Double = bx * bx + by * by, c2 As Double = cx * cx + cy * cy
            Dim center As New PointDouble((a2 * (by - cy) + b2 * (cy - ay) + c2 * (ay - by)) / d,
                                          (a2 * (cx - bx) + b2 * (ax - cx) + c2 * (bx - ax)) / d)
            Dim r As Double = Math.Sqrt((ax - center.X) ^ 2 + (ay - center.Y) ^ 2)
            Dim angBegin As Double = AngleOf(center, beginPt), angEnd As Double = AngleOf(center, endPt), angMid As Double = AngleOf(center, midPt)
            ' counter-clockwise from the begin point: the mid point comes before the end point, or the arc runs the other way
            Dim sweepToEnd As Double = (angEnd - angBegin + 360) Mod 360
            Dim sweepToMid As Double = (angMid - angBegin + 360) Mod 360
            If sweepToMid <= sweepToEnd Then Return ConstructGraphy(center, r, angBegin, angEnd)
            Return ConstructGraphy(center, r, angEnd, angBegin)
        End Function

        Private Shared Function AngleOf(ByVal center As PointDouble, ByVal pt As PointDouble) As Double
            Dim a As Double = Math.Atan2(pt.Y - center.Y, pt.X - center.X) * 180 / Math.PI
            Return If(a < 0, a + 360, a)
        End Function
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>
        ''' The areas that the lines and arcs close, each as a union of its segments: with isMax the largest areas (the
        ''' outlines that hold the others), otherwise every smallest closed area. Empty when they close none.
        ''' </summary>
        Public Shared Function GetCloseGraphy(ByVal graphys As List(Of GraphicsBlock), ByVal isMax As Boolean) As List(Of GraphicsBlock)
            Dim result As New List(Of GraphicsBlock)
            If graphys Is Nothing OrElse graphys.Count = 0 Then Return result
            Dim data As New Global.GraphicsMathLib.GraphicsBlockDataClass
            data.DrawObj(graphys.Where(Function(g) g IsNot Nothing).ToArray())
            Dim closeObj As New Global.GraphicsMathLib.CloseClassNew
            closeObj.SetData(data.Tkeylist, data.BlockInfoDic)
            Dim ps() As Collection = Nothing, rePs() As Collection = Nothing
            If isMax Then closeObj.GetMaxCloseArea(ps, rePs) Else closeObj.GetAllClose(ps)
            If ps Is Nothing Then Return result
            For Each area In ps
                Dim union As UnionBlock = Nothing
                closeObj.UnionPsToUnion(area, union)
                If union IsNot Nothing Then result.Add(union)
            Next
            Return result
        End Function
    End Class
End Namespace
