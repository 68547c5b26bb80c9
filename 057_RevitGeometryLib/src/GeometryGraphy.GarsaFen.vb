Imports Autodesk.Revit.DB

' The member of GeometryGraphy that 015 GarsaFen's finishes (Decorate) call, written from its callers.
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' 取得Face的所有Edge成CurveArray: the curves of the face's first edge loop that has any (its outer loop).
    ''' </summary>
    Public Shared Function GetFaceEdgesToCurveArray(ByVal srcFace As Face) As CurveArray
        Dim returnArr As New CurveArray
        If srcFace Is Nothing Then Return returnArr
        For Each eArr As EdgeArray In srcFace.EdgeLoops
            For Each edgeItem As Edge In eArr
                returnArr.Append(edgeItem.AsCurve())
            Next
            If returnArr.Size > 0 Then Return returnArr
        Next
        Return returnArr
    End Function
End Class
