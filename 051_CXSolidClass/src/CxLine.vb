''' <summary>
''' 用于计算获取曲线上的点
''' </summary>
Public Class CxLine
	Inherits CxCurve
	''' <summary>
	''' Unit direction cached on first read of Direction.
	''' </summary>
	Private _Direction As CxXYZ

	Public Sub New(xyz1 As CxXYZ, xyz2 As CxXYZ)
		_starxyz = xyz1
		_endxyz = xyz2
	End Sub
	''' <summary>
	''' 计算曲线长度
	''' </summary>
	Public Overrides Function CalcDistance() As Double
		' Length is the straight distance between the two end points.
		Return Starxyz.CalcDistance(Endxyz)
	End Function

	Public ReadOnly Property Direction As CxXYZ
		Get
			If _Direction Is Nothing Then
				_Direction = (Me.Endxyz - Me.Starxyz).Normalize
			End If
			Return _Direction
		End Get
	End Property

	''' <param name="dfb">获取步数点 步数起始点为0 结束点为1</param>
	Public Overrides Function Evaluate(dfb As Double) As CxXYZ

		' dfb is scaled by the length and applied from the start toward the end. 0 gives the
		' start, 1 the end, and values outside 0–1 land beyond the segment.
		Dim vec As CxXYZ = Me.Endxyz - Me.Starxyz
		Dim dist As Double = Me.CalcDistance() * dfb
		Return Me.Starxyz.GetExtendXyz(vec, dist)
	End Function

	''' <summary>
	''' 获取外部点在曲线上的投影点
	''' </summary>
	''' <param name="outpt">外部点</param>
	''' <returns>投影点</returns>
	Public Overrides Function GetProjectPt(outpt As CxXYZ) As CxXYZ

		'向量
		Dim vecP0_Pt As CxXYZ = outpt - Me.Starxyz
		Dim VecP0_p1 As CxXYZ = Me.Endxyz - Me.Starxyz
		' A point at the start point is returned as is.
		If vecP0_Pt.IsZero() Then
			Return outpt
		End If
		Dim vecP0_p1length As Double = VecP0_p1.GetLength
		' This is a scalar projection onto the unbounded line, with no clamping. For start
		' (0,0,0), end (10,0,0) and point (4,3,0), the dot product is 40, 40/10 = 4, and the
		' result is start + U·0.4 = (4,0,0).
		Dim vecProjrctLen As Double = VecP0_p1.DotProduct(vecP0_Pt) / vecP0_p1length
		Dim outPt1 As CxXYZ = Me.Starxyz + VecP0_p1 * (vecProjrctLen / vecP0_p1length)
		Return outPt1

	End Function

	''' <summary>
	''' 获取外部点在当前直线上的投影距离
	''' </summary>
	''' <param name="outpt">外部点</param>
	''' <returns>投影距离</returns>
	Public Overrides Function GetProjectDistance(outpt As CxXYZ) As Double
		' Perpendicular distance to the unbounded line. The base IsPtOnCurve compares it with 0.5.
		Dim pt1 As CxXYZ = Me.GetProjectPt(outpt)
		Return pt1.CalcDistance(outpt)
	End Function

	''' <summary>
	''' 计算曲线微分 
	''' </summary>
	''' <param name="outpt">曲线上的点 默认不检查点是否在曲线上</param>
	Public Overrides Function ComputeDerivatives(outpt As CxXYZ) As CxXYZ
		' The same unit direction for every point; outpt is not used.
		Return (Me.Endxyz - Me.Starxyz).Normalize()
	End Function

	''' <summary>
	''' 曲线相交
	''' </summary>
	''' <param name="outcurve">外部曲线</param>
	''' <returns>相交点集合, 如果平行则为空数组</returns>
	Public Overrides Function Intersect(outcurve As CxCurve, Optional boundThis As Boolean = True, Optional boundOther As Boolean = True) As List(Of CxXYZ)
		' 范围指本线段
		Dim vartSeg As List(Of CxXYZ) = New List(Of CxXYZ)
		' Only lines and arcs are handled; any other curve type yields an empty list.
		If (TypeOf outcurve Is CxLine) Then
			Dim varLine2 As CxLine = TryCast(outcurve, CxLine)
			vartSeg = Me.IntersectLine(varLine2)
		ElseIf (TypeOf outcurve Is CxArc) Then '圆弧 
			'圆弧 分 
			'1、不垂直圆弧平面 需要计算是否在范围中
			'2、垂直圆弧平面  分为有交点和 垂直但无交点。
			Dim varArc2 As CxArc = TryCast(outcurve, CxArc)

			' Distances of both end points from the arc's plane; they are used only when the line
			' runs parallel to that plane.
			Dim vardis As Double = varArc2.Plane.GetProjectDistance(Me.Starxyz)
			Dim vardis1 As Double = varArc2.Plane.GetProjectDistance(Me.Endxyz)

			' A direction perpendicular to the plane normal means the line is parallel to the
			' plane or lies in it.
			Dim varI As Boolean = varArc2.Plane.Normal.IsVerticalVector(Me.Direction)
			'直线与圆弧平面相交 直接求直线和平面的交点
			If (Not varI) Then '

				' Not parallel: each candidate point from the plane intersection is kept only if
				' it is on the arc, checked with boundOther.
				Dim listintersectY As List(Of CxXYZ) = varArc2.Plane.Intersect(Me)
				'检查交点是否在圆弧上
				Dim varXYZIntersect As CxXYZ '
				For Each k In listintersectY
					varXYZIntersect = k
					If (varArc2.IsOnCurve(varXYZIntersect, boundOther)) Then
						vartSeg.Add(varXYZIntersect) '
					End If
				Next
			Else
				' Parallel with either end more than 0.38 off the plane: the candidates are
				' checked with outcurve.IsOnCurve at its default bound. They are returned here,
				' without going through the bound filter below.
				If (vardis > 0.38 OrElse vardis1 > 0.38) Then

					Dim listintersectY As List(Of CxXYZ) = varArc2.Plane.Intersect(outcurve) '根据平面计算直线是否包含在里面  
					'检查直线应该在圆弧上，再判断直线是不是当前面相交
					Dim varXYZIntersect As CxXYZ '
					For Each k In listintersectY

						varXYZIntersect = k
						If (outcurve.IsOnCurve(varXYZIntersect)) Then
							vartSeg.Add(varXYZIntersect) '
						End If
					Next
					Return vartSeg
				Else '直线在圆弧平面上
					' The line lies in the arc plane, so this is a line–circle test on the arc's
					' centre and radius. d is the distance from the centre to its foot on the
					' line. If |d − r| < 0.38 the line is tangent and gives one point; otherwise
					' the points lie ±√(r² − d²) along the line, so r = 5 and d = 3 give offsets
					' ±4.
					Dim varEllipse As CxArc = outcurve
					Dim vartRadius As Double = varEllipse.Radius
					Dim vartOrigXYZ As CxXYZ = varEllipse.Orig
					Dim vartProjrctXYZ As CxXYZ = Me.GetProjectPt(vartOrigXYZ)
					Dim vartlength As Double = vartProjrctXYZ.CalcDistance(vartOrigXYZ)
					If (vartlength <= vartRadius) Then
						If (Math.Abs(vartlength - vartRadius) < 0.38) Then
							vartSeg.Add(vartProjrctXYZ)
						Else
							Dim vardisz As Double = Math.Sqrt(vartRadius * vartRadius - vartlength * vartlength)
							Dim varLinVector As CxXYZ = Me.Endxyz - Me.Starxyz
							Dim variLineXYZ As CxXYZ = vartProjrctXYZ.GetExtendXyz(varLinVector, vardisz)
							Dim variLineXYZ2 As CxXYZ = vartProjrctXYZ.GetExtendXyz(varLinVector, -vardisz)
							vartSeg.Add(variLineXYZ)
							vartSeg.Add(variLineXYZ2)
						End If

					End If
				End If
			End If
		End If
		Dim vartSeg2 As New List(Of CxXYZ)
		For Each tp In vartSeg

			' Final filter: boundThis requires the point to lie within this segment, and
			' boundOther requires it to lie on outcurve at its default bound. With both False
			' every candidate is kept.
			If (boundThis AndAlso boundOther) Then '两者都有约束
				If (Not IsOnCurve(tp)) Then
					Continue For
				End If
				If (Not outcurve.IsOnCurve(tp)) Then
					Continue For
				End If
				vartSeg2.Add(tp)
			ElseIf (boundThis AndAlso Not boundOther) Then
				If (IsOnCurve(tp)) Then
					vartSeg2.Add(tp)
				Else
					Continue For
				End If
			ElseIf (Not boundThis AndAlso boundOther) Then
				If (outcurve.IsOnCurve(tp)) Then
					vartSeg2.Add(tp)
				Else
					Continue For
				End If
			Else
				vartSeg2.Add(tp)
			End If
		Next
		Return vartSeg2

	End Function
	''' <summary>
	''' 直线相交
	''' </summary>
	''' <param name="outcurve">外部曲线</param>
	''' <returns>相交点集合, 如果平行则为空数组</returns>
	Private Function IntersectLine(outcurve As CxLine) As List(Of CxXYZ)
		'平面上两直线交点计算
		' S = (V^T*N) / (U^T*N) * P0
		' U = P1 - P0
		' D = P2 - P0
		' N = U * D; U叉乘D
		' U^T = P1^T - P0^T ;行向量
		' S = P0 + U(tU) = t*P1 + (1-t)P0
		Dim pArray As List(Of CxXYZ) = New List(Of CxXYZ)()
		Dim outCurrentVect As CxXYZ = outcurve.Endxyz - outcurve.Starxyz
		Dim curVect As CxXYZ = Me.Endxyz - Me.Starxyz

		' Parallel directions (tolerance 0.001), including collinear overlapping lines, give no
		' point.
		If (outCurrentVect.IsParallelVector(curVect, 0.001)) Then '向量平行 起点和方向必然一样
			Return pArray
		End If
		' U=P1-P0
		Dim varP1 As CxXYZ = Me.Starxyz - outcurve.Starxyz
		' Coincident start points return this start point at once, skipping the coplanarity test.
		If (varP1.Squared() < 0.0001F) Then
			pArray.Add(Me.Starxyz) ' 起点重合
			Return pArray
		End If
		' N = U * D; U叉乘D
		Dim n As CxXYZ = outCurrentVect.CrossProduct(curVect)
		' Coplanarity test: the normalised start-to-start offset dotted with the unit normal must
		' lie within ±0.01, otherwise the lines are skew.
		Dim vardot As Double = varP1.Normalize().DotProduct(n.Normalize()) '

		'两直线必须共面

		If (vardot >= 0.01 OrElse vardot <= -0.01) Then
			Return pArray
		End If
		If (n.Squared() < 0.0001F) Then ' N 模长不能太小
			Return pArray
		End If
		Dim proj As CxXYZ = varP1.CrossProduct(curVect)
		' lambda2 is the parameter along outcurve on the unbounded lines. For this
		' (0,0,0)–(10,0,0) and other (5,−5,0)–(5,5,0): n = (0,0,−100), varP1 = (−5,5,0), proj =
		' (0,0,−50), so lambda2 = 5000/10000 = 0.5. The point is (5,−5,0) + (0,10,0)·0.5 =
		' (5,0,0).
		Dim lambda2 As Double = proj.DotProduct(n) / n.Squared()
		Dim varout As CxXYZ = outcurve.Starxyz + outCurrentVect * lambda2
		pArray.Add(varout)
		Return pArray
	End Function


	''' <summary>
	''' 外部点是否在曲线上
	''' </summary>
	''' <param name="outpt">外部点</param>
	Public Overrides Function IsOnCurve(outpt As CxXYZ, Optional bound As Boolean = True) As Boolean
		Dim varisOnCurve As Boolean
		''先检查是不是在线上
		If (bound) Then '判断是否在直线上
			' Bounded: the point must first be within 0.5 of the unbounded line. Then its
			' distances to both ends must sum to the length within 0.38. On a 10-long line, a
			' point 4 from the start gives 4 + 6 = 10 and passes; one 12 from the start gives 12 +
			' 2 = 14 and fails.
			varisOnCurve = Me.IsPtOnCurve(outpt)
			If (Not varisOnCurve) Then
				Return False
			End If
			Dim vardist As Double = Me.CalcDistance()
			Dim vardist1 As Double = outpt.CalcDistance(Me.Starxyz)
			Dim vardist2 As Double = outpt.CalcDistance(Me.Endxyz)
			If (Math.Abs(vardist - vardist1 - vardist2) < 0.38) Then
				Return True
			Else
				Return False
			End If
		Else
			' Unbounded: only the distance to the infinite line matters.
			Return Me.IsPtOnCurve(outpt) '只需判断在直线上就可以
		End If

	End Function

	''' <summary>
	''' 判断是不是一个曲线
	''' </summary>
	''' <param name="outcurv">外部曲线</param>
	Public Overrides Function IsSameCurve(outcurv As CxCurve, Optional bound As Boolean = True) As Boolean

		' Only another CxLine can match.
		If (Not TypeOf outcurv Is CxLine) Then
			Return False
		Else
			' Bounded: the end points must match within 0.38, in the same or in reversed order.
			If (bound) Then 'if the curve orded
				Dim pstart As CxXYZ = outcurv.Starxyz
				Dim pend As CxXYZ = outcurv.Endxyz
				If (Me.Starxyz.IsSameXyz(pstart, 0.38)) Then
					If (Me.Endxyz.IsSameXyz(pend, 0.38)) Then
						Return True
					Else
						Return False
					End If
				ElseIf (Me.Starxyz.IsSameXyz(pend, 0.38)) Then
					If (Me.Endxyz.IsSameXyz(pstart, 0.38)) Then
						Return True
					Else
						Return False
					End If
				Else
					Return False
				End If
			Else '如果无约束  只要其端点在自己的范围内既可以返回true 
				' Unbounded: both ends of outcurv must lie on this infinite line, so any collinear
				' segment matches, whatever its extent.
				Dim pstart As CxXYZ = outcurv.Starxyz
				Dim pend As CxXYZ = outcurv.Endxyz
				If (Me.IsOnCurve(pstart, False) AndAlso Me.IsOnCurve(pend, False)) Then
					Return True
				Else
					Return False
				End If
			End If

		End If
	End Function

	''' <summary>
	''' 获取重叠曲线
	''' </summary>
	''' <param name="outcurve">外部曲线</param>
	Public Overrides Function GetOverCurve(outcurve As CxCurve) As List(Of CxCurve)
		' Returns the shared part of two collinear lines as one line, or an empty list.
		Dim varlist As List(Of CxCurve) = New List(Of CxCurve)()
		Dim varline As CxLine = TryCast(outcurve, CxLine)
		If (varline Is Nothing) Then
			Return varlist
		End If
		'先检查起点是不是在线上
		Dim varStarIson As Boolean = outcurve.IsOnCurve(Me.Starxyz, False)
		If (Not varStarIson) Then
			Return varlist
		End If
		'检查终点在不在线上
		Dim varStarIson1 As Boolean = outcurve.IsOnCurve(Me.Endxyz, False)
		If (Not varStarIson1) Then
			Return varlist
		End If
		Dim varIstartNull As CxXYZ = Nothing
		Dim varendStart As CxXYZ = Nothing
		Dim voS As CxXYZ = outcurve.Starxyz
		Dim ven As CxXYZ = outcurve.Endxyz
		' Start inside outcurve: if the end is also inside, the whole of this line is returned.
		' Otherwise the piece runs to whichever outcurve end lies on this line and differs from
		' the start.
		If (outcurve.IsOnCurve(Me.Starxyz)) Then
			varIstartNull = Me.Starxyz
			If (outcurve.IsOnCurve(Me.Endxyz)) Then
				varendStart = Me.Endxyz
				varlist.Add(New CxLine(varIstartNull, varendStart))
				Return varlist
			ElseIf (Me.IsOnCurve(voS) AndAlso (Not varIstartNull.IsSameXyz(voS, 0.38))) Then
				varendStart = voS
				varlist.Add(New CxLine(varIstartNull, varendStart))
				Return varlist
			ElseIf (Me.IsOnCurve(ven) AndAlso (Not varIstartNull.IsSameXyz(ven, 0.38))) Then
				varendStart = ven
				varlist.Add(New CxLine(varIstartNull, varendStart))
				Return varlist
			End If
		Else

			If (outcurve.IsOnCurve(Me.Endxyz)) Then
				varIstartNull = Me.Endxyz

				If (Me.IsOnCurve(voS) AndAlso (Not varIstartNull.IsSameXyz(voS, 0.38))) Then
					varendStart = voS
					varlist.Add(New CxLine(varIstartNull, varendStart))
					Return varlist
				ElseIf (Me.IsOnCurve(ven) AndAlso (Not varIstartNull.IsSameXyz(ven, 0.38))) Then
					varendStart = ven
					varlist.Add(New CxLine(varIstartNull, varendStart))
					Return varlist
				End If
			Else
				' Neither end is inside: outcurve is returned whole when its start lies on this
				' line; only voS is tested.
				If (Me.IsOnCurve(voS)) Then
					varIstartNull = voS
					varendStart = ven
					varlist.Add(New CxLine(varIstartNull, varendStart))
					Return varlist
				End If
				Return varlist
			End If
		End If
		Return varlist

	End Function

	''' <summary>
	''' 求反,不改变自身
	''' </summary>
	Public Overrides Function Reversed() As CxCurve
		' A new line with the end points swapped; this line is unchanged.
		Return New CxLine(Me._endxyz, Me._starxyz)
	End Function

	''' <summary>
	''' 计算点在曲线上的参数
	''' </summary>
	''' <param name="outpt">外部点</param>
	Public Overrides Function GetParameter(outpt As CxXYZ) As Double
		' Points off the bounded segment throw. The result is the unsigned distance from the start
		' over the length, so a point 4 along a 10-long line gives 0.4.
		If (Not Me.IsOnCurve(outpt)) Then
			Throw New Exception("oupt必须在直线上")
		End If
		Dim ofdist As Double = outpt.CalcDistance(Me.Starxyz)
		Return ofdist / Me.CalcDistance()
	End Function



	''' <summary>
	''' 延伸曲线
	''' </summary>
	''' <param name="extendStartDist">延长起点坐标的距离</param>
	''' <param name="extendEndDist">延长终点坐标的距离</param>
	''' <returns>返回延伸更新的Outline</returns>
	Public Overrides Function ExtendCurve(extendStartDist As Double, extendEndDist As Double) As CxCurve
		Dim starXYZ As CxXYZ = Me.Starxyz
		Dim endXYZ As CxXYZ = Me.Endxyz

		' The start point moves along the reversed direction and the end point along the
		' direction, each by its own distance. A zero distance leaves that end as it is.
		If (extendStartDist <> 0) Then
			starXYZ = Me.Starxyz.GetExtendXyz(Me.Direction * (-1), extendStartDist)
		End If
		If (extendEndDist <> 0) Then
			endXYZ = Me.Endxyz.GetExtendXyz(Me.Direction, extendEndDist)
		End If
		Return New CxLine(starXYZ, endXYZ)
	End Function


	'获取B盒
	Protected Overrides Function GetBoundingBox() As CxBoundingBox
		' The box spans the two end points.
		Return CxBoundingBox.CreateByXyzs(New CxXYZ() {Me.Starxyz, Me.Endxyz})
	End Function

	''' <summary>
	''' 使用变换对象创建一条新曲线
	''' </summary>
	''' <param name="ts">变换对象</param>
	Public Overrides Function CreateTransformed(ts As CxTransform) As CxCurve
		' Both end points are transformed and a new line is built; this line is unchanged.
		Dim xyz1 As CxXYZ = ts.TransformPt(Me.Starxyz)
		Dim xyz2 As CxXYZ = ts.TransformPt(Me.Endxyz)
		Return New CxLine(xyz1, xyz2)
	End Function

	''' <summary>
	''' 延伸曲线
	''' </summary>
	''' <param name="sPt">延伸后起点坐标</param>
	''' <param name="ePt">延伸后终点坐标</param>
	'''<returns>返回新的曲线对象</returns>
	Public Overrides Function ExtendCurve(sPt As CxXYZ, ePt As CxXYZ) As CxCurve
		'检查起点坐标和终点坐标是不是在直线上
		If (Me.IsOnCurve(sPt, False) = False OrElse Me.IsOnCurve(ePt, False) = False) Then
			' Both points only need to lie on the unbounded line, so they may lie past the current
			' ends. They become the new ends in the given order, which can reverse the line.
			Throw New Exception("延伸获取修剪的点必须在直线上")
		End If
		Return New CxLine(sPt, ePt)
	End Function

	''' <summary>
	''' 获取当前曲线相当于外部曲线的不重叠打断曲线
	''' </summary>
	''' <param name="outcurve">外部曲线</param>
	Public Overrides Function GetNoOverCurve(outcurve As CxCurve) As List(Of CxCurve)
		' Returns the parts of this line not covered by a collinear outcurve: zero, one or two
		' lines.
		Dim varlist As List(Of CxCurve) = New List(Of CxCurve)()
		Dim varline As CxLine = TryCast(outcurve, CxLine)
		If (varline Is Nothing) Then
			Return varlist
		End If
		'先检查起点是不是在线上
		Dim varStarIson As Boolean = outcurve.IsOnCurve(Me.Starxyz, False)
		If (Not varStarIson) Then
			Return varlist
		End If
		'检查终点在不在线上
		Dim varStarIson1 As Boolean = outcurve.IsOnCurve(Me.Endxyz, False)
		If (Not varStarIson1) Then
			Return varlist
		End If
		Dim varIstartNull As CxXYZ = Nothing
		Dim varendStart As CxXYZ = Nothing
		Dim voS As CxXYZ = outcurve.Starxyz
		Dim ven As CxXYZ = outcurve.Endxyz
		' Start outside outcurve with the end also outside: if outcurve's start lies on this line,
		' each end of this line pairs with its nearer outcurve end, so this 0–10 and other 3–6
		' give 0→3 and 10→6. If it does not, the whole line comes back as one piece.
		If (Not outcurve.IsOnCurve(Me.Starxyz)) Then
			varIstartNull = Me.Starxyz
			If (Not outcurve.IsOnCurve(Me.Endxyz)) Then
				varendStart = Me.Endxyz
				If (Me.IsOnCurve(voS)) Then '外部曲线在当前曲线中间 返回两段
					Dim varvoidistance = varIstartNull.CalcDistance(voS)
					Dim varvoidistance1 = varIstartNull.CalcDistance(ven)
					If (varvoidistance > varvoidistance1) Then
						varlist.Add(New CxLine(varIstartNull, ven))
						varlist.Add(New CxLine(varendStart, voS))
					Else
						varlist.Add(New CxLine(varIstartNull, voS))
						varlist.Add(New CxLine(varendStart, ven))
					End If
					Return varlist
				Else
					varlist.Add(New CxLine(varIstartNull, varendStart))
					Return varlist
				End If
			Else

				' Only the start is outside: one piece from the start to the nearer outcurve end,
				' so this 0–10 and other 5–15 give 0→5.
				Dim varvoidistance = varIstartNull.CalcDistance(voS)
				Dim varvoidistance1 = varIstartNull.CalcDistance(ven)
				If (varvoidistance > varvoidistance1) Then
					varlist.Add(New CxLine(varIstartNull, ven))
				Else
					varlist.Add(New CxLine(varIstartNull, voS))
				End If
				Return varlist
			End If
		Else

			' Only the end is outside: one piece from the end to the nearer outcurve end. Both
			' ends inside means this line is fully covered, and the list is empty.
			If (Not outcurve.IsOnCurve(Me.Endxyz)) Then
				varIstartNull = Me.Endxyz
				Dim varvoidistance = varIstartNull.CalcDistance(voS)
				Dim varvoidistance1 = varIstartNull.CalcDistance(ven)
				If (varvoidistance > varvoidistance1) Then
					varlist.Add(New CxLine(varIstartNull, ven))
				Else
					varlist.Add(New CxLine(varIstartNull, voS))
				End If
				Return varlist
			Else
				Return varlist
			End If
		End If
	End Function
End Class
