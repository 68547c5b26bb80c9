''' <summary>
''' Orders lines and points along their main direction: a direction within a few degrees of 90 or
''' 270 orders by Y, and any other direction orders by X. GirderLineSort sorts an ArrayList in place
''' with an exchange sort driven by ComporGirderline. PtOrder sorts a point array the same way with
''' its own comparison. Compor and ComPt apply the same Y-or-X rule to LineShape pairs and to single
''' point pairs.
''' </summary>
Public Class OrderClass
    Public Sub New()

    End Sub

    '主梁排序  pt0<pt1<pt2<Pt3
    Public Shared Sub GirderLineSort(ByRef linelist As ArrayList)
        ' Nothing or a single item is returned unchanged; an empty list just skips both loops.
        If linelist Is Nothing Then Exit Sub
        If linelist.Count = 1 Then
            Exit Sub
        End If

        Dim temp As Object
        Dim i, j As Integer
        For i = 0 To linelist.Count - 2
            For j = i + 1 To linelist.Count - 1
                ' Each pair with j after i is swapped when ComporGirderline returns False, which
                ' includes equal coordinates, so the items must be GirderLineShape. For example,
                ' horizontal lines starting at X 5 and X 3 are swapped into 3, 5.
                If ComporGirderline(linelist(i), linelist(j)) = False Then
                    temp = linelist(i)
                    linelist(i) = linelist(j)
                    linelist(j) = temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same comparison as ComporGirderline, for LineShape.
    ''' </summary>
    Public Shared Function Compor(ByVal line0 As LineShape, ByVal line1 As LineShape) As Boolean
        Dim tempAngel As Double = Func.ComponentMath.GetLineAngle(line0.Pt1, line0.pt2)

        If Math.Abs(tempAngel - 90) < 1 OrElse Math.Abs(tempAngel - 270) < 1 Then
            If Not Func.ComponentMath.IsSamePoint(line0.Pt1, line1.Pt1) Then
                If line0.Pt1.Y < line1.Pt1.Y Then
                    Return True
                Else
                    Return False
                End If
            Else
                If line0.Pt1.Y < line1.pt2.Y Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            If Not Func.ComponentMath.IsSamePoint(line0.Pt1, line1.Pt1) Then
                If line0.Pt1.X < line1.Pt1.X Then
                    Return True
                Else
                    Return False
                End If
            Else
                If line0.Pt1.X < line1.pt2.X Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Orientation comes from line0 alone, and within 1 degree of 90 or 270 counts as vertical.
    ''' When both lines start at the same point, line0's start is compared with line1's end instead;
    ''' True means line0 comes first.
    ''' </summary>
    Public Shared Function ComporGirderline(ByVal line0 As GirderLineShape, ByVal line1 As GirderLineShape) As Boolean
        Dim tempAngel As Double = Func.ComponentMath.GetLineAngle(line0.Pt1, line0.pt2)

        If Math.Abs(tempAngel - 90) < 1 OrElse Math.Abs(tempAngel - 270) < 1 Then
            If Not Func.ComponentMath.IsSamePoint(line0.Pt1, line1.Pt1) Then
                If line0.Pt1.Y < line1.Pt1.Y Then
                    Return True
                Else
                    Return False
                End If
            Else
                If line0.Pt1.Y < line1.pt2.Y Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            If Not Func.ComponentMath.IsSamePoint(line0.Pt1, line1.Pt1) Then
                If line0.Pt1.X < line1.Pt1.X Then
                    Return True
                Else
                    Return False
                End If
            Else
                If line0.Pt1.X < line1.pt2.X Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    Public Shared Sub PtOrder(ByRef pt() As CadLib.PointDouble)
        If pt Is Nothing Then Exit Sub

        Dim temp As CadLib.PointDouble
        '从小到大排序
        Dim i, j As Integer
        ' Direction is taken from the first two points only, with 2 degrees of tolerance, so the
        ' array needs at least two points. For example, vertical points (0,5),(0,1),(0,3) end up
        ' ordered by Y as 1, 3, 5.
        Dim AngelAB As Double = Func.ComponentMath.GetLineAngle(pt(0), pt(1))
        If Math.Abs(AngelAB - 90) < 2 OrElse Math.Abs(AngelAB - 270) < 2 Then
            For i = 0 To pt.Length - 2
                For j = i + 1 To pt.Length - 1
                    If pt(i).Y > pt(j).Y Then
                        temp = pt(i)
                        pt(i) = pt(j)
                        pt(j) = temp
                    End If
                Next
            Next
        Else
            For i = 0 To pt.Length - 2
                For j = i + 1 To pt.Length - 1
                    If pt(i).X > pt(j).X Then
                        temp = pt(i)
                        pt(i) = pt(j)
                        pt(j) = temp
                    End If
                Next
            Next
        End If
    End Sub


    Private Function ComPt(ByVal pt As CadLib.PointDouble, ByVal temppt As CadLib.PointDouble) As Boolean
        ' Direction here is the line between the two points themselves, with 5 degrees of
        ' tolerance; True means pt comes before temppt.
        Dim AngelAB As Double = Func.ComponentMath.GetLineAngle(pt, temppt)
        If Math.Abs(AngelAB - 90) < 5 OrElse Math.Abs(AngelAB - 270) < 5 Then
            If pt.Y < temppt.Y Then
                Return True
            Else
                Return False
            End If
        Else
            If pt.X < temppt.X Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

End Class
