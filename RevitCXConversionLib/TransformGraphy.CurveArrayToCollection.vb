Imports Autodesk.Revit.DB

' What 015 GarsaFen's foundation group (BaseDraw) calls on TransformGraphy, written from the caller.
Partial Public Module TransformGraphy
    ''' <summary>
    ''' The lines and arcs of the array, in order, as a Collection (what Graphics2D.GetGraphyByObjCol reads); other
    ''' curves are left out. Nothing or an empty array gives an empty Collection.
    ''' </summary>
    Public Function TransformCurveArrayToLineArcCollection(ByVal curveArr As CurveArray) As Collection
        Dim res As New Collection
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return res
        For Each cv As Curve In curveArr
            If TypeOf cv Is Line OrElse TypeOf cv Is Arc Then res.Add(cv)
        Next
        Return res
    End Function
End Module
