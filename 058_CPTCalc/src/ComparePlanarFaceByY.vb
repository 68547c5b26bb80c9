' Sorts Revit planar faces in ascending order by the Y coordinate of each face's Origin point, for
' use with list or array sorting.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic

''' <summary>
''' PlanarFace比较器，按Y坐标
''' </summary>
Public Class ComparePlanarFaceByY
    Implements IComparer(Of PlanarFace)
    Public Function Compare(x As PlanarFace, y As PlanarFace) As Integer Implements IComparer(Of PlanarFace).Compare
        Return x.Origin.Y.CompareTo(y.Origin.Y)
    End Function
End Class
