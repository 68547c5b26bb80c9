Imports Autodesk.Revit.DB

''' <summary>
''' The member of PublicClass that the section dimensioning (DrawDimensionsProlife.ViewSectionDimension) calls and
''' the tree lacks, written from its caller.
''' </summary>
Partial Public Class PublicClass
    ''' <summary>
    ''' Whether a face of a member counts as a section face: a vertical face (its normal level), of which the caller
    ''' takes the nearest and farthest along the view direction.
    ''' </summary>
    Public Shared Function GetSectionFace(ByVal face As PlanarFace) As Boolean
        Return face IsNot Nothing AndAlso Math.Abs(face.FaceNormal.Z) < 0.000001
    End Function
End Class
