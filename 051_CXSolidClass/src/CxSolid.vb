''' <summary>
''' 实体: a closed set of faces whose normals point outward. Volumes in cubic millimetres.
''' </summary>
Public Class CxSolid
	Inherits CxGeometryObject
	Private ReadOnly _faces As List(Of CxFace)

	Private Sub New(faces As List(Of CxFace))
		_faces = faces
	End Sub

	Public ReadOnly Property Faces As List(Of CxFace)
		Get
			Return _faces
		End Get
	End Property

	''' <summary>
	''' 体积, by the divergence theorem: a third of ∫ p·n dA over the faces.
	''' </summary>
	Public ReadOnly Property Volume As Double
		Get
			Return Math.Abs(_faces.Sum(Function(f) f.Outlines.Sum(Function(o) o.FluxIntegral())) / 3)
		End Get
	End Property

	''' <summary>表面积</summary>
	Public ReadOnly Property Area As Double
		Get
			Return _faces.Sum(Function(f) f.Area)
		End Get
	End Property

	Protected Overrides Function GetBoundingBox() As CxBoundingBox
		Return CxBoundingBox.Union(_faces.Select(Function(f) f.Box))
	End Function

	''' <summary>The faces taken as they are, normals and all.</summary>
	Public Shared Function CreateByNoCheck(listFace As List(Of CxFace)) As CxSolid
		If listFace Is Nothing OrElse listFace.Count = 0 Then Return Nothing
		Return New CxSolid(listFace)
	End Function

	''' <summary>
	''' The faces with each normal checked to point outward (turned round where it doesn't): a ray
	''' from inside a face along its normal leaves the solid after crossing the other faces an even
	''' number of times.
	''' </summary>
	Public Shared Function CreateByCxOutlines(listFace As List(Of CxFace)) As CxSolid
		If listFace Is Nothing OrElse listFace.Count = 0 Then Return Nothing
		Dim res As New List(Of CxFace)
		Dim b As CxBoundingBox = CxBoundingBox.Union(listFace.Select(Function(f) f.Box))
		Dim reach As Double = b.Max.CalcDistance(b.Min) * 2 + 1000
		For i As Integer = 0 To listFace.Count - 1
			Dim f As CxFace = listFace(i)
			Dim p As CxXYZ = InnerPoint(f)
			If p Is Nothing Then
				res.Add(f)
				Continue For
			End If
			' A slight tilt keeps the ray off edges that line up with the axes.
			Dim dir As CxXYZ = (f.ComputeNormal(p) + New CxXYZ(0.0123, 0.0071, 0.0031)).Normalize()
			Dim ray As New CxLine(p + dir * (CxMath.PointTolerance * 2), p + dir * reach)
			Dim hits As New List(Of CxXYZ)
			For j As Integer = 0 To listFace.Count - 1
				If j = i Then Continue For
				For Each q In listFace(j).Intersect(ray, False)
					If Not hits.Any(Function(h) h.IsSameXyz(q, CxMath.PointTolerance)) Then hits.Add(q)
				Next
			Next
			res.Add(If(hits.Count Mod 2 = 0, f, f.Reversed()))
		Next
		Return New CxSolid(res)
	End Function

	''' <summary>A point inside the face, away from its edges (Nothing if none is found).</summary>
	Private Shared Function InnerPoint(f As CxFace) As CxXYZ
		Dim o As CxOutline = f.Outlines(0)
		If TypeOf o Is CxPlanarOutline Then
			Dim pl As CxPlane = DirectCast(o, CxPlanarOutline).Plane
			Dim tris = CxCsg.Triangulate(pl, o.ToPolygons())
			For Each t In tris.OrderByDescending(Function(x) (x(1) - x(0)).CrossProduct(x(2) - x(0)).GetLength())
				Dim c As CxXYZ = (t(0) + t(1) + t(2)) / 3
				If o.IsVisible(c, False) Then Return c
			Next
			Return Nothing
		End If
		Dim ring As List(Of CxXYZ) = o.ToPolygons()(0)
		Return o.GetProjectPt(ring.Aggregate(CxXYZ.Zero, Function(a, b) a + b) / ring.Count)
	End Function

	''' <summary>
	''' 拉伸实体: the face swept along direct. The face becomes the bottom (facing away from direct),
	''' its copy moved by direct the top; each edge sweeps a side, flat for a line and curved for an
	''' arc. Nothing when the face is missing or direct lies in its plane.
	''' </summary>
	Public Shared Function CreateByFaceAndDirect(face As CxFace, direct As CxXYZ) As CxSolid
		Dim pf As CxPlanarFace = TryCast(face, CxPlanarFace)
		If pf Is Nothing OrElse direct Is Nothing Then Return Nothing
		Dim along As Double = pf.Plane.Normal.DotProduct(direct)
		If Math.Abs(along) < CxMath.PointTolerance Then Return Nothing
		Dim top As CxPlanarFace = If(along > 0, pf, DirectCast(pf.Reversed(), CxPlanarFace))
		Dim faces As New List(Of CxFace)
		faces.Add(top.Reversed())
		faces.Add(top.Move(direct))
		Dim ts As CxTransform = CxTransform.TranslateTranform(direct)
		For Each lp In top.CurveLoops
			For Each c In lp
				If TypeOf c Is CxArc Then
					Dim a As CxArc = DirectCast(c, CxArc)
					faces.Add(CxCylindricalFace.Create(DirectCast(a.CreateTransformed(ts), CxArc), a, direct))
				Else
					Dim q As New List(Of CxCurve) From {
						New CxLine(c.Starxyz, c.Endxyz),
						New CxLine(c.Endxyz, c.Endxyz + direct),
						New CxLine(c.Endxyz + direct, c.Starxyz + direct),
						New CxLine(c.Starxyz + direct, c.Starxyz)}
					' The loop runs counterclockwise about the top's normal, so (end - start) × direct points out.
					Dim side As CxPlanarFace = CxPlanarFace.Create(q, Nothing, (c.Endxyz - c.Starxyz).CrossProduct(direct))
					If side IsNot Nothing Then faces.Add(side)
				End If
			Next
		Next
		Return New CxSolid(faces)
	End Function

	''' <summary>
	''' 拉伸实体 from curves: they are joined into loops (the largest the outline, the others holes)
	''' and swept along direct. Nothing when they don't close.
	''' </summary>
	Public Shared Function CreateByFaceAndDirect(listCurve As List(Of CxCurve), direct As CxXYZ) As CxSolid
		Return CreateByFaceAndDirect(CxPlanarFace.CreateByUnordered(listCurve), direct)
	End Function

	''' <summary>
	''' 曲线与实体表面的交点; isExpend takes the curve as its whole line or circle.
	''' </summary>
	Public Function Intersect(curve As CxCurve, isExpend As Boolean) As List(Of CxXYZ)
		Dim res As New List(Of CxXYZ)
		For Each f In _faces
			For Each p In f.Intersect(curve, isExpend)
				If Not res.Any(Function(q) q.IsSameXyz(p, CxMath.PointTolerance)) Then res.Add(p)
			Next
		Next
		Return res
	End Function

	''' <summary>最短距离 from the point to the solid's faces.</summary>
	Public Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Return _faces.Min(Function(f) f.GetMinDistByXYZ(outpt))
	End Function

	Private Shared Function BoxesMeet(a As CxBoundingBox, b As CxBoundingBox) As Boolean
		Dim t As Double = CxMath.PointTolerance
		Return a.Min.X <= b.Max.X + t AndAlso b.Min.X <= a.Max.X + t AndAlso
			a.Min.Y <= b.Max.Y + t AndAlso b.Min.Y <= a.Max.Y + t AndAlso
			a.Min.Z <= b.Max.Z + t AndAlso b.Min.Z <= a.Max.Z + t
	End Function

	''' <summary>交集; Nothing when the solids share no volume.</summary>
	Public Function Intersect(other As CxSolid) As CxSolid
		If other Is Nothing OrElse Not BoxesMeet(Box, other.Box) Then Return Nothing
		Dim r As CxSolid = CxCsg.ToSolid(CxCsg.Intersect(CxCsg.ToPolys(Me), CxCsg.ToPolys(other)))
		If r Is Nothing OrElse r.Volume < CxMath.ZeroTolerance Then Return Nothing
		Return r
	End Function

	''' <summary>并集</summary>
	Public Function Union(other As CxSolid) As CxSolid
		If other Is Nothing Then Return Me
		If Not BoxesMeet(Box, other.Box) Then Return New CxSolid(_faces.Concat(other.Faces).ToList())
		Return CxCsg.ToSolid(CxCsg.Union(CxCsg.ToPolys(Me), CxCsg.ToPolys(other)))
	End Function

	''' <summary>差集: this solid less the other; this solid itself when they don't meet.</summary>
	Public Function IntersectDif(other As CxSolid) As CxSolid
		If other Is Nothing OrElse Not BoxesMeet(Box, other.Box) Then Return Me
		Return CxCsg.ToSolid(CxCsg.Subtract(CxCsg.ToPolys(Me), CxCsg.ToPolys(other)))
	End Function

	''' <summary>
	''' 平面切割: upSolids get the pieces on the side the plane's normal points to, downSolids those on
	''' the other side, each connected piece a solid of its own. True when the plane cuts through the
	''' solid (there are pieces on both sides).
	''' </summary>
	Public Function CutByPlane(plane As CxPlane, ByRef upSolids As List(Of CxSolid), ByRef downSolids As List(Of CxSolid)) As Boolean
		If upSolids Is Nothing Then upSolids = New List(Of CxSolid)
		If downSolids Is Nothing Then downSolids = New List(Of CxSolid)
		Dim b As CxBoundingBox = Box
		Dim size As Double = b.Max.CalcDistance(b.Min) + plane.GetProjectDistance((b.Min + b.Max) / 2) + 1000
		' A block standing on the plane, on the normal's side, wider and taller than the solid.
		Dim c As CxXYZ = plane.GetProjectPt((b.Min + b.Max) / 2)
		Dim x As CxXYZ = plane.XAxis * size, y As CxXYZ = plane.YAxis * size
		Dim sq As New List(Of CxCurve) From {
			New CxLine(c - x - y, c + x - y), New CxLine(c + x - y, c + x + y),
			New CxLine(c + x + y, c - x + y), New CxLine(c - x + y, c - x - y)}
		Dim block As CxSolid = CreateByFaceAndDirect(CxPlanarFace.Create(sq, Nothing, plane.Normal), plane.Normal * (size * 2))
		Dim mine As List(Of CxCsg.Poly) = CxCsg.ToPolys(Me), cut As List(Of CxCsg.Poly) = CxCsg.ToPolys(block)
		Dim up As CxSolid = CxCsg.ToSolid(CxCsg.Intersect(mine, cut))
		Dim down As CxSolid = CxCsg.ToSolid(CxCsg.Subtract(mine, cut))
		If up IsNot Nothing AndAlso up.Volume > CxMath.ZeroTolerance Then upSolids.AddRange(up.Pieces())
		If down IsNot Nothing AndAlso down.Volume > CxMath.ZeroTolerance Then downSolids.AddRange(down.Pieces())
		Return upSolids.Count > 0 AndAlso downSolids.Count > 0
	End Function

	''' <summary>The connected pieces: faces that share a corner belong together.</summary>
	Private Function Pieces() As List(Of CxSolid)
		Dim n As Integer = _faces.Count
		Dim parent(n - 1) As Integer
		For i As Integer = 0 To n - 1
			parent(i) = i
		Next
		Dim find As Func(Of Integer, Integer) = Nothing
		find = Function(i) If(parent(i) = i, i, find(parent(i)))
		Dim corners As List(Of List(Of CxXYZ)) = _faces.Select(Function(f) f.CurveLoops.SelectMany(Function(l) l.Select(Function(c) c.Starxyz)).ToList()).ToList()
		For i As Integer = 0 To n - 1
			For j As Integer = i + 1 To n - 1
				If find(i) = find(j) Then Continue For
				If corners(i).Any(Function(p) corners(j).Any(Function(q) p.IsSameXyz(q, CxMath.PointTolerance))) Then parent(find(i)) = find(j)
			Next
		Next
		Return Enumerable.Range(0, n).GroupBy(Function(i) find(i)).Select(Function(g) New CxSolid(g.Select(Function(i) _faces(i)).ToList())).ToList()
	End Function
End Class
