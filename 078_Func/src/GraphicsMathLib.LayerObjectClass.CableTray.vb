' What 069 CADIntoLibIxreVik's cable tray conversion (CableTrayChange) calls on GraphicsMathLib.LayerObjectClass and
' GraphicsMathLib.QuadTreeClass, and the tree lacks; written from its callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        ''' <summary>Whether the two blocks are straight lines at right angles to each other (within a degree).</summary>
        Public Shared Function IsVirticalObj(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
            If Not TypeOf obj1 Is PolyLineBlock OrElse Not TypeOf obj2 Is PolyLineBlock Then Return False
            Dim s1 As New PointDouble, e1 As New PointDouble, s2 As New PointDouble, e2 As New PointDouble
            obj1.GetBegEndPoint(s1, e1)
            obj2.GetBegEndPoint(s2, e2)
            If Global.Func.ComponentMath.IsSamePoint(s1, e1) OrElse Global.Func.ComponentMath.IsSamePoint(s2, e2) Then Return False
            Dim diff As Double = Math.Abs(Global.Func.ComponentMath.GetLineAngle(s1, e1) - Global.Func.ComponentMath.GetLineAngle(s2, e2)) Mod 180
            Return Math.Abs(diff - 90) <= 1
        End Function
    End Class

    Partial Public Class QuadTreeClass
        ''' <summary>Puts the object in under the next free id; gives that id.</summary>
        Public Function InsertObj(ByVal obj As GraphicsBlock) As Integer
            Dim id As Integer = If(objs.Count = 0, 1, objs.Keys.Max() + 1)
            InsertObj(id, obj)
            Return id
        End Function
    End Class
End Namespace

' What 069's duct conversion (DuctChangeForm) calls on GraphicsMathLib.ComponentMath and RebarChange.CADCommGraphyClass,
' and the tree lacks; written from its callers.
Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>The shortest distance between two straight lines (their first and last points).</summary>
        Public Shared Function CalcTwoLineNearestDistance(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
            Dim s1 As New PointDouble, e1 As New PointDouble, s2 As New PointDouble, e2 As New PointDouble
            obj1.GetBegEndPoint(s1, e1)
            obj2.GetBegEndPoint(s2, e2)
            Return Global.Func.ComponentMath.GetSectToSectMinLen(s1, e1, s2, e2)
        End Function
    End Class
End Namespace

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>
        ''' Takes out of the list each straight line that lies on another one (within 1 of it, end to end), keeping the
        ''' longer; other blocks stay.
        ''' </summary>
        Public Shared Sub DeleteOverLine(ByRef lines As List(Of GraphicsBlock))
            If lines Is Nothing Then Exit Sub
            Dim i As Integer = 0
            While i < lines.Count
                Dim removed As Boolean = False
                If TypeOf lines(i) Is PolyLineBlock Then
                    For j As Integer = 0 To lines.Count - 1
                        If j = i OrElse Not TypeOf lines(j) Is PolyLineBlock Then Continue For
                        If lines(j).CalcLen < lines(i).CalcLen OrElse (lines(j).CalcLen = lines(i).CalcLen AndAlso j > i) Then Continue For
                        Dim s1 As New PointDouble, e1 As New PointDouble, s2 As New PointDouble, e2 As New PointDouble
                        lines(j).GetBegEndPoint(s1, e1)
                        lines(i).GetBegEndPoint(s2, e2)
                        If PointToSegment(s2, s1, e1) <= 1 AndAlso PointToSegment(e2, s1, e1) <= 1 Then
                            lines.RemoveAt(i)
                            removed = True
                            Exit For
                        End If
                    Next
                End If
                If Not removed Then i += 1
            End While
        End Sub

        ''' <summary>The distance from the point to the segment a-b.</summary>
        Private Shared Function PointToSegment(ByVal p As PointDouble, ByVal a As PointDouble, ByVal b As PointDouble) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2)))
            Return Math.Sqrt((p.X - a.X - t * dx) ^ 2 + (p.Y - a.Y - t * dy) ^ 2)
        End Function
    End Class
End Namespace
