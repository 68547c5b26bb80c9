' Sorts Revit planar faces in ascending order by the Z coordinate of each face's Origin point, for
' use with list or array sorting.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic

''' <summary>
''' PlanarFace比较器，按Z坐标
''' </summary>
Public Class ComparePlanarFaceByZ
    Implements IComparer(Of PlanarFace)
    Public Function Compare(x As PlanarFace, y As PlanarFace) As Integer Implements IComparer(Of PlanarFace).Compare
        Return x.Origin.Z.CompareTo(y.Origin.Z)
    End Function
End Class
