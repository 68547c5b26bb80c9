''' <summary>
''' Builds a temporary layer of helper lines around a graphic's bounding box, then finds a closed
''' region on that layer. GetWallCMArea chooses and clears the layer number fno, draws the helper
''' segments and the extended lines of the graphic's parts onto it, and prepares a CloseClass on it.
''' It then calls GetMidArea with a default point. GetMidArea asks GetOrderLine for the nearest
''' element hit by a ray from that point, and if one is found it has CloseClass trace the closed
''' area through it. All of these calls read the same fno, so the drawing must finish before
''' CalParamNotCheck and GetMidArea run.
''' </summary>
Public Class CMClass
	'墙傍边生成区域
	Public Sub GetWallCMArea(ByVal Graphy As CadLib.GraphicsBlock, ByVal CadObj As CadLib.CadCore, ByVal leftLen As Double, ByVal rightLen As Double)
		'把图元拉到两边
		Dim leftPt As New CadLib.PointDouble(Graphy.DblMbr.XMin, Graphy.DblMbr.YMin) '左下
		' Both helper segments start on the bottom edge of the box: this one runs from the
		' bottom-left corner at angle 0 for leftLen, and the right one runs from the bottom-right
		' corner at angle 180 for rightLen.
		Dim leftExtPt As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(leftPt, 0, leftLen) '右下
		Dim leftPt2 As New CadLib.PointDouble(leftExtPt.X, Graphy.DblMbr.YMax) '左上
		Dim leftGraphy As CadLib.GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(leftPt2, leftExtPt)

		Dim rightPt As New CadLib.PointDouble(Graphy.DblMbr.XMax, Graphy.DblMbr.YMin) '右下
		Dim rightExtPt As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(rightPt, 180, rightLen) '左下
		Dim rightPt2 As New CadLib.PointDouble(rightExtPt.X, Graphy.DblMbr.YMax) '右上
		Dim rightGraphy As CadLib.GraphicsBlock = Func.LayerObjectClass.ConstructGraphy(rightPt2, rightExtPt)
		'新建一个区域
		Dim fno As Integer = CadObj.GetRealFno(1, 99)
		' GetRealFno(1, 99) yields the layer number that holds all the temporary geometry;
		' DelLayer is called on it first so earlier contents do not mix into the new region
		' search.
		CadObj.DelLayer(fno, True)
		'拉到两边的线
		Dim lineLayer As New Func.GirderBreakClass()
		' fno is assigned before UpdataPrj_Layer_set and InitLayer so that the layer setup acts on
		' the newly chosen number.
		lineLayer.fno = fno
		lineLayer.UpdataPrj_Layer_set()
		Dim spath As String = PubModule.g_db.m_cn.ConnectionString
		' Keeps the text between the first "=" and the last \ or /, plus a backslash, so "Data
		' Source=C:\proj\a.mdb" gives "C:\proj\". With no separator after the "=", the length is
		' negative and Substring throws.
		spath = spath.Substring(spath.IndexOf("="c) + 1, spath.LastIndexOfAny("\/".ToCharArray()) - spath.IndexOf("="c) - 1) + "\"
		lineLayer.InitLayer(CadObj, "临时图层", spath)
		' Only a UnionBlock's parts add extended lines and helper segments to the layer; any other
		' graphic skips this whole block.
		If TypeOf Graphy Is CadLib.UnionBlock Then
			Dim gub As CadLib.UnionBlock = CType(Graphy, CadLib.UnionBlock)
			'对每个元素，求其与辅助线交点
			For Each gp As CadLib.GraphicsBlock In gub.data
				' Arcs are skipped, so only straight parts are extended.
				If TypeOf gp Is CadLib.ArcBlock Then
					Continue For
				Else
					Dim oldp1 As CadLib.PointDouble = New CadLib.PointDouble()
					Dim oldp2 As CadLib.PointDouble = New CadLib.PointDouble()
					gp.GetBegEndPoint(oldp1, oldp2)
					' Parts whose ends differ in X by less than 0.01 count as vertical and are
					' skipped; for example, ends at X 10.000 and 10.005 are dropped.
					If Math.Abs(oldp1.X - oldp2.X) < 0.01 Then
						'垂直的线
						Continue For
					End If
					' Each remaining part is intersected with both helper segments, and the line
					' between the two meeting points is drawn, so the part becomes one line
					' running from the left helper to the right one.
					Dim interp1 As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(leftPt, leftExtPt, oldp1, oldp2)
					Dim interp2 As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(rightPt, rightExtPt, oldp1, oldp2)
					lineLayer.DrawLine(interp1, interp2, 0)
				End If
			Next
			' The helper segments themselves are drawn after the parts, so the layer holds both
			' the helpers and the extended lines.
			lineLayer.DrawLine(leftPt, leftExtPt, 0)
			lineLayer.DrawLine(rightPt, rightExtPt, 0)
		End If
		Dim maxPt As New CadLib.PointDouble(Double.MaxValue, 0)
		Dim minPt As New CadLib.PointDouble(Double.MinValue, 0)
		Dim clo As New Func.CloseClass()
		Dim cPs As Collection = Nothing
		' CalParamNotCheck runs on the finished layer before GetMidArea, whose CloseClass tracing
		' reads that same layer.
		clo.CalParamNotCheck(CadObj, fno)
		' Pt is a default PointDouble, and GetOrderLine casts its search ray from it.
		Dim Pt = New CadLib.PointDouble()
		If Not GetMidArea(CadObj, clo, fno, Pt, cPs) Then  '选择区域
			Exit Sub
		End If
		Dim outComb As CadLib.UnionBlock = Nothing
		' The traced boundary collection is turned into a union block.
		Func.LayerObjectClass.PsTransToUnion(CadObj, cPs, outComb)

	End Sub
	'获取中间区域
	Public Function GetMidArea(ByVal CadObj As CadLib.CadCore, ByVal clo As Func.CloseClass, ByVal fno As Integer, ByVal Pt As CadLib.PointDouble, ByRef cPs As Collection, Optional ByRef RecPs As Collection = Nothing) As Boolean
		Dim ps As Collection = Nothing
		Dim refid As Integer
		Dim slines As Collection = Nothing
		Dim Angle As Double = 0
		'获取所有的fid
		Dim fids() As Integer = Nothing
		' The function returns False as soon as any stage finds nothing: no objects on the layer,
		' no element hit by the leftward ray, or no closed area through that element.
		CadObj.GetAllObjs(fno, fids)
		If fids Is Nothing OrElse fids.Length = 0 Then
			Return False
		End If
		' Order code 1 searches leftward. refid keeps its default 0 unless GetOrderLine records a
		' hit, so 0 means no element was found.
		GetOrderLine(CadObj, Pt, fno, fids, 1, refid)
		If refid = 0 Then
			Return False
		End If
		' ps receives the area for cPs and slines its lines for the optional RecPs; both ByRef
		' outputs are assigned only when the function returns True.
		clo.GetCloseAreaByPt(CadObj, fno, refid, Pt, ps, slines)
		If ps Is Nothing OrElse ps.Count = 0 Then
			Return False
		End If
		cPs = ps
		RecPs = slines
		clo = Nothing
		Return True
	End Function
	'获取排序线
	Public Sub GetOrderLine(ByVal CadObj As CadLib.CadCore, ByVal pt As CadLib.PointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByVal Ordertype As Integer, ByRef refid As Integer)
		' distance is the smallest offset accepted, so at 0 a hit exactly at pt still counts. Each
		' branch casts a 5000-unit segment from pt and keeps the element whose accepted hit has
		' the smallest offset, writing its fid to refid. refid is left untouched when nothing
		' qualifies, and an Ordertype outside 1 to 4 does nothing.
		Dim distance = 0.0
		If 1 = Ordertype Then  '左边最近的图形元素
			Dim gp As CadLib.GraphicsBlock = Nothing
			Dim compfid = 0
			Dim p1 As CadLib.PointDouble = pt
			Dim p2 As CadLib.PointDouble = pt
			' With pt at X 100 the segment ends at X -4900. Hits at X 40 and X 70 give offsets 60
			' and 30, so the element hit at 70 wins, while a hit at X 120 gives -20 and is
			' rejected.
			p2.X -= 5000
			Dim quceDis As Double = Double.MaxValue
			'对所有的fid
			For i As Integer = 0 To fids.Length - 1
				compfid = fids(i)
				'获取对应的图元
				gp = CadObj.GetObjValue(fno, compfid)
				If gp Is Nothing Then Continue For
				Dim tgs As CadLib.PointDouble = Nothing
				If TypeOf gp Is CadLib.PolyLineBlock Then
					' For a polyline only its first segment, ps(0) to ps(1), is tested, and
					' IsBreakLine decides whether the intersection counts for that segment.
					tgs = Func.ComponentMath.GetTowLineIntersecPt(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), p1, p2)
					If Not Func.ComponentMath.IsBreakLine(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), tgs) Then Continue For
					If pt.X - tgs.X >= distance Then
						If pt.X - tgs.X < quceDis Then
							quceDis = pt.X - tgs.X
							refid = compfid
						End If
					End If
				ElseIf TypeOf gp Is CadLib.ArcBlock Then
					Dim outPts() As CadLib.PointDouble = Nothing
					Dim Origin As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr)
					Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(gp.DblMbr)
					' Arc angles are mirrored as 360 minus each and passed end first: StartAng 30
					' and EndAng 90 become 330 and 270, sent as 270 then 330.
					Dim endAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).EndAng
					Dim startAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).StartAng
					Func.ComponentMath.GetArcLineIntersectPt(p1, p2, Origin, radius, endAng, startAng, outPts)
					If outPts Is Nothing Then Continue For
					' The ray can cross an arc more than once. Each crossing that IsBreakArc
					' accepts competes on its own, so the nearest one decides whether this arc
					' wins.
					For j As Integer = 0 To outPts.Length - 1
						If Func.ComponentMath.IsBreakArc(Origin, radius, endAng, startAng, outPts(j)) Then
							tgs = outPts(j)
							If pt.X - tgs.X >= distance Then
								If pt.X - tgs.X < quceDis Then
									quceDis = pt.X - tgs.X
									refid = compfid
								End If
							End If
						End If
					Next
				End If
			Next
		ElseIf 2 = Ordertype Then  '右边
			Dim gp As CadLib.GraphicsBlock = Nothing
			Dim compfid = 0
			Dim p1 As CadLib.PointDouble = pt
			Dim p2 As CadLib.PointDouble = pt
			' Rightward search: the offset is tgs.X - pt.X, so hits at or to the right of pt are
			' kept and the smallest offset wins.
			p2.X += 5000
			Dim quceDis As Double = Double.MaxValue
			'对所有的fid
			For i As Integer = 0 To fids.Length - 1
				compfid = fids(i)
				'获取对应的图元
				gp = CadObj.GetObjValue(fno, compfid)
				If gp Is Nothing Then Continue For
				Dim tgs As CadLib.PointDouble = Nothing
				If TypeOf gp Is CadLib.PolyLineBlock Then
					tgs = Func.ComponentMath.GetTowLineIntersecPt(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), p1, p2)
					If Not Func.ComponentMath.IsBreakLine(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), tgs) Then Continue For
					If -(pt.X - tgs.X) >= distance Then
						If -(pt.X - tgs.X) < quceDis Then
							quceDis = -(pt.X - tgs.X)
							refid = compfid
						End If
					End If
				ElseIf TypeOf gp Is CadLib.ArcBlock Then
					Dim outPts() As CadLib.PointDouble = Nothing
					Dim Origin As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr)
					Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(gp.DblMbr)
					Dim endAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).EndAng
					Dim startAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).StartAng
					Func.ComponentMath.GetArcLineIntersectPt(p1, p2, Origin, radius, endAng, startAng, outPts)
					If outPts Is Nothing Then Continue For
					For j As Integer = 0 To outPts.Length - 1
						' IsBreakArc gets the same centre, radius and mirrored angles as the
						' intersection call, recomputed from gp.
						If Func.ComponentMath.IsBreakArc(Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr), Func.ComponentMath.GetRadiusByMbr(gp.DblMbr), 360 - DirectCast(gp, CadLib.ArcBlock).EndAng, 360 - DirectCast(gp, CadLib.ArcBlock).StartAng, outPts(j)) Then
							tgs = outPts(j)
							If -(pt.X - tgs.X) >= distance Then
								If -(pt.X - tgs.X) < quceDis Then
									quceDis = -(pt.X - tgs.X)
									refid = compfid
								End If
							End If
						End If
					Next
				End If
			Next
		ElseIf 3 = Ordertype Then  '下
			Dim gp As CadLib.GraphicsBlock = Nothing
			Dim compfid = 0
			Dim p1 As CadLib.PointDouble = pt
			Dim p2 As CadLib.PointDouble = pt
			' In this branch the offset compared below is tgs.Y - pt.Y, and the smallest
			' non-negative value wins.
			p2.Y -= 5000
			Dim quceDis As Double = Double.MaxValue
			'对所有的fid
			For i As Integer = 0 To fids.Length - 1
				compfid = fids(i)
				'获取对应的图元
				gp = CadObj.GetObjValue(fno, compfid)
				If gp Is Nothing Then Continue For
				Dim tgs As CadLib.PointDouble = Nothing
				If TypeOf gp Is CadLib.PolyLineBlock Then
					tgs = Func.ComponentMath.GetTowLineIntersecPt(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), p1, p2)
					If Not Func.ComponentMath.IsBreakLine(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), tgs) Then Continue For
					If -(pt.Y - tgs.Y) >= distance Then
						If -(pt.Y - tgs.Y) < quceDis Then
							quceDis = -(pt.Y - tgs.Y)
							refid = compfid
						End If
					End If
				ElseIf TypeOf gp Is CadLib.ArcBlock Then
					Dim outPts() As CadLib.PointDouble = Nothing
					Dim Origin As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr)
					Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(gp.DblMbr)
					Dim endAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).EndAng
					Dim startAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).StartAng
					Func.ComponentMath.GetArcLineIntersectPt(p1, p2, Origin, radius, endAng, startAng, outPts)
					If outPts Is Nothing Then Continue For
					For j As Integer = 0 To outPts.Length - 1
						If Func.ComponentMath.IsBreakArc(Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr), Func.ComponentMath.GetRadiusByMbr(gp.DblMbr), 360 - DirectCast(gp, CadLib.ArcBlock).EndAng, 360 - DirectCast(gp, CadLib.ArcBlock).StartAng, outPts(j)) Then
							tgs = outPts(j)
							If -(pt.Y - tgs.Y) >= distance Then
								If -(pt.Y - tgs.Y) < quceDis Then
									quceDis = -(pt.Y - tgs.Y)
									refid = compfid
								End If
							End If
						End If
					Next
				End If
			Next
		ElseIf 4 = Ordertype Then  '上
			Dim gp As CadLib.GraphicsBlock = Nothing
			Dim compfid = 0
			Dim p1 As CadLib.PointDouble = pt
			Dim p2 As CadLib.PointDouble = pt
			' In this branch the offset compared below is pt.Y - tgs.Y, and the smallest
			' non-negative value wins.
			p2.Y += 5000
			Dim quceDis As Double = Double.MaxValue

			'对所有的fid
			For i As Integer = 0 To fids.Length - 1
				compfid = fids(i)
				'获取对应的图元
				gp = CadObj.GetObjValue(fno, compfid)
				If gp Is Nothing Then Continue For
				Dim tgs As CadLib.PointDouble = Nothing
				If TypeOf gp Is CadLib.PolyLineBlock Then
					tgs = Func.ComponentMath.GetTowLineIntersecPt(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), p1, p2)
					If Not Func.ComponentMath.IsBreakLine(DirectCast(gp, CadLib.PolyLineBlock).ps(0), DirectCast(gp, CadLib.PolyLineBlock).ps(1), tgs) Then Continue For
					If pt.Y - tgs.Y >= distance Then
						If pt.Y - tgs.Y < quceDis Then
							quceDis = pt.Y - tgs.Y
							refid = compfid
						End If
					End If
				ElseIf TypeOf gp Is CadLib.ArcBlock Then
					Dim outPts() As CadLib.PointDouble = Nothing
					Dim Origin As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr)
					Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(gp.DblMbr)
					Dim endAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).EndAng
					Dim startAng As Double = 360 - DirectCast(gp, CadLib.ArcBlock).StartAng
					Func.ComponentMath.GetArcLineIntersectPt(p1, p2, Origin, radius, endAng, startAng, outPts)
					If outPts Is Nothing Then Continue For
					For j As Integer = 0 To outPts.Length - 1
						If Func.ComponentMath.IsBreakArc(Func.ComponentMath.GetOriginPtByMbr(gp.DblMbr), Func.ComponentMath.GetRadiusByMbr(gp.DblMbr), 360 - DirectCast(gp, CadLib.ArcBlock).EndAng, 360 - DirectCast(gp, CadLib.ArcBlock).StartAng, outPts(j)) Then
							tgs = outPts(j)
							If pt.Y - tgs.Y >= distance Then
								If pt.Y - tgs.Y < quceDis Then
									quceDis = pt.Y - tgs.Y
									refid = compfid
								End If
							End If
						End If
					Next
				End If
			Next
		End If
	End Sub
End Class
''' <summary>
''' A component whose only work happens in Init, which opens a dialog on the component's drawing.
''' </summary>
Public Class FindOverGraphyClass
	Inherits BaseComponet
	'查找重复CAD图形
	Public Sub New()
	End Sub

	Public Overrides Sub Init()
		' Each call to Init creates a new FindSameCPTdlg and hands it the component's CadObj
		' before Show, so the dialog works on the same drawing as the component.
		Dim dlg As New FindSameCPTdlg
		dlg.CadObj = CadObj
		dlg.Show()
	End Sub
End Class
