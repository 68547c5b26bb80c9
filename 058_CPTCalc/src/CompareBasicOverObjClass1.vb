''' <summary>
''' Sorts items by their priority field in ascending order, so lower priority values come first.
''' </summary>
Public Class CompareBasicOverObjClass1
    Implements IComparer(Of CptLib.BasicOverObjClass1)
    Public Function Compare(x As CptLib.BasicOverObjClass1, y As CptLib.BasicOverObjClass1) As Integer Implements IComparer(Of CptLib.BasicOverObjClass1).Compare
        Return x.priority.CompareTo(y.priority)
    End Function
End Class
