' Sorts Revit planar faces in ascending order by the X coordinate of each face's Origin point, for
' use with list or array sorting.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic

''' <summary>
''' PlanarFace比较器，按X坐标
''' </summary>
Public Class ComparePlanarFaceByX
    Implements IComparer(Of PlanarFace)
    Public Function Compare(x As PlanarFace, y As PlanarFace) As Integer Implements IComparer(Of PlanarFace).Compare
        Return x.Origin.X.CompareTo(y.Origin.X)
    End Function
End Class
