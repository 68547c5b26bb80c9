Imports Autodesk.Revit.DB

' The members of GeometryGraphy that 015 GarsaFen's finishes (Decorate) and columns (AutoColEx) call, written from
' their callers.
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

    ''' <summary>
    ''' 获取构件底面的边: the curves of every edge loop of the element's lowest downward faces (GetBottomFaceFromInstance);
    ''' empty when it has none.
    ''' </summary>
    Public Shared Function GetBottomEdgeFromInstance(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element) As Microsoft.VisualBasic.Collection
        Dim result As New Microsoft.VisualBasic.Collection
        Dim faces As List(Of PlanarFace) = GetBottomFaceFromInstance(doc, app, elem)
        If faces Is Nothing Then Return result
        For Each face As PlanarFace In faces
            For Each eArr As EdgeArray In face.EdgeLoops
                For Each edgeItem As Edge In eArr
                    result.Add(edgeItem.AsCurve())
                Next
            Next
        Next
        Return result
    End Function

End Class
