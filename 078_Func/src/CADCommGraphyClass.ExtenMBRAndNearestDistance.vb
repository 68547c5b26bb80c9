' What 069 CADIntoLibIxreVik's wall conversion (wallChangleClass) calls on RebarChange.CADCommGraphyClass and
' GraphicsMathLib.ComponentMath and the tree lacks: the box of an opening grown by a distance (ExtenMBR) and the
' nearest distance of two drawing objects (CalcTwoCurveNearestDistance); written from that caller.
Imports CadLib

Namespace Global.RebarChange
    Partial Public Class CADCommGraphyClass
        ''' <summary>A new box, the given one grown by the distance on every side; Nothing for Nothing.</summary>
        Public Shared Function ExtenMBR(ByVal mbr As MBRDoubleVar, ByVal distance As Double) As MBRDoubleVar
            If mbr Is Nothing Then Return Nothing
            Dim box As New MBRDoubleVar
            box.XMin = mbr.XMin - distance : box.YMin = mbr.YMin - distance
            box.XMax = mbr.XMax + distance : box.YMax = mbr.YMax + distance
            Return box
        End Function
    End Class
End Namespace

Namespace Global.GraphicsMathLib
    Partial Public Class ComponentMath
        ''' <summary>
        ''' The shortest distance between two drawing objects: segment to segment for polylines; any other object (an
        ''' arc of a door swing, a text) counts by its box.
        ''' </summary>
        Public Shared Function CalcTwoCurveNearestDistance(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
            Dim segs1 As List(Of PointDouble()) = Segments(obj1), segs2 As List(Of PointDouble()) = Segments(obj2)
            Dim best As Double = Double.MaxValue
            For Each s1 As PointDouble() In segs1
                For Each s2 As PointDouble() In segs2
                    best = Math.Min(best, Global.Func.ComponentMath.GetSectToSectMinLen(s1(0), s1(1), s2(0), s2(1)))
                Next
            Next
            Return best
        End Function

        Private Shared Function Segments(ByVal obj As GraphicsBlock) As List(Of PointDouble())
            Dim segs As New List(Of PointDouble())
            Dim ps() As PointDouble
            If TypeOf obj Is PolyLineBlock AndAlso CType(obj, PolyLineBlock).ps IsNot Nothing Then
                ps = CType(obj, PolyLineBlock).ps
            Else
                Dim m As MBRDoubleVar = obj.DblMbr
                ps = {New PointDouble(m.XMin, m.YMin), New PointDouble(m.XMax, m.YMin), New PointDouble(m.XMax, m.YMax), New PointDouble(m.XMin, m.YMax), New PointDouble(m.XMin, m.YMin)}
            End If
            If ps.Length = 1 Then segs.Add({ps(0), ps(0)})
            For i As Integer = 0 To ps.Length - 2
                segs.Add({ps(i), ps(i + 1)})
            Next
            Return segs
        End Function
    End Class
End Namespace
