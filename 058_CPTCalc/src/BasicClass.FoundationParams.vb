' Resolves links between Revit elements and measures the geometry of foundation and precast
' components. Several routines read a parameter on an element that holds another element's integer
' id, look that element up in the class-level document m_doc, and copy its parameter values into
' ByRef outputs. The other routines work on Solid geometry. They sort or classify solids by height
' or graphics style, turn faces into 2D graphics to test overlap or to measure area, and pick
' faces by normal direction or vertical extent. Every routine reads m_doc, so it must be set
' before any call. Lengths are multiplied by 304.8 to turn Revit's internal feet into millimetres.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class BasicClass
	Inherits BaseGraphy
#Region "PublicFunction"
	''' <summary>
	''' 获取楼板Element的图元。
	''' </summary>
	''' <param name="foundationElem">基础</param>
	''' <param name="tffpXs"></param>
	''' <param name="tfgzmWidth"></param>
	''' <remarks></remarks>
	Public Shared Sub GetFoundationTfParam(ByVal foundationElem As Element,
								   ByRef tffpXs As Single, ByRef tfgzmWidth As Integer,
								   Optional ByRef retrieveTfElem As Element = Nothing)
		' The foundation's 凸肩封板面积 parameter is read as the integer id of a linked element. If it
		' is missing or empty, the routine returns and every ByRef output keeps the value the
		' caller passed in.
		Dim value As String = RevitLib.RevitDBOClass.GetProperValue(foundationElem, m_doc, ElementParameter.凸肩封板面积)
		If value Is Nothing OrElse value.Length = 0 Then Return
		Dim m_elemId = New ElementId(CInt(value))
		Dim element As Element = m_doc.GetElement(m_elemId)
		' The routine continues only when the linked element exists and its 族名称 equals Family.楼板.
		' In any other case nothing is written, including retrieveTfElem.
		If element Is Nothing OrElse RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.族名称) <> Family.楼板 Then Return
		Dim tfxs As String = RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.体面系数)
		If tfxs Is Nothing OrElse tfxs.Length <= 0 Then
		Else
			tfxs = tfxs.Trim
			' Takes the trimmed text after the first SEPARATOR_CROSS and assigns it to a Single
			' through implicit conversion. If the separator is absent, IndexOf gives -1, so the
			' start becomes 0 and the whole string is used.
			tffpXs = tfxs.Substring(tfxs.Trim.IndexOf(SEPARATOR_CROSS) + 1, tfxs.Trim.Length - (tfxs.Trim.IndexOf(SEPARATOR_CROSS) + 1))
		End If
		If RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封板面积) IsNot Nothing _
			AndAlso RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封板面积).Length > 0 Then
			' CInt rounds the 封板面积 text to the nearest integer. The parameter is read up to three
			' times, once per check.
			tfgzmWidth = CInt(RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封板面积))
		End If
		' retrieveTfElem is set only on this path, after the 族名称 check has passed. This can happen
		' even when neither numeric value was found.
		retrieveTfElem = element
	End Sub
	''' <summary>
	''' 获取楼板Element的图元。
	''' </summary>
	''' <param name="foundationElem">基础</param>
	''' <remarks></remarks>
	Public Shared Function GetFoundationTfqpHeight(ByVal foundationElem As Element) As Integer
		' Uses the same id lookup through 凸肩封板面积 as GetFoundationTfParam, but does not check 族名称.
		Dim value As String = RevitLib.RevitDBOClass.GetProperValue(foundationElem, m_doc, ElementParameter.凸肩封板面积)
		If value Is Nothing OrElse value.Length = 0 Then Return 0
		Dim m_elemId = New ElementId(CInt(value))
		Dim element As Element = m_doc.GetElement(m_elemId)
		If element Is Nothing Then Return 0
		If RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封包面积) IsNot Nothing _
			AndAlso RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封包面积).Length > 0 Then
			' When the 封包面积 value is missing, execution falls past this line. A VB function then
			' returns the Integer default, so the caller gets 0 for every failure path.
			Return CInt(RevitDBOClass.GetProperValue(element, m_doc, ElementParameter.封包面积))
		End If
	End Function
	Public Shared Sub GetFoundationDBFSParam(ByVal foundationElem As Element, ByRef DBFS As Element)
		Dim value As String = RevitLib.RevitDBOClass.GetProperValue(foundationElem, m_doc, ElementParameter.电缆管井构件类型)
		If value Is Nothing OrElse value.Length = 0 Then Exit Sub
		' Only the text after the last SEPARATOR_UNDER is used as the id. For a value with no
		' separator, LastIndexOf gives -1 and the whole string is taken.
		Dim numericvalue As String = value.Substring(value.LastIndexOf(SEPARATOR_UNDER) + 1)
		' The IsNumeric guard keeps CInt from throwing on a non-numeric suffix. In that case DBFS
		' stays unchanged.
		If Not IsNumeric(numericvalue) Then Exit Sub
		Dim m_elemId As New ElementId(CInt(numericvalue))
		Dim element As Element = m_doc.GetElement(m_elemId)
		' DBFS receives Nothing when the id does not resolve to an element in m_doc.
		DBFS = element
	End Sub

	''' <summary>
	''' 获取带前的节的高度
	''' </summary>
	''' <param name="jclElem">基础</param>
	''' <remarks></remarks>
	Public Shared Sub GetFoundationZMParam(ByVal jclElem As Element, ByRef zmPly As Integer, _
										   ByRef zmHeight As Integer, Optional ByRef colZMId As Collection = Nothing, _
										   Optional ByRef colZM As Collection = Nothing)
		' The 构件前的节 parameter holds a ';'-separated list of element ids. When it is empty, both
		' collections and both numbers stay as the caller passed them.
		Dim str As String = RevitLib.RevitDBOClass.GetProperValue(jclElem, m_doc, ElementParameter.构件前的节)
		If str Is Nothing OrElse str.Length = 0 Then Exit Sub
		colZMId = New Collection
		colZM = New Collection
		Dim arry As String() = str.Split(New Char() {";"c})
		If arry IsNot Nothing Then
			For Each _str As String In arry
				' The key check matters because adding a duplicate key to a VB Collection throws.
				' A repeated id is stored only once. An entry that is not an integer makes
				' Integer.Parse throw.
				If colZMId.Contains(_str) = False Then
					colZMId.Add(New ElementId(Integer.Parse(_str)), _str)

					Dim element As Element = m_doc.GetElement(New ElementId(Integer.Parse(_str)))
					If element IsNot Nothing AndAlso colZM.Contains(_str) = False Then
						colZM.Add(element, _str)
					End If
				End If
			Next
		End If
		' Only the first resolved element is measured, because VB Collections are 1-based. Its
		' width is cast to Wall, converted to mm and rounded by CInt. The cast throws if that
		' element is not a Wall.
		If colZM.Count > 0 Then
			Dim zmElem As Element = colZM(1)
			If zmElem IsNot Nothing Then
				zmPly = CInt(CType(zmElem, Wall).Width * 304.8)
				MemoryProperDataClass.GetComponentHeight(m_doc, zmElem, zmHeight)
			End If
		End If
	End Sub

	''' <summary>
	''' 判断构件是否按上表面排列
	''' </summary>
	''' <param name="elem"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function IsArrangeFromUpperSurface(ByVal elem As Element) As Boolean
		If elem Is Nothing Then
			Return False
		Else
			' Returns True only when the 排列方式 text equals CBFX_上表面 exactly.
			If RevitDBOClass.GetProperValue(elem, m_doc, ElementParameter.排列方式) = CBFX_上表面 Then
				Return True
			Else
				Return False
			End If
		End If
	End Function

#End Region
#Region "获取宿主"
	''' <summary>
	''' 获取构件的宿主构件 20160826
	''' </summary>
	''' <param name="subElem"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetComponentHost(ByVal subElem As Element) As Element
		' Returns Nothing when 宿主的Id is empty. Otherwise the text is converted with CInt and
		' looked up in m_doc.
		Dim str As String = RevitDBOClass.GetProperValue(subElem, m_doc, ElementParameter.宿主的Id)

		If str Is Nothing OrElse str.Length = 0 Then
			Return Nothing
		Else
			Dim m_elemId As New ElementId(CInt(str))
			Return m_doc.GetElement(m_elemId)
		End If
	End Function
#End Region

#Region ""
	''' <summary>
	''' 获取预制构件的长度
	''' </summary>
	''' <param name="elem">预制构件</param>
	''' <param name="ZC">上段长度</param>
	''' <param name="ZJC">下突长度</param>
	''' <param name="len">长度</param>
	Public Sub GetYZZLength(elem As Element, ByRef ZC As Double, ByRef ZJC As Double, ByRef len As Double)
		'同时计算上段图元和截掉部分图元
		Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
		' When there are exactly two solids, the one whose centroid has the higher Z is treated as
		' the upper section. ZC is the height of that solid's bounding box and ZJC the height of
		' the other. For example, boxes 2 ft and 0.5 ft tall give ZC=609.6, ZJC=152.4 and len=762
		' mm.
		If solids IsNot Nothing Then
			If solids.Length = 2 Then
				Dim solid As Solid = solids(0)
				Dim centroid As XYZ = solid.ComputeCentroid
				Dim MinZ1 As Double = 0
				If centroid IsNot Nothing Then MinZ1 = centroid.Z
				Dim solid_1 As Solid = solids(1)
				Dim centroid_1 As XYZ = solid_1.ComputeCentroid
				Dim MinZ_1 As Double = 0
				If centroid_1 IsNot Nothing Then MinZ_1 = centroid_1.Z
				If MinZ1 > MinZ_1 Then
					'solid在上
					ZC = Math.Abs(CType(solid, Solid).GetBoundingBox().Max.Z - CType(solid, Solid).GetBoundingBox().Min.Z) * 304.8
					ZJC = Math.Abs(CType(solids(1), Solid).GetBoundingBox().Max.Z - CType(solids(1), Solid).GetBoundingBox().Min.Z) * 304.8
					len = ZC + ZJC
				Else
					'solids(1)在上
					ZC = Math.Abs(CType(solids(1), Solid).GetBoundingBox().Max.Z - CType(solids(1), Solid).GetBoundingBox().Min.Z) * 304.8
					ZJC = Math.Abs(CType(solid, Solid).GetBoundingBox().Max.Z - CType(solid, Solid).GetBoundingBox().Min.Z) * 304.8
					len = ZC + ZJC
				End If
			Else
				' For any other count of solids, ZC and ZJC are not written. len becomes the
				' height of the union solid's bounding box.
				Dim unionSolid As Solid = Intersect.GetUnionSolid(solids)
				Dim box As BoundingBoxXYZ = unionSolid.GetBoundingBox
				len = Math.Abs(box.Max.Z - box.Min.Z) * 304.8
			End If
		End If
	End Sub

	''' <summary>
	''' 锚杯及上部阶梯体积
	''' </summary>
	''' <param name="solids">构件所有实体</param>
	''' <param name="zsVol">锚杯总体积</param>
	''' <param name="hbVol">上部阶梯总体积</param>
	''' <param name="zssolid">锚杯实体</param>
	''' <param name="hbsolid">上部阶梯实体</param>
	''' <remarks></remarks>
	Public Sub GetHBAndZSVol(solids() As Solid, ByRef zsVol As Double, ByRef hbVol As Double,
								 ByRef zssolid As Collection, ByRef hbsolid As Collection)
		zssolid = New Collection
		hbsolid = New Collection
		' Solids are grouped by the name of their graphics style. Names other than the two
		' compared ones are ignored.
		For Each solid As Solid In solids
			Dim ggs As GraphicsStyle = m_doc.GetElement(solid.GraphicsStyleId)
			If ggs IsNot Nothing Then
				If ggs.Name = ElementParameter.其它 Then
					zssolid.Add(solid)
				End If
				If ggs.Name = ElementParameter.下沉部分 Then
					hbsolid.Add(solid)
				End If
			End If
		Next
		' Volumes are added only when both groups are non-empty. They are added with +=, so the
		' caller must zero zsVol and hbVol first. 304.8³ converts ft³ to mm³, so 1 ft³ adds
		' 28,316,846.592.
		If zssolid.Count <> 0 AndAlso hbsolid.Count <> 0 Then
			For Each solid As Solid In zssolid
				zsVol += solid.Volume * 304.8 * 304.8 * 304.8
			Next
			For Each solid As Solid In hbsolid
				hbVol += solid.Volume * 304.8 * 304.8 * 304.8
			Next
		End If
	End Sub
	''' <summary>
	    ''' 获取预制构件上段的宽度、长度以及下突部分支撑的宽度、长度
	    ''' </summary>
	    ''' <param name="elem">预制构件</param>
	    ''' <param name="width"></param>
	    ''' <param name="len"></param>
	    ''' <remarks></remarks>
	Public Sub GetYZZWidthLengthArea(elem As Element, ByRef width As Double, ByRef len As Double, ByRef radius As Double, ByRef area As Double)
		Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine) '获取预制构件的实体
		If solids IsNot Nothing Then
			' After sorting by centroid, the last element is taken as the highest solid. The loop
			' below then settles on the solid whose volume matches the largest.
			Array.Sort(solids, New CompareSolidByComputeCentroid)
			Dim max As Solid = solids(solids.GetUpperBound(0)) '找到最上面的实体'' 最上面的实体
			Dim maxsolidvol As Double = 0.0
			For Each item As Solid In solids
				If item.Volume > maxsolidvol Then maxsolidvol = item.Volume '不同层 实体的体积定都是相同的

			Next
			Dim index As Integer = -1
			' This keeps the last sorted solid if its volume is within 0.00001 ft³ of the largest.
			' Otherwise it walks from solids(0) upward and stops at the first solid that matches.
			For i As Integer = 1 To solids.Length - 1
				index = index + 1
				If Math.Abs(max.Volume - maxsolidvol) < 0.00001 Then Exit For '比较 最上面的体积 减去最大的体积小于0.0001， 那么就说明就是对的
				max = solids(index)
			Next
			If max IsNot Nothing Then
				Dim f As Face = Nothing
				If max.Faces.Size > 0 Then
					Dim col As New Collection
					Dim iscirecl As Boolean = True '是否是圆柱 只要有一个面不是平面就是圆柱形
					Dim gp As GraphicsBlock
					' Only the first planar face that yields edges is used. Its line and arc edges
					' are gathered, and the loop stops once any are collected.
					For Each Face As Face In max.Faces
						If TypeOf Face Is PlanarFace Then
							f = Face
							Dim edgearrarr As EdgeArrayArray = Face.EdgeLoops
							For Each edgeArray As EdgeArray In edgearrarr
								For Each edge As Edge In edgeArray
									Dim cu As Curve = edge.AsCurve
									If TypeOf cu Is Line Then
										col.Add(CType(cu, Line))

										' A single straight edge marks the section as not round.
										' iscirecl stays True only when every gathered edge is an
										' arc.
										iscirecl = False
									ElseIf TypeOf cu Is Arc Then
										col.Add(CType(cu, Arc))

									End If
								Next
							Next
							If col.Count > 0 Then Exit For
						End If
					Next
					gp = Nothing
					Graphics2DLib.Graphics2D.GetGraphyByObjCol(col, gp) '通过objectCollcet集合 变换成CAD里面的一个个图元
					If gp IsNot Nothing Then
						' When CalcArea succeeds, len and width are swapped if needed so that len
						' >= width. When CalcArea fails, or no graphic was built, the area falls
						' back to the face area in mm², and len and width are left unchanged.
						If CalcArea(gp, len, width, area) = True Then '算面积
							If len < width Then
								Dim dou As Double = len
								len = width
								width = dou
							End If
						Else
							area = f.Area * 304.8 * 304.8
						End If

					Else
						area = f.Area * 304.8 * 304.8
					End If
					If iscirecl = True Then '如果是圆柱体计算半径
						' The radius is taken from the computed area, using the class field curEle
						' rather than elem.
						radius = MemoryProperDataClass.GetPoleRadius(curEle, area) '面积除以pi  在开方开出来
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' 判断是否放坡
	''' </summary>
	''' <param name="solids"></param>
	''' <returns></returns>
	Public Function IsSlopeTF(ByVal solids() As Solid) As Boolean
		If solids Is Nothing Then Return False
		Dim retValue As Boolean = False
		For Each _solid As Solid In solids
			' Null solids and solids without faces are skipped.
			If _solid Is Nothing OrElse _solid.Faces.Size = 0 Then Continue For
			Dim _faceArray As New FaceArray
			For Each _face As Face In _solid.Faces
				If TypeOf _face Is PlanarFace Then
					Dim normal As XYZ = _face.ComputeNormal(New UV(0.5, 0.5))
					' Only planar faces facing straight up or straight down, with normal Z within
					' PRECISION of ±1, are collected as the horizontal top and bottom faces.
					If Math.Abs(normal.Z - 1) < PRECISION OrElse Math.Abs(normal.Z + 1) < PRECISION Then
						_faceArray.Append(_face)
					End If
				End If
			Next
			If _faceArray.Size >= 2 Then
				Dim TopArea As Double = _faceArray(0).Area
				For Each _face As Face In _faceArray
					' A solid counts as sloped when any horizontal face differs in area from the
					' first by 0.1 ft² or more. For example, faces of 4 ft² and 9 ft² return True,
					' while two faces of 4 ft² do not.
					If Not Math.Abs(TopArea - _face.Area) < 0.1 Then
						retValue = True
						Return True
					End If
				Next
			End If
		Next
		Return retValue
	End Function
	''' <summary>
	''' 获取需要扣减的不平面以及其上部平面
	''' </summary>
	''' <param name="pf"></param>
	''' <param name="diffDljcSolid"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNeedDedctionFace(ByVal pf As PlanarFace, ByVal diffDljcSolid As Solid) As Collection
		Dim retValue As New Collection
		If pf Is Nothing OrElse diffDljcSolid Is Nothing Then
			Return retValue
		End If
		Dim currentNormal As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
		Dim pfCol As New Collection
		For Each CurFace As Face In diffDljcSolid.Faces
			If TypeOf CurFace Is PlanarFace Then
				Dim CurFaceNormal As XYZ = CurFace.ComputeNormal(New UV(0.5, 0.5))
				Dim angle As Double = currentNormal.AngleTo(CurFaceNormal)
				' A face of the other solid is a candidate when it is parallel or antiparallel to
				' pf within PRECISION radians. It must also lie less than 1 ft from pf, as
				' measured by CalcFaceToFaceDistance.
				If Math.Abs(angle) < PRECISION OrElse Math.Abs(angle - Math.PI) < PRECISION Then
					If CalcGeometry3D.CalcFaceToFaceDistance(pf, CType(CurFace, PlanarFace)) < 1 Then
						pfCol.Add(CurFace)
					End If
				End If
			End If
		Next
		If pfCol.Count <= 0 Then Return retValue
		Dim IsHShape As Boolean = False
		' When pf is horizontal, both faces are converted directly to plan area graphics.
		' Otherwise they are projected into a 2D frame built from pf by GetRelativeCoordinate.
		If Math.Abs(pf.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
		   Math.Abs(pf.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
			IsHShape = True
		End If
		Dim pfMaxLine As Line = Nothing, pfMinLine As Line = Nothing
		Dim originPt As XYZ = Nothing, vectorXY As XYZ = Nothing, vectorYZ As XYZ = Nothing
		Dim yRef As Double = 0.0, xRef As Double = 0.0
		Dim xyzRef As String = YES
		CalcGeometry3D.GetRelativeCoordinate(pf, pfMaxLine, pfMinLine, originPt, vectorXY, vectorYZ, xyzRef)
		Dim table As New MTJClass.AxisInformation
		table.axisX = pfMaxLine : table.axisY = pfMinLine
		table.originPt = originPt
		table.vectorX = vectorXY : table.vectorY = vectorYZ
		table.yRef = yRef : table.xRef = xRef
		table.xyzRef = xyzRef
		Dim pfGraphy As GraphicsBlock = Nothing
		If IsHShape Then
			pfGraphy = CalcTransform.TransformFaceToAreaGraphy1(pf)
		Else
			pfGraphy = CalcGeometry3D.Transform3DTo2DGraphy(pf, pfMaxLine, pfMinLine, originPt, vectorXY, vectorYZ, xyzRef)
		End If

		If pfGraphy IsNot Nothing Then
			For Each face As Face In pfCol
				Dim _gLst() As GraphicsWithHole = Nothing
				If IsHShape Then
					CalcTransform.TransformFaceToAreaGraphy(face, _gLst)
				Else
					CalcTransform.TransformFaceToAreaGraphy(face, table, _gLst)
				End If
				If _gLst IsNot Nothing AndAlso _gLst.Length > 0 Then
					For Each _g As GraphicsWithHole In _gLst
						' A candidate is kept as soon as any one of its area graphics overlaps
						' pf's graphic. Exit For ensures each face is added at most once.
						If OverlayClass.IsOverGraphy1(pfGraphy, _g.areaObj) Then
							retValue.Add(face)
							Exit For
						End If
					Next
				End If
			Next
		End If
		Return retValue
	End Function
	''' <summary>
	''' 获取需要扣减的不平面以及其上部平面
	''' </summary>
	''' <param name="pf"></param>
	''' <param name="diffDljcSolid"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNeedDedctionFace(ByVal pf As PlanarFace, ByVal diffDljcSolid As Solid, ByVal isFaceArr As Boolean) As FaceArray
		Dim retValue As New FaceArray
		If pf Is Nothing OrElse diffDljcSolid Is Nothing Then Return retValue
		Dim currentNormal As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
		Dim pfCol As New Collection
		For Each CurFace As Face In diffDljcSolid.Faces
			If TypeOf CurFace Is PlanarFace Then
				Dim CurFaceNormal As XYZ = CurFace.ComputeNormal(New UV(0.5, 0.5))
				Dim angle As Double = currentNormal.AngleTo(CurFaceNormal)
				If Math.Abs(angle) < PRECISION OrElse Math.Abs(angle - Math.PI) < PRECISION Then
					If CalcGeometry3D.CalcFaceToFaceDistance(pf, CType(CurFace, PlanarFace)) < 1 Then
						pfCol.Add(CurFace)
					End If
				End If
			End If
		Next
		If pfCol.Count > 0 Then
			Dim pfMaxLine As Line = Nothing, pfMinLine As Line = Nothing
			Dim yR As Double = 0.0, xR As Double = 0.0
			Dim xyzR As String = YES
			CalcGeometry3D.GetRelativeCoordinate(pf, pfMaxLine, pfMinLine, xR, yR, xyzR)
			' Unlike the Collection overload, this one always projects both pf and the candidates
			' into pf's own 2D frame, whatever the orientation.
			Dim pfGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(pf, pfMaxLine, pfMinLine, xyzR, yR, xR)
			If pfGraphy IsNot Nothing Then
				For Each face As Face In pfCol
					Dim faceGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(face, pfMaxLine, pfMinLine, xyzR, yR, xR)
					' Projections with zero area are skipped before the overlap test. A face seen
					' edge-on gives such a projection.
					If faceGraphy IsNot Nothing AndAlso faceGraphy.CalcArea <> 0 Then
						If OverlayClass.IsOverGraphy1(pfGraphy, faceGraphy) Then
							retValue.Append(face)
						End If
					End If
				Next
			End If
		End If
		Return retValue
	End Function
	''' <summary>
	''' 获取实体需要计算模板的面
	''' </summary>
	''' <param name="s"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNeedCalcModuleFace(ByVal s As Solid) As FaceArray
		Dim minPoint As XYZ = Nothing
		Dim absZ As Double
		' Returns Nothing, not an empty array, when there is no solid or no bounding box. Callers
		' must handle both cases.
		If s Is Nothing Then Return Nothing
		Dim box As BoundingBoxXYZ = s.GetBoundingBox
		If box Is Nothing Then Return Nothing
		Dim maxPoint As XYZ = box.Max
		minPoint = box.Min
		absZ = Math.Abs(maxPoint.Z - minPoint.Z)
		Dim retValue As New FaceArray
		Dim faceMaxElevation As Double = 0.0
		Dim faceMinElevation As Double = 0.0
		For Each f As Face In s.Faces
			If TypeOf f Is PlanarFace Then
				CalcGeometry3D.GetFaceMaxMinElevation(f, faceMaxElevation, faceMinElevation)
				' A planar face is kept when its vertical extent equals the full height of the
				' solid within PRECISION. For a solid 3 ft tall, a side face running from 0 to 3
				' ft is kept, while the flat top and bottom faces, whose extent is 0, are
				' excluded.
				If Math.Abs(absZ - (faceMaxElevation - faceMinElevation)) < PRECISION Then
					retValue.Append(f)
				End If
			End If
		Next
		Return retValue
	End Function
	''' <summary>
	''' 获取实体需要计算模板的面
	''' </summary>
	''' <param name="s"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNeedMTJCalcModuleFace(elem As Element, ByVal s As Solid) As FaceArray
		If s Is Nothing Then Return Nothing
		' The reference direction is the normal of the host object's top face, sampled at the
		' face's UV midpoint.
		Dim topFace As Face = CalcGeometry3D.GetHostObjectTopFace(elem)
		Dim retValue As New FaceArray
		For Each face As Face In s.Faces
			If TypeOf face Is PlanarFace Then
				' A planar face is kept when its normal is perpendicular to the top face's normal,
				' with |dot| < 0.0001. These are the faces standing at right angles to the top
				' face, such as vertical sides under a horizontal top.
				If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).DotProduct(topFace.ComputeNormal(New UV(0.5, 0.5)))) < 0.0001 Then
					'计算法向量积
					retValue.Append(face)
				End If
			End If
		Next
		Return retValue
	End Function

#End Region
End Class
