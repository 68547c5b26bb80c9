' Holds one offset as a length plus a unit direction, and Create pairs two parallel arrays index
' by index into a list of these offsets.
Imports Autodesk.Revit.DB
''' <summary>
''' 交叉连筋偏移类
''' </summary>
''' <remarks></remarks>
Public Class RvtExOffsetClass
    Public len As Double = Nothing
    Public vert As XYZ = Nothing

    Public Sub New(len As Double, vert As XYZ)
        Me.len = len
        ' The direction is normalized, so only its orientation is kept and len alone carries the
        ' distance.
        Me.vert = vert.Normalize
    End Sub

    ''' <summary>
    ''' 从弯曲数据
    ''' </summary>
    ''' <param name="lenArr"></param>
    ''' <param name="vertArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(lenArr() As Double, vertArr() As XYZ) As List(Of RvtExOffsetClass)
        Dim result As New List(Of RvtExOffsetClass)
        ' lenArr sets the count, so vertArr needs at least as many items or indexing fails.
        For i As Integer = 0 To lenArr.Length - 1
            Dim pd As New RvtExOffsetClass(lenArr(i), vertArr(i))
            result.Add(pd)
        Next
        Return result
    End Function
End Class
