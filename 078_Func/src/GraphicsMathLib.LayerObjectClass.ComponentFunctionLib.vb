' Members that 056 ComponentFunctionLib calls on GraphicsMathLib.LayerObjectClass, OverlayClass and CloseClassNew
' (015 and 058 call the same) and the tree lacks, written from those callers.
Imports CadLib

Namespace Global.GraphicsMathLib
    Partial Public Class LayerObjectClass
        ''' <summary>
        ''' 获取两个相交图形的外交点, the form whose callers also hand in a point: it receives the same outer meeting
        ''' point that is returned.
        ''' </summary>
        Public Overloads Shared Function GetTowGraphyIntOutPt(ByVal obj1 As GraphicsBlock, ByVal length1 As Double,
                                                             ByVal obj2 As GraphicsBlock, ByVal length2 As Double, ByRef OutPt As PointDouble) As PointDouble
            OutPt = Global.Func.LayerObjectClass.GetTowGraphyIntOutPt(obj1, length1, obj2, length2)
            Return OutPt
        End Function

        ''' <summary>The arc of the centre, radius and start/end angles (degrees, counter-clockwise), as an ArcBlock.</summary>
        Public Shared Function ConstructGraphy1(ByVal OrignPt As PointDouble, ByVal Radius As Double, ByVal StartAng As Double, ByVal EndAng As Double) As ArcBlock
            Return TryCast(ConstructGraphy(OrignPt, Radius, StartAng, EndAng), ArcBlock)
        End Function
    End Class

    Partial Public Class OverlayClass
        ''' <summary>
        ''' 获取不重叠的面域: the pieces of Obj1 that Obj2 does not cover (Obj1 less Obj2); Nothing when nothing is left.
        ''' </summary>
        Public Shared Sub GetNotOverGraphy1(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
            UnionObjs = Nothing
            Dim pieces() As UnionBlock = Nothing
            GetNotOverGraphy(CadObj, Obj1, Obj2, pieces)
            If pieces Is Nothing Then Exit Sub
            Dim kept As New List(Of UnionBlock)
            For Each piece As UnionBlock In pieces
                If piece Is Nothing Then Continue For
                Dim c As PointDouble = ComponentMath.GetOriginPtByMbr(piece.DblMbr)
                If Global.Func.LayerObjectClass.IsVisible(Obj1, c) AndAlso Not Global.Func.LayerObjectClass.IsVisible(Obj2, c) Then kept.Add(piece)
            Next
            If kept.Count > 0 Then UnionObjs = kept.ToArray()
        End Sub
    End Class

    Partial Public Class CloseClassNew
        ''' <summary>
        ''' 判断点与多义线之间是否相交: whether the corner at the area's second point turns inwards, that is whether the
        ''' outer meeting point of its two segments (each widened by 10) lies inside the area (as CloseClass.IsInt).
        ''' </summary>
        Public Function IsInt(ByVal ps As Collection) As Boolean
            If ps Is Nothing OrElse ps.Count < 4 Then Return False
            Dim p1 As UserPointNew = CType(ps(1), UserPointNew)
            Dim p2 As UserPointNew = CType(ps(2), UserPointNew)
            Dim p3 As UserPointNew = CType(ps(3), UserPointNew)
            Dim cgobj As GraphicsBlock = If(TypeOf p2.Obj Is ArcBlock, p2.Obj, LayerObjectClass.ConstructGraphy(p1.pt, p2.pt))
            Dim cgobj1 As GraphicsBlock = If(TypeOf p3.Obj Is ArcBlock, p3.Obj, LayerObjectClass.ConstructGraphy(p2.pt, p3.pt))
            Const exlen As Integer = 10
            Dim Pt As PointDouble = Global.Func.LayerObjectClass.GetTowGraphyIntOutPt(cgobj, exlen, cgobj1, exlen)
            If ComponentMath.IsPtDblNothing(Pt) Then
                Dim ptarr() As PointDouble = Nothing
                Global.Func.LayerObjectClass.GetPs(cgobj, exlen, cgobj1, exlen, ptarr)
                If ptarr Is Nothing OrElse ptarr.Length = 0 Then Return False
                Pt = ptarr(0)
            End If
            Dim path As New Drawing2D.GraphicsPath
            Dim pts As New List(Of PointF)
            For i As Integer = 1 To ps.Count
                Dim up As UserPointNew = CType(ps(i), UserPointNew)
                pts.Add(New PointF(CSng(up.pt.X), CSng(up.pt.Y)))
            Next
            path.AddPolygon(pts.ToArray())
            Return path.IsVisible(CSng(Pt.X), CSng(Pt.Y))
        End Function

        ''' <summary>
        ''' The smallest closed area around pt that has a segment of block refid (Ps), and the same area walked the other
        ''' way (rePs); both stay Nothing when no area holds the point.
        ''' </summary>
        Public Sub GetCloseAreaByPt(ByVal refid As Integer, ByVal pt As PointDouble, ByRef Ps As Collection, ByRef rePs As Collection)
            Ps = Nothing
            rePs = Nothing
            Dim best As List(Of Piece) = Nothing
            Dim bestArea As Double = Double.MaxValue
            For Each lp As List(Of Piece) In innerLoops
                If Not lp.Any(Function(p) p.Tkey = refid) Then Continue For
                Dim path As New Drawing2D.GraphicsPath
                path.AddPolygon(lp.SelectMany(Function(p) Enumerable.Range(0, 9).Select(Function(k) p.PointAt(k / 8.0))).Select(Function(q) New PointF(CSng(q.X), CSng(q.Y))).ToArray())
                If Not path.IsVisible(CSng(pt.X), CSng(pt.Y)) Then Continue For
                Dim a As Double = Math.Abs(lp.Sum(Function(p) p.AreaTerm()))
                If a < bestArea Then bestArea = a : best = lp
            Next
            If best Is Nothing Then Exit Sub
            Ps = ToCollection(best)
            rePs = ToCollection(Enumerable.Reverse(best).Select(Function(p) p.Reversed()).ToList())
        End Sub

        ''' <summary>TransformIntOutClose with each segment moved by half its block's width only.</summary>
        Public Sub TransformIntOutClose(ByVal Ps As Collection, ByVal RePs As Collection, ByRef Objs As Collection, ByVal Intflag As Boolean)
            TransformIntOutClose(Ps, RePs, Objs, Intflag, 0)
        End Sub
    End Class
End Namespace
