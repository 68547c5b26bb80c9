' Two comparers sort solids in ascending order. One uses each solid's Volume; the other uses the Z
' coordinate of each solid's computed centroid.
Imports Autodesk.Revit.DB
Imports System.Collections.Generic

''' <summary>
''' Solid体积比较器
''' </summary>
Public Class CompareSolidByVolume
    Implements IComparer(Of Solid)
    Public Function Compare(x As Solid, y As Solid) As Integer Implements IComparer(Of Solid).Compare
        Return x.Volume.CompareTo(y.Volume)
    End Function
End Class
 
''' <summary>
''' Solid比较器，按实体的中心点z坐标
''' </summary>
Public Class CompareSolidByComputeCentroid
    Implements IComparer(Of Solid)
    Public Function Compare(x As Solid, y As Solid) As Integer Implements IComparer(Of Solid).Compare
        ' ComputeCentroid runs again for both solids on every comparison, because nothing is
        ' cached between calls.
        Return x.ComputeCentroid().Z.CompareTo(y.ComputeCentroid().Z)
    End Function
End Class
