Imports Autodesk.Revit.DB

' CreationClass's shift of a solid that the solid boolean operations (Intersect.IntersectAndUnionSolid/.DifferenceSolidAndCustomBox) retry with, moved whole from
' CreationClass.vb (left out with the rest of the group).
Partial Public Class CreationClass
    ''' <summary>
    ''' The default direction is (1,1,2), and a length of 0 returns the same solid instance.
    ''' </summary>
    Shared Function MoveBasicsSolid(originalSolid As Solid, pt As XYZ, lenght As Integer, Optional direction As XYZ = Nothing) As Solid
        If direction Is Nothing Then
            direction = New XYZ(1, 1, 2)
        End If
        If originalSolid Is Nothing Then
            Return Nothing
        End If
        If lenght = 0 Then
            Return originalSolid
        End If
        Dim movetransform As Transform = Transform.CreateTranslation(direction.Normalize() * lenght / 304.8)
        Dim movedsolid As Solid = SolidUtils.CreateTransformed(originalSolid, movetransform)
        If movedsolid Is Nothing Then
            Return originalSolid
        Else
            Return movedsolid
        End If
    End Function
End Class
