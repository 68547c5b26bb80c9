' OrderClass.Compare, which 069 CADIntoLibIxreVik (AZFMCommMethod, ordering pipe and duct runs) calls and the tree lacks;
' written from that caller, in the order that PtOrder keeps: by Y for near-vertical lines, by X otherwise.
Partial Public Class OrderClass
    ''' <summary>
    ''' Whether line pt1-pt2 comes after line pt3-pt4: their lower ends are compared along the axis the first line runs
    ''' on (Y when it is within 2 degrees of vertical, else X), then along the other axis.
    ''' </summary>
    Public Shared Function Compare(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble, ByVal pt4 As CadLib.PointDouble) As Boolean
        Dim angle As Double = Func.ComponentMath.GetLineAngle(pt1, pt2)
        Dim byY As Boolean = Math.Abs(angle - 90) < 2 OrElse Math.Abs(angle - 270) < 2
        Dim a1 As Double = If(byY, Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.X, pt2.X))
        Dim a2 As Double = If(byY, Math.Min(pt3.Y, pt4.Y), Math.Min(pt3.X, pt4.X))
        If Math.Abs(a1 - a2) > 0.001 Then Return a1 > a2
        Dim b1 As Double = If(byY, Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y))
        Dim b2 As Double = If(byY, Math.Min(pt3.X, pt4.X), Math.Min(pt3.Y, pt4.Y))
        Return b1 > b2 + 0.001
    End Function
End Class

''' <summary>
''' A point that carries the object it stands for (069 CADChangeBase orders the texts along a line by their feet on it).
''' </summary>
Public Class PointType
    Public X As Double
    Public Y As Double
    Public Tag As Object
End Class

Partial Public Class OrderClass
    ''' <summary>
    ''' PtOrder for points that carry their objects: the same order, by Y when the first two points lie within 2 degrees
    ''' of vertical, by X otherwise, ascending.
    ''' </summary>
    Public Shared Sub PtOrder(ByRef pt() As PointType)
        If pt Is Nothing OrElse pt.Length < 2 Then Exit Sub
        Dim AngelAB As Double = Func.ComponentMath.GetLineAngle(New CadLib.PointDouble(pt(0).X, pt(0).Y), New CadLib.PointDouble(pt(1).X, pt(1).Y))
        Dim byY As Boolean = Math.Abs(AngelAB - 90) < 2 OrElse Math.Abs(AngelAB - 270) < 2
        For i As Integer = 0 To pt.Length - 2
            For j As Integer = i + 1 To pt.Length - 1
                If If(byY, pt(i).Y > pt(j).Y, pt(i).X > pt(j).X) Then
                    Dim temp As PointType = pt(i)
                    pt(i) = pt(j)
                    pt(j) = temp
                End If
            Next
        Next
    End Sub
End Class
