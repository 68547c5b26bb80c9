' The outline comparisons that 069 CADIntoLibIxreVik's column conversion (ComPoleChangeClass) calls on SameGraphyClass
' and the tree lacks in that form: the shape comparison for any outline (a closed polyline taken as its segments), and
' IsSameAreaGraphy3, the same shape with the same side lengths.
Imports CadLib

Partial Public Class SameGraphyClass
    ''' <summary>Whether the two closed outlines have the same shape (corner angles in the same order), whatever their size.</summary>
    Public Shared Function IsSameAreaGraphy(ByVal obj As GraphicsBlock, ByVal SrcObj As GraphicsBlock) As Boolean
        Dim union1 As UnionBlock = AsUnion(obj), union2 As UnionBlock = AsUnion(SrcObj)
        If union1 Is Nothing OrElse union2 Is Nothing Then Return False
        Return IsSameAreaGraphy(union1, union2)
    End Function

    ''' <summary>Whether the two closed outlines have the same shape and the same side lengths (within 1 unit).</summary>
    Public Shared Function IsSameAreaGraphy3(ByVal obj As GraphicsBlock, ByVal SrcObj As GraphicsBlock) As Boolean
        Dim union1 As UnionBlock = AsUnion(obj), union2 As UnionBlock = AsUnion(SrcObj)
        If union1 Is Nothing OrElse union2 Is Nothing Then Return False
        Dim angle As Double, insertpt As PointDouble
        Return IsSameAreaGraphy(union1, union2, New PointDouble, angle, insertpt)
    End Function

    Private Shared Function AsUnion(ByVal obj As GraphicsBlock) As UnionBlock
        If TypeOf obj Is UnionBlock Then Return obj
        If TypeOf obj Is PolyLineBlock AndAlso CType(obj, PolyLineBlock).ps IsNot Nothing Then
            Dim union As UnionBlock = Nothing
            LineToUnion(obj, union)
            Return union
        End If
        Return Nothing
    End Function
End Class
