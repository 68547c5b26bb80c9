Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

''' <summary>
''' Geometry helpers over elements' bodies.
''' </summary>
Public Class GeometryGraphy
    ''' <summary>
    ''' Equal within UnitConst.PRECISION (absolute, exclusive).
    ''' </summary>
    Public Shared Function double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        Return Math.Abs(a - b) < UnitConst.PRECISION
    End Function

    ''' <summary>
    ''' The bottom faces of the element's solids: of the flat faces within 45° of horizontal, those lowest (their
    ''' point at UV (0.5, 0.5), equal heights kept together); a lone such face only when it faces down. Nothing when
    ''' the element has no geometry.
    ''' </summary>
    Public Shared Function GetBottomFaceFromInstance(ByVal doc As Document, ByVal app As Application, ByVal elem As Element) As List(Of PlanarFace)
        Dim geo As GeometryElement = elem.Geometry(New Options())
        If geo Is Nothing Then Return Nothing
        Dim candidates As New List(Of PlanarFace)
        For Each obj As GeometryObject In geo
            Dim solid As Solid = TryCast(obj, Solid)
            If solid Is Nothing Then Continue For
            For Each face As Face In solid.Faces
                Dim pFace As PlanarFace = TryCast(face, PlanarFace)
                If pFace Is Nothing Then Continue For
                Dim angle As Double = pFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
                If angle > Math.PI / 2 Then angle = Math.PI - angle
                If angle < Math.PI / 4 Then candidates.Add(pFace)
            Next
        Next
        Dim result As New List(Of PlanarFace)
        If candidates.Count = 1 Then
            If candidates(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(-XYZ.BasisZ) < Math.PI / 4 Then result.Add(candidates(0))
            Return result
        End If
        Dim minZ As Double = 0
        For Each face As PlanarFace In candidates
            Dim z As Double = face.Evaluate(New UV(0.5, 0.5)).Z
            If result.Count = 0 OrElse z < minZ AndAlso Not double_equals(z, minZ) Then
                minZ = z
                result.Clear()
                result.Add(face)
            ElseIf double_equals(z, minZ) Then
                result.Add(face)
            End If
        Next
        Return result
    End Function
End Class
