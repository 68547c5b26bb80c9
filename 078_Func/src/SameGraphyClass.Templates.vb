Imports CadLib

Partial Public Class SameGraphyClass
    ' The outline templates IsJX, IsLX, IsTX and IsSZX compare a section with. IsSameAreaGraphy compares
    ' only the number of edges and the corner angles, so the sizes here are arbitrary.

    ''' <summary>矩形: 4 edges, all corners square.</summary>
    Private Shared Function GetJXObj() As UnionBlock
        Return TemplateObj(0, 0, 200, 0, 200, 100, 0, 100)
    End Function
    ''' <summary>L形, the notch at the upper right.</summary>
    Private Shared Function GetLXObj1() As UnionBlock
        Return TemplateObj(0, 0, 200, 0, 200, 100, 100, 100, 100, 200, 0, 200)
    End Function
    ''' <summary>L形 mirrored, the notch at the upper left.</summary>
    Private Shared Function GetLXObj2() As UnionBlock
        Return TemplateObj(0, 0, 200, 0, 200, 200, 100, 200, 100, 100, 0, 100)
    End Function
    ''' <summary>T形: a flange 300 wide on a web 100 wide.</summary>
    Private Shared Function GetTXObj() As UnionBlock
        Return TemplateObj(100, 0, 200, 0, 200, 200, 300, 200, 300, 300, 0, 300, 0, 200, 100, 200)
    End Function
    ''' <summary>十字形: four arms 100 wide.</summary>
    Private Shared Function GetSZXObj() As UnionBlock
        Return TemplateObj(100, 0, 200, 0, 200, 100, 300, 100, 300, 200, 200, 200, 200, 300, 100, 300, 100, 200, 0, 200, 0, 100, 100, 100)
    End Function

    ''' <summary>A closed outline through the given x, y pairs, one two-point PolyLineBlock per edge.</summary>
    Private Shared Function TemplateObj(ByVal ParamArray xy() As Double) As UnionBlock
        Dim n As Integer = xy.Length \ 2
        Dim pts(n) As PointDouble
        For i As Integer = 0 To n - 1
            pts(i) = New PointDouble(xy(2 * i), xy(2 * i + 1))
        Next
        pts(n) = pts(0)
        Dim outline As New PolyLineBlock
        outline.ps = pts
        Dim unionObj As UnionBlock = Nothing
        LineToUnion(outline, unionObj)
        Return unionObj
    End Function
End Class
