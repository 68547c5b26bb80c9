' Computes a pole's net side area inside a height band and writes the formula text, the value and
' a remark into calcResult. It first uses arrRule to choose which neighbouring element categories
' count as deductions, then picks one of three paths. If the pole is real or touches a beam-like
' category, it cuts the pole solid to the band and measures its faces. If wkAddStr is _ZDJ, it
' sums level-area outlines. Otherwise it builds an outline from xVal, yVal and a width. Every path
' applies the same ron multiplier, clamps results that are not positive to zero, and ends with
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "造柱腰线面积"
	'''<summary>
	''' 计算造柱腰线面积
	''' </summary>
	Private Sub CalcGZZMYCCGYXArea(elem As Element, GZZSolid As Solid, xVal As Double, yVal As Double, mycWidth As Double, _
							   poleArea As Double, cgpoleArea As Double, colGZZMYCParam As Collection, zcHeight As Double, _
							  arrRule As ArrayList, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod,
								wkAddStr As String, cgheight As Double, isReal As Boolean, ByRef calcResult As CalcResult, countItem As String)
		' sInterElem gathers the neighbour sets that each deduction helper reads. bIsOverBeam
		' becomes True when a filtered beam-like category actually intersects the pole, and that
		' forces the solid-cutting path below.
		Dim sInterElem As New PoleAreaInterElem
		Dim bIsOverBeam As Boolean = False
		Dim colCrossYZ As Collection = Nothing
		Dim mycW As Double = 0 '造柱腰线宽度
		Dim mycH As Integer = 0 '造柱腰线根数
		Dim listModuBlok As New Collection '模块
		Dim vbCalcMcd As Boolean = False '是否计算明柱帽
		Dim vbCalcLJ As Boolean = False
		Dim conditionwallarea As Double = 0 '墙可计算腰线的高度
		Dim bcf As Boolean = False
		Dim mycPoleArea As Double = 0
		' Only categories named in arrRule take part. With no rules every sInterElem set stays
		' unset and bIsOverBeam stays False.
		If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains(conZM) Then
				' Categories filtered against curEle raise bIsOverBeam only when at least one
				' element really intersects. Walls, girders, floors and similar sets further down
				' are assigned whole and never raise the flag.
				sInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
				If sInterElem.colInterZM IsNot Nothing AndAlso sInterElem.colInterZM.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conZD) Then
				sInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
				If sInterElem.colInterZD IsNot Nothing AndAlso sInterElem.colInterZD.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conMTJ) Then
				sInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
				If sInterElem.colInterMTJ IsNot Nothing AndAlso sInterElem.colInterMTJ.Count > 0 Then bIsOverBeam = True
			End If
			' Either of the two rule codes turns on the same deduction, and the same applies to
			' the TXJC pair below.
			If arrRule.Contains(conDLJC) OrElse arrRule.Contains(conDLJC10) Then
				sInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
				If sInterElem.colInterDLJC IsNot Nothing AndAlso sInterElem.colInterDLJC.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conJSJ) Then
				sInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
				If sInterElem.colInterJSJ IsNot Nothing AndAlso sInterElem.colInterJSJ.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conJCL) Then
				sInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
				If sInterElem.colInterJCL IsNot Nothing AndAlso sInterElem.colInterJCL.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conTXJC) OrElse arrRule.Contains(conTXJC10) Then
				sInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
				If sInterElem.colInterTXJC IsNot Nothing AndAlso sInterElem.colInterTXJC.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conSBJC) Then
				sInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
				If sInterElem.colInterSBJC IsNot Nothing AndAlso sInterElem.colInterSBJC.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conTWall) Then sInterElem.colInterTWall = colTwall
			If arrRule.Contains(conQWall) Then sInterElem.colinterQwall = colQwall
			If arrRule.Contains(conGirder) Then
				sInterElem.colInterGirder = colGirder
				sInterElem.listInterRFQGirder = colRFQGirder
			End If
			' colCrossYZ merges girders and JCL elements for the girder and board helpers. It has
			' to run after both sets are filled above.
			AddTwoCollection(sInterElem.colInterGirder, sInterElem.colInterJCL, colCrossYZ)
			If arrRule.Contains(conFloor) Then sInterElem.colInterBoard = colFloor
			If arrRule.Contains(conStairsLanding) Then sInterElem.colInterStairsLanding = colStairsLanding
			' Both MCD rule codes share colMCD. _MCD5 enables the MCD add-back and _MCD enables
			' the LJY deduction, and the code after each helper call zeroes whichever one is not
			' enabled.
			If arrRule.Contains(conMCD5) Then
				vbCalcMcd = True
				sInterElem.colInterMCD = colMCD
			End If
			If arrRule.Contains(conMCD) Then
				vbCalcLJ = True
				sInterElem.colInterMCD = colMCD
			End If
			If arrRule.Contains(conYZZ) Then sInterElem.colInterYZZ = colYZZ
			If arrRule.Contains(conYZL) Then sInterElem.colInterYZL = colYZL
			' The YZQ and YZNEQ sets are both copied into the same colInterYZQ, so the helpers see
			' them as one set.
			If arrRule.Contains(conYZQ) Then CopyCollection(colYZQ, sInterElem.colInterYZQ)
			If arrRule.Contains(conYZNEQ) Then CopyCollection(colYZNEQ, sInterElem.colInterYZQ)
			If arrRule.Contains(conYZB) Then sInterElem.colInterYZB = colYZB
			If arrRule.Contains(conYZYTB) Then
				sInterElem.colInterYZYTB = colYZYTB
				If sInterElem.colInterYZYTB IsNot Nothing AndAlso sInterElem.colInterYZYTB.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conYZKTB) Then
				sInterElem.colInterYZKTB = colYZKTB
				If sInterElem.colInterYZKTB IsNot Nothing AndAlso sInterElem.colInterYZKTB.Count > 0 Then bIsOverBeam = True
			End If
			If arrRule.Contains(conYZLT) Then
				sInterElem.colInterYZLT = colYZLT
				If sInterElem.colInterYZLT IsNot Nothing AndAlso sInterElem.colInterYZLT.Count > 0 Then bIsOverBeam = True
			End If
		End If
		' All ded* totals are in square millimetres. The helpers below add into them, and each
		' total is divided by 1000 twice to give square metres.
		Dim GZZWallInfo As List(Of OverObjClass) = Nothing '单面墙的墙扣除信息
		Dim dedGzzBYQArea As Double = 0
		Dim dedGzzBYTArea As Double = 0
		Dim dedZBPBYQArea As Double = 0
		Dim dedStairLandingArea As Double = 0
		Dim dedGZZYZQArea As Double = 0
		Dim dedMCDArea As Double = 0
		Dim dedGZZLJYArea As Double = 0
		Dim tempMYCClassInfo As New List(Of OverObjClass)
		Dim dedFloorArea As Double = 0
		Dim dedSBJCArea As Double = 0
		Dim dedGZZYZArea As Double = 0
		Dim dedRoofbeamArea As Double = 0
		Dim dedTxjc As Double = 0
		Dim dedJCLArea As Double = 0
		Dim dedGirderArea As Double = 0
		Dim dedGZZZMArea As Double = 0
		' ron is the multiplier used when CGSplitMethod is _CtfulCal. It is only passed to
		' GetAddfloor when ZJCCondition is positive. Otherwise it keeps 0, so a _CtfulCal split
		' multiplies the result by 0 and the non-positive check then clears it.
		Dim ron As Integer = 0
		Dim CGwstr As String = ""
		If isPoleAmountByHeight Then
			CGwstr += _Dsc26 & CTDbl(zcHeight) & _mmjs
		End If
		If ZJCCondition > 0 Then
			' The floor-add text is based on the smaller of zcHeight and cgheight.
			CGwstr += GetAddfloor(If(zcHeight > cgheight, cgheight, zcHeight), CGCondition, ZJCCondition, CGAddFloorMethod.mode, ron) & _GD1
		End If
		' conditionwallarea is the lower edge of the band above the pole base, and bcf tells the
		' helpers whether to apply it. _UpToHeight measures from the base (0, False). Every other
		' mode starts at CGCondition (True).
		If CGAreaMethod.mode = _UpToHeight Then
			conditionwallarea = 0
			bcf = False
		Else
			conditionwallarea = CGCondition
			bcf = True
		End If
		'如果直接判断层高是否有腰线比条件小 则不给造柱腰线切模
		If zcHeight >= CGCondition AndAlso CGAreaMethod.mode <> _OverZHeight Then
			' Any rule-selected beam-like intersection forces measurement from the real solid,
			' even for a pole that is not real.
			If isReal OrElse bIsOverBeam Then
				calcResult.remark = CGwstr
				' Revit works internally in feet, so the millimetre height is divided by 304.8.
				' CutWithHalfSpace keeps the side the normal points to, and the downward normal
				' keeps everything below zcDownHeight + cgheight. For example, a base of 0 with
				' cgheight 3000 cuts at about 9.843 ft.
				Dim sPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgheight) / 304.8))
				Dim sGZZSolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(GZZSolid, sPlane)
				Dim sFaceArray As FaceArray = GetPoleMoudle(sGZZSolid)
				If CGAreaMethod.mode = _CtfulCal Then
					' Under _CtfulCal, conditionwallarea equals CGCondition because the mode is
					' not _UpToHeight. The upward normal then also removes everything below the
					' band's lower edge, which leaves only the band itself.
					Dim sPlane2 As Plane =
						RevitVersionClass.NewPlane(New XYZ(0, 0, 1),
												   New XYZ(0, 0, (zcDownHeight + conditionwallarea) / 304.8))
					sGZZSolid = BooleanOperationsUtils.CutWithHalfSpace(sGZZSolid, sPlane2)
					sFaceArray = GetPoleMoudle(sGZZSolid)
				End If
				' The returned module values are subtracted without further scaling, so they are
				' in the same square-metre unit as zdgbArea / 1000 / 1000.
				Dim intersollid As PoleModuleInfo = GetPoleSubArea(sGZZSolid, sFaceArray, False, sInterElem, listModuBlok, countItem)
				Dim roofbeamarea As Double = 0
				' The MCD side area is only measured when _MCD5 is among the rules. It is added
				' back to the result rather than deducted.
				If vbCalcMcd Then roofbeamarea = GetMCDSideArea(sGZZSolid, colMCD)
				Dim zdgbArea As Double = 0
				If sFaceArray IsNot Nothing Then
					For Each sFace As Face In sFaceArray
						' Face.Area is in square feet, and multiplying by 304.8 twice gives square
						' millimetres. For example, 10 ft² becomes 929,030.4 mm², which is about
						' 0.929 m².
						zdgbArea += sFace.Area * 304.8 * 304.8
					Next
				End If
				calcResult.formula = _zdgbmyszmj & CTDbl(zdgbArea / 1000 / 1000) & _YZZK & CTDbl(intersollid.InterYZZModule) _
				& _YZLK & CTDbl(intersollid.InterYZLModule) & _YZQK & CTDbl(intersollid.InterYZQModule) & _YZNEQK & _
				 CTDbl(intersollid.InterYZNEQModule) & _YZBK & CTDbl(intersollid.InterYZBModule) & _YZYTBK & CTDbl(intersollid.InterYZYTBModule) & _
				 _YZKTBK & CTDbl(intersollid.InterYZKTBModule) & _YZLTK & CTDbl(intersollid.InterYZLTModule) & _
				_ZDK & CTDbl(intersollid.InterZDModule) & _ZMK & CTDbl(intersollid.InterZMModule) & _Dsc29 & CTDbl(intersollid.InterPoleModule) & _
				_MTJK & CTDbl(intersollid.InterMTJModule) & _DLJCK & CTDbl(intersollid.InterDLJCModule) & _
				_JSJK & CTDbl(intersollid.InterJSJModule) & _JCLK & CTDbl(intersollid.InterJCLModule) & _TXJCK & CTDbl(intersollid.InterTXJCModule) & _SBJCK & CTDbl(intersollid.InterSBJCModule) & _TWALLK & CTDbl(intersollid.InterTWallModule) & _GIRDERK & _
				CTDbl(intersollid.InterGirderModule) & _JCLTK & CTDbl(intersollid.InterRFQGirderModule) & _JCLK & CTDbl(intersollid.InterJCLModule) & _BOARDK & CTDbl(intersollid.InterBoardModule) & _ZBK & CTDbl(intersollid.InterStairsLandingModule) & _MCDK & CTDbl(intersollid.InterMCDModule) & _LJYK & CTDbl(intersollid.InterLJYModule) & _QWallK & CTDbl(intersollid.InterQWallModule) & _DSC30 & CTDbl(roofbeamarea)
				' Net area = band face area − every intersect module + roofbeamarea.
				calcResult.result = zdgbArea / 1000 / 1000 - (intersollid.InterYZZModule + intersollid.InterYZLModule + intersollid.InterYZQModule + intersollid.InterYZNEQModule + intersollid.InterYZBModule + intersollid.InterYZYTBModule + intersollid.InterYZKTBModule + intersollid.InterYZLTModule + intersollid.InterZDModule + intersollid.InterZMModule + intersollid.InterPoleModule + intersollid.InterTWallModule + intersollid.InterGirderModule + intersollid.InterRFQGirderModule + intersollid.InterJCLModule + intersollid.InterBoardModule + intersollid.InterStairsLandingModule + intersollid.InterMTJModule + intersollid.InterDLJCModule + intersollid.InterMCDModule + intersollid.InterLJYModule + intersollid.InterQWallModule + intersollid.InterJSJModule + intersollid.InterTXJCModule + intersollid.InterSBJCModule) + roofbeamarea
				If CGSplitMethod.mode = _CtfulCal Then
					calcResult.formula = _Total & calcResult.formula & _multi & ron
					calcResult.result *= ron
				End If
				' A non-positive net area clears formula, result and remark together, so no
				' negative or zero line is reported.
				If calcResult.result <= 0 Then
					calcResult.formula = ""
					calcResult.result = 0
					calcResult.remark = ""
				End If
				' The solid path passes the band's faces to the check, while the other two paths
				' pass curEle.
				GetDedectionsCheckContent(sFaceArray, listModuBlok, MemoryProperDataClass.CurType, countItem, calcResult)

			Else
				' _ZDJ measures from the level-area graphics in colGZZMYCParam instead of a
				' rectangular outline, and it returns before the outline path runs.
				If wkAddStr = _ZDJ Then
					If CGAreaMethod.mode = _UpToHeight Then
						' _UpToHeight uses the full poleArea as the gross area. Other modes ask
						' GetMYCCGArea for the area between CGCondition and cgheight.
						mycPoleArea = poleArea
					Else
						mycPoleArea = GetMYCCGArea(colGZZMYCParam, CGCondition, cgheight)
					End If
					calcResult.remark = CGwstr
					GZZWallInfo = Nothing
					' These totals are reset once before the loop, not per outline, so the helpers
					' add up their amounts across every LevelAreaGraphy.
					dedMCDArea = 0
					dedGZZLJYArea = 0
					For Each mgygCGParam As LevelAreaGraphy In colGZZMYCParam
						Dim curMYCClass As LevelAreaGraphy = mgygCGParam
						tempMYCClassInfo = New List(Of OverObjClass)
						' The first pass deducts YZZ, YZL, T-wall, YZQ, YZB and stair-landing
						' overlaps and fills GZZWallInfo with the wall overlaps it found.
						dedGZZYZArea += GetGZZMYCModuleOverWallArea(curEle, curMYCClass, sInterElem.colInterYZZ, sInterElem.colInterYZL,
																sInterElem.colInterTWall, Nothing, Nothing, False, True,
																Nothing, bcf, conditionwallarea,
																cgheight, GZZWallInfo, dedGzzBYQArea, dedGzzBYTArea, dedMCDArea,
																dedGZZLJYArea, listModuBlok, dedZBPBYQArea, sInterElem.colInterYZQ, dedGZZYZQArea, sInterElem.colInterYZB, dedStairLandingArea)
						' tempMYCClassInfo is rebuilt from the GZZWallInfo left by the first pass.
						' This lets the girder/board pass and the Q-wall pass use those wall
						' overlaps, so the order of the three calls matters.
						tempMYCClassInfo = New List(Of OverObjClass)
						If GZZWallInfo IsNot Nothing AndAlso GZZWallInfo.Count > 0 Then
							tempMYCClassInfo.AddRange(GZZWallInfo)
						End If
						GetGZZMYCModuleOverGirderAndBoardArea(curEle, curMYCClass, 0, sInterElem.colInterBoard, colCrossYZ, sInterElem.listInterRFQGirder,
															  colPole, sInterElem.colInterStairsLanding, True, True, bcf, conditionwallarea, cgheight,
															  GZZWallInfo, Nothing, tempMYCClassInfo,
															  dedGZZZMArea, dedGirderArea,
															  dedJCLArea,
															  dedFloorArea, dedSBJCArea, 0, dedTxjc, listModuBlok)
						' The second wall pass handles Q-walls and MCD. Its return value is booked
						' as the roofbeam deduction, while the MCD and LJY amounts arrive through
						' dedMCDArea and dedGZZLJYArea.
						dedRoofbeamArea += GetGZZMYCModuleOverWallArea(curEle, curMYCClass, Nothing, Nothing,
																   sInterElem.colinterQwall, Nothing, sInterElem.colInterMCD, True, True,
																   tempMYCClassInfo, bcf,
																   conditionwallarea, cgheight, Nothing, 0, 0, dedMCDArea, dedGZZLJYArea, listModuBlok, 0, Nothing, 0, Nothing, 0)
					Next
					If Not vbCalcMcd Then dedMCDArea = 0
					If Not vbCalcLJ Then dedGZZLJYArea = 0
					calcResult.formula = _zdgbmyszmj & CTDbl(mycPoleArea / 1000 / 1000) & _zjBWQK & CTDbl(dedGzzBYQArea / 1000 / 1000) & _
					_zjBWTK & CTDbl(dedGzzBYTArea / 1000 / 1000) & _ZBPBYQK & CTDbl(dedZBPBYQArea / 1000 / 1000) & _ZBPtK & CTDbl(dedStairLandingArea / 1000 / 1000) & _Dsc34 & CTDbl(dedGZZYZQArea / 1000 / 1000) & _GZZYZK & CTDbl(dedGZZYZArea / 1000 / 1000) & _RoofbeamK & CTDbl(dedRoofbeamArea / 1000 / 1000) & _GZZGirderK & CTDbl(dedGirderArea / 1000 / 1000) & _JCLTK & CTDbl(dedJCLArea / 1000 / 1000) & _GZZSBJCK & CTDbl(dedSBJCArea / 1000 / 1000) & _GZZZMK & CTDbl(dedGZZZMArea / 1000 / 1000) & _GZZTxjcK & CTDbl(dedTxjc / 1000 / 1000) & _GZZBoardK & CTDbl(dedFloorArea / 1000 / 1000) & _GZZLJYK & CTDbl(dedGZZLJYArea / 1000 / 1000) & _DSC30 & CTDbl(dedMCDArea / 1000 / 1000)
					' The sum is in mm² and is converted to m². For example, 2,000,000 − 500,000
					' mm² of deductions gives 1.5.
					calcResult.result = (mycPoleArea - dedGzzBYQArea - dedGzzBYTArea - dedZBPBYQArea - dedStairLandingArea _
					- dedGZZYZQArea - dedGZZYZArea - dedRoofbeamArea - dedGirderArea - dedSBJCArea - dedGZZZMArea - dedTxjc - dedFloorArea - dedGZZLJYArea + dedMCDArea - dedJCLArea) / 1000 / 1000
					If CGSplitMethod.mode = _CtfulCal Then
						calcResult.formula = _Total & calcResult.formula & _multi & ron
						calcResult.result *= ron
					End If
					If calcResult.result <= 0 Then
						calcResult.formula = ""
						calcResult.result = 0
						calcResult.remark = ""
					End If
					GetDedectionsCheckContent(curEle, listModuBlok, MemoryProperDataClass.CurType, countItem, calcResult)
					Return
				ElseIf wkAddStr = _fbgcgl Then
					' _fbgcgl takes the width from mycWidth. Any other wkAddStr is parsed as a
					' number, and CDbl raises InvalidCastException for non-numeric text.
					mycW = mycWidth
				Else
					mycW = CDbl(wkAddStr)
				End If
				calcResult.remark = CGwstr
				' The outline is built from the pole's two side lengths, the width and mycH, and
				' both deduction passes below measure against it.
				Dim sBaseSolid As CadLib.GraphicsBlock =
						ConstructGZZMYCAreaObj(m_doc, curEle, xVal, yVal, mycW, mycH)
				'面积轮廓转换为线轮廓 
				Dim ListPoleYXBaseSolid As Collection = TransAreaobjToLineObj(sBaseSolid)
				GZZWallInfo = Nothing
				dedMCDArea = 0
				dedGZZLJYArea = 0
				' This mirrors the _ZDJ loop for a single outline. The first pass fills
				' GZZWallInfo and returns the YZ deduction, and its wall overlaps then feed
				' tempMYCClassInfo for the later passes.
				Dim dedGZZMCDArea As Double = GetPoleModuleOverWallArea(curEle,
																		sBaseSolid,
																		ListPoleYXBaseSolid,
																		sInterElem.colInterYZZ,
																		sInterElem.colInterYZL,
																		sInterElem.colInterTWall,
																		Nothing, Nothing, False, True,
																		Nothing, bcf, conditionwallarea,
																		cgheight,
																		GZZWallInfo, dedGzzBYQArea, dedGzzBYTArea, dedMCDArea,
																		dedGZZLJYArea, listModuBlok, dedZBPBYQArea, sInterElem.colInterYZQ, dedGZZYZQArea, sInterElem.colInterYZB, dedStairLandingArea)
				tempMYCClassInfo = New List(Of OverObjClass)
				If GZZWallInfo IsNot Nothing AndAlso GZZWallInfo.Count > 0 Then
					tempMYCClassInfo.AddRange(GZZWallInfo)
				End If
				GetPoleModuleOverGirderAndBoardArea(curEle, ListPoleYXBaseSolid, 0, sInterElem.colInterBoard, colCrossYZ, sInterElem.listInterRFQGirder,
													colPole, mycW, sInterElem.colInterStairsLanding, True, True, bcf, conditionwallarea, cgheight, GZZWallInfo, Nothing, tempMYCClassInfo,
													dedGZZZMArea, dedGirderArea, dedJCLArea, dedFloorArea, dedSBJCArea, 0, dedTxjc, listModuBlok)
				' The Q-wall/MCD pass returns the roofbeam deduction and also updates dedMCDArea
				' and dedGZZLJYArea, which are filtered just below.
				Dim dedGZZQwallMCDArea As Double = GetPoleModuleOverWallArea(curEle, sBaseSolid,
																			 ListPoleYXBaseSolid, Nothing,
																			 Nothing,
																			 sInterElem.colinterQwall,
																			 Nothing, sInterElem.colInterMCD,
																			 True, True,
																			 tempMYCClassInfo, bcf,
																			 conditionwallarea, cgheight,
																			 Nothing,
																			 0, 0,
																			 dedMCDArea,
																			 dedGZZLJYArea, listModuBlok, 0, Nothing, 0, Nothing, 0)
				If Not vbCalcMcd Then dedMCDArea = 0
				If Not vbCalcLJ Then dedGZZLJYArea = 0

				' The band top is the smaller of the storey span above the pole base and cgheight.
				' For example, upheight 3300, zcDownHeight 0 and cgheight 3000 give 3000.
				Dim cgcgheight As Double = upheight - zcDownHeight

				If cgcgheight >= cgheight Then cgcgheight = cgheight
				calcResult.formula = _CalZA & CTDbl(xVal / 1000) & _Xzh & CTDbl(yVal / 1000) & _Dsc35 & CTDbl(mycW / 1000) & _ZFG & mycH & _GD2 & CTDbl((cgcgheight) / 1000) & _zjgd & CTDbl(conditionwallarea / 1000) & _zjBWQK2 & CTDbl(dedGzzBYQArea / 1000 / 1000) & _
					_zjBWTK & CTDbl(dedGzzBYTArea / 1000 / 1000) & _ZBPBYQK & CTDbl(dedZBPBYQArea / 1000 / 1000) & _ZBPtK & CTDbl(dedStairLandingArea / 1000 / 1000) & _Dsc34 & CTDbl(dedGZZYZQArea / 1000 / 1000) & _GZZYZK & CTDbl(dedGZZMCDArea / 1000 / 1000) & _RoofbeamK & CTDbl(dedGZZQwallMCDArea / 1000 / 1000) & _GZZGirderK & CTDbl(dedGirderArea / 1000 / 1000) & _JCLTK & CTDbl(dedJCLArea / 1000 / 1000) & _GZZSBJCK & CTDbl(dedSBJCArea / 1000 / 1000) & _GZZZMK & CTDbl(dedGZZZMArea / 1000 / 1000) & _GZZTxjcK & CTDbl(dedTxjc / 1000 / 1000) & _GZZBoardK & CTDbl(dedFloorArea / 1000 / 1000) & _GZZLJYK & CTDbl(dedGZZLJYArea / 1000 / 1000) & _DSC30 & CTDbl(dedMCDArea / 1000 / 1000)
				' Gross = (perimeter + mycW × mycH) × band height. For example, with xVal 400,
				' yVal 300, mycW 60, mycH 2, band 3000 − 0 and no deductions: (1400 + 120) × 3000
				' = 4,560,000 mm², which gives 4.56.
				calcResult.result = (((xVal + yVal) * 2 + mycW * mycH) * (cgcgheight - conditionwallarea) - dedGzzBYQArea - dedGzzBYTArea _
				- dedZBPBYQArea - dedStairLandingArea - dedGZZYZQArea - dedGZZMCDArea - dedGZZQwallMCDArea - dedGirderArea _
				 - dedSBJCArea - dedGZZZMArea - dedTxjc - dedFloorArea - dedGZZLJYArea + dedMCDArea - dedJCLArea) / 1000 / 1000
				' The ron multiplication and the zero clamp match the other two paths, so all
				' three report the same way.
				If CGSplitMethod.mode = _CtfulCal Then
					calcResult.formula = _Total & calcResult.formula & _multi & ron
					calcResult.result *= ron
				End If
				If calcResult.result <= 0 Then
					calcResult.formula = ""
					calcResult.result = 0
					calcResult.remark = ""
				End If
				GetDedectionsCheckContent(curEle, listModuBlok, MemoryProperDataClass.CurType, countItem, calcResult)
			End If
		End If
	End Sub
#End Region
End Class
