' Computes the quantity items for the element held in curEle and hands them to the class's result
' stages. A first pass reads section sizes and segment heights from the element's type parameters
' and converts them to whole millimetres. It then walks up the element from downHeight to upheight
' in alternating segments built from two section graphics. Along the way it sums area-times-height
' and length-times-height, both over the whole height and over the part above downHeight +
' CGCondition. Each applied item name is then calculated by its own helper from those sums, the
' segment list and the solid, usually once for the plain rules and once for the QD rules. Results
' go into resCol1 and resCol4 keyed by item name, and are passed to GetItemResult, GetQDResult and
' GetEnterpriseResult only when isQDDERule is True.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CADGeometryConversionLib
Imports CADGeometryGraphy
Imports CADLayerUtility
Imports CptLib
Imports CptLib.CptEnumerator
Imports CptLib.DataTable
Imports CptLib.Global
Imports DownstructureAdjoinLib
Imports ElevationLib.MemoryProperDataClass
Imports LockClass
Imports PileProper
Imports RevitGeometryConvertCADLib
Imports RevitLib
Imports RevitLib.RevitDBOClass

Partial Public Class PoleClass
  Inherits BaseGraphy
	''' <summary>
	''' Works in three stages: segment the element and accumulate sums inside a Try, build the
	''' shared characteristic text, then loop over applied item names. A failure in the first stage
	''' only sets isErr, which is forwarded to the helpers; it does not stop the method.
	''' </summary>
	Public Sub CalcGZZMYC() ' 构造周长面积
		Dim tempTwall As New Collection
		Dim tempQwall As New Collection
		' Filled by GetGZZMYCTempleteGirderBoardArea in one branch below and read right after that
		' call.
		Dim tAreaTotal As Double = 0
		Dim tAreaBanTotal As Double = 0
		Dim girderHeight As Integer = 0
		' Merges every solid of curEle at fine detail into one solid. The result may be Nothing,
		' in which case tSolidVol keeps 0 and the later helpers receive Nothing as tSolid.
		Dim tSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
		Dim tSolidVol As Double
		If tSolid IsNot Nothing Then
			tSolidVol = tSolid.Volume
		End If
		' Set to True only by the Catch below. It is passed to the area and volume helpers along
		' with sums that may then be partial.
		Dim isErr = False
		Dim outsideHeight As Double = 0
		Dim insideHeight As Double = 0
		Dim surfaceAreaHeight As Double = 0
		Dim tArea1 As GraphicsBlock = Nothing
		' Sums from the segment walk: totalArea and totalLen cover the whole height, while tAreaLw
		' and tLenLw cover only the part above downHeight + CGCondition.
		Dim totalArea As Double = 0
		Dim totalLen As Double = 0
		Dim tAreaLw As Double = 0
		Dim tLenLw As Double = 0
		' Segments listed from bottom to top. Each holds a height range and the section graphic
		' used there, and the whole list goes to the volume and area helpers.
		Dim colGZZMYC As New Collection
		Try
			' Each parameter is looked up first on the element's type, then under a second name on
			' the type or on the instance. If both lookups return Nothing, the AsDouble call below
			' throws and control jumps to the Catch.
			Dim pTypeSymbol As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "矩形柱外接周长")
			If pTypeSymbol Is Nothing Then
				pTypeSymbol = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "结构材质 - 框架柱")
			End If
			Dim pTypeSymbolWidth As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "结构材质 - 框架柱宽度")
			If pTypeSymbolWidth Is Nothing Then
				pTypeSymbolWidth = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "结构材质 - 框架柱截面宽度")
			End If
			' This fallback and the two below read from curEle itself rather than from its type
			' element.
			Dim pTypeSymbolArea As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "外接周长底面积")
			If pTypeSymbolArea Is Nothing Then
				pTypeSymbolArea = RevitVersionClass.GetElemParameter(curEle, "构造柱顶面积")
			End If
			Dim pTypeSymbolBottomArea As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "构造柱侧面积减去底面积")
			If pTypeSymbolBottomArea Is Nothing Then
				pTypeSymbolBottomArea = RevitVersionClass.GetElemParameter(curEle, "构造柱侧面积减去底面积")
			End If
			Dim pTypeSymbolMaxHeight As Parameter = RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "外接周长面积体积表计算最大高度")
			If pTypeSymbolMaxHeight Is Nothing Then
				pTypeSymbolMaxHeight = RevitVersionClass.GetElemParameter(curEle, "外接周长面积体积表计算最大高度")
			End If
			' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres, and CInt
			' rounds to a whole number; for example, 0.7874 ft becomes 240. Later formulas divide
			' by 1000 to show metres.
			insideHeight = CInt(pTypeSymbol.AsDouble * 304.8)
			outsideHeight = CInt(pTypeSymbolWidth.AsDouble * 304.8)
			surfaceAreaHeight = CInt(pTypeSymbolArea.AsDouble * 304.8)
			' Although declared Double, these two hold whole millimetres. They serve below as the
			' heights of the two alternating segment kinds: tBottomArea for segments drawn with
			' tLw1, and tMaxHeight for segments drawn with tArea1.
			Dim tBottomArea As Double = CInt(pTypeSymbolBottomArea.AsDouble * 304.8)
			Dim tMaxHeight As Double = CInt(pTypeSymbolMaxHeight.AsDouble * 304.8)
			' tLw1 is built from all three sizes with a final argument of 0, while tArea1 uses the
			' two side sizes only. The walk below alternates between these two graphics.
			Dim tLw1 As GraphicsBlock = ConstructGZZMYCAreaObj(m_doc, curEle, insideHeight, outsideHeight, surfaceAreaHeight, 0)
			tArea1 = ConstructPoleAreaObj(curEle, insideHeight, outsideHeight)
			' The walk starts at downHeight and climbs toward upheight. With downHeight 0,
			' upheight 3000, tBottomArea 300 and tMaxHeight 600, it yields tLw1 segments 0-300,
			' 900-1200, 1800-2100 and 2700-3000, and tArea1 segments 300-900, 1200-1800 and
			' 2100-2700. The last tLw1 segment ends the loop because 2700 + 300 is not above 3000.
			Dim localDHeight1 As Double = downHeight
			Dim areaGraphy2 As LevelAreaGraphy
			' If upheight is not above downHeight the body never runs, leaving colGZZMYC empty and
			' every sum at 0.
			Do While upheight > localDHeight1
				' A full tLw1 segment is used only when strictly more than tBottomArea remains.
				' Otherwise the remaining height, however short, becomes the final segment and the
				' loop exits.
				If upheight > localDHeight1 + tBottomArea Then
					Dim areaGraphy As LevelAreaGraphy = New LevelAreaGraphy
					areaGraphy.areaGraphy = tLw1
					areaGraphy.downheight = localDHeight1
					areaGraphy.upheight = localDHeight1 + tBottomArea
					areaGraphy.elem = Nothing
					colGZZMYC.Add(areaGraphy)
					' Only the part of a segment above downHeight + CGCondition counts toward
					' tAreaLw and tLenLw. A segment wholly above adds its full height, a
					' straddling segment adds its top minus that level, and a segment wholly below
					' adds nothing. With CGCondition 100, the 0-300 segment adds 200 times the
					' section values.
					If areaGraphy.upheight > downHeight + CGCondition Then
						If areaGraphy.downheight > downHeight + CGCondition Then ' 如果低标高高于垫层底标高
							tAreaLw += tLw1.CalcArea() * tBottomArea
							tLenLw += tLw1.CalcLen() * tBottomArea
						Else
							tAreaLw += tLw1.CalcArea() * (areaGraphy.upheight - (downHeight + CGCondition))
							tLenLw += tLw1.CalcLen() * (areaGraphy.upheight - (downHeight + CGCondition))
						End If

					End If
					' totalArea and totalLen take each segment's full height, whatever CGCondition
					' is.
					totalArea += tLw1.CalcArea() * tBottomArea
					totalLen += tLw1.CalcLen() * tBottomArea
					localDHeight1 += tBottomArea
				Else
					' The final short segment reuses areaGraphy2, declared outside the loop. It is
					' added after the sums rather than before, but it is still the last entry in
					' colGZZMYC.
					areaGraphy2 = New LevelAreaGraphy
					areaGraphy2.areaGraphy = tLw1
					areaGraphy2.downheight = localDHeight1
					areaGraphy2.upheight = upheight
					areaGraphy2.elem = Nothing
					If areaGraphy2.upheight > downHeight + CGCondition Then
						If areaGraphy2.downheight > downHeight + CGCondition Then ' 如果低标高高于垫层底标高
							tAreaLw += tLw1.CalcArea() * (upheight - localDHeight1)
							tLenLw += tLw1.CalcLen() * (upheight - localDHeight1)
						Else
							tAreaLw += tLw1.CalcArea() * (areaGraphy2.upheight - (downHeight + CGCondition))
							tLenLw += tLw1.CalcLen() * (areaGraphy2.upheight - (downHeight + CGCondition))
						End If

					End If
					totalArea += tLw1.CalcArea() * (upheight - localDHeight1)
					totalLen += tLw1.CalcLen() * (upheight - localDHeight1)
					colGZZMYC.Add(areaGraphy2)
					Exit Do
				End If
				' Reached only after a full tLw1 segment has raised localDHeight1 to a level that
				' upheight was already above, so this test holds whenever control gets here.
				If upheight > localDHeight1 Then
					' A full tArea1 segment also needs tBottomArea + tMaxHeight > 0. This means
					' every pass that does not exit raises localDHeight1 by that positive sum, so
					' the loop cannot stall. When the test fails, the remaining height becomes a
					' final tArea1 segment.
					If upheight > localDHeight1 + tMaxHeight AndAlso tBottomArea + tMaxHeight > 0 Then
						Dim areaGraphy3 As LevelAreaGraphy = New LevelAreaGraphy
						areaGraphy3.areaGraphy = tArea1
						areaGraphy3.downheight = localDHeight1
						areaGraphy3.upheight = localDHeight1 + tMaxHeight
						areaGraphy3.elem = Nothing
						colGZZMYC.Add(areaGraphy3)
						If areaGraphy3.upheight > downHeight + CGCondition Then
							If areaGraphy3.downheight > downHeight + CGCondition Then ' 如果低标高高于垫层底标高
								tAreaLw += tArea1.CalcArea() * tMaxHeight
								tLenLw += tArea1.CalcLen() * tMaxHeight
							Else
								tAreaLw += tArea1.CalcArea() * (areaGraphy3.upheight - (downHeight + CGCondition))
								tLenLw += tArea1.CalcLen() * (areaGraphy3.upheight - (downHeight + CGCondition))
							End If
						End If
						totalArea += tArea1.CalcArea() * tMaxHeight
						totalLen += tArea1.CalcLen() * tMaxHeight
						localDHeight1 += tMaxHeight
					Else
						' Final tArea1 segment runs from the current level up to upheight; its
						' sums use the same clipping rule as above.
						areaGraphy2 = New LevelAreaGraphy
						areaGraphy2.areaGraphy = tArea1
						areaGraphy2.downheight = localDHeight1
						areaGraphy2.upheight = upheight
						areaGraphy2.elem = Nothing
						If areaGraphy2.upheight > downHeight + CGCondition Then
							If areaGraphy2.downheight > downHeight + CGCondition Then ' 如果低标高高于垫层底标高
								tAreaLw += tArea1.CalcArea() * (upheight - localDHeight1)
								tLenLw += tArea1.CalcLen() * (upheight - localDHeight1)
							Else
								tAreaLw += tArea1.CalcArea() * (areaGraphy2.upheight - (downHeight + CGCondition))
								tLenLw += tArea1.CalcLen() * (areaGraphy2.upheight - (downHeight + CGCondition))
							End If
						End If
						totalArea += tArea1.CalcArea() * (upheight - localDHeight1)
						totalLen += tArea1.CalcLen() * (upheight - localDHeight1)
						colGZZMYC.Add(areaGraphy2)
						Exit Do
					End If
				End If
			Loop
		Catch ex As Exception
			' A failure above, such as a missing parameter, keeps the values assigned so far and
			' records it only in isErr. Heights may stay 0, tArea1 may stay Nothing and colGZZMYC
			' may be partial, and the method carries on with them.
			isErr = True
		End Try
		Dim tjmlTotal As Double = 0

		' Height from GetMaxGirderOrBoardHeight for curEle, computed against colGirder and
		' colFloor and rounded by CInt. Later cases subtract it from the column height before
		' calling GetJLCGZJCCondition.
		girderHeight = CInt(GetMaxGirderOrBoardHeight(curEle, colGirder, colFloor))

		' Method settings for four measures, read here for the plain rules and below for the QD
		' rules. Later cases compare their mode fields to decide whether one calculation can serve
		' both result collections.
		Dim zdlMethod = GetMethodValue("周长（m）")
		Dim zmlMethod = GetMethodValue("面积（㎡）")
		Dim tdyclMethod = GetMethodValue("垫层长（m）")
		Dim tdymlMethod = GetMethodValue("垫层面积（㎡）")

		' QD counterparts of the four settings above, read under the same names.
		Dim zdlMethodQd = GetMethodQDValue("周长（m）")
		Dim zmlMethodQd = GetMethodQDValue("面积（㎡）")
		Dim tdyclMethodQd = GetMethodQDValue("垫层长（m）")
		Dim tdymlMethodQd = GetMethodQDValue("垫层面积（㎡）")

		' Start values of -1 and empty text, which stay as they are unless GetTQD assigns them for
		' the named concrete parameter.
		Dim concreteLevel As Integer = -1
		Dim concreteletterD As Integer = -1
		Dim concreteStrength = String.Empty
		Dim vconcreteStrength As String = ""
		GetTQD(curEle, "混凝土强度等级", concreteLevel, concreteletterD, concreteStrength, vconcreteStrength)
		' The flag from IsMs goes with the concrete values into AddTQDCharacteristic here and
		' AddTQDRemark in one case below.
		Dim isModel = IsMs(concreteStrength)

		' Item names for the current type. Only those also found in appliedCountItem are processed
		' in the loop below.
		Dim columnC = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
		Dim resCol1 As New Collection
		Dim resCol4 As New Collection
		Dim curType As String = ElevationLib.MemoryProperDataClass.CurType
		Dim appliedCountItem As Collection = GetAppliedCountItem()
		Dim characteristic As String = ""

		' characteristic is built up by the Add calls that follow, then assigned to both results
		' of every item before its case runs.
		AddCharacteristic(curEle, characteristic)
		AddTQDCharacteristic(concreteLevel, concreteletterD, isModel, vconcreteStrength, characteristic)

		Dim sectionSize = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "结构材质", m_doc)
		AddCharacteristic("结构材质", sectionSize, characteristic)
		AddCharacteristic("功能", "构造柱", characteristic)
		' Section perimeter in metres from the two side sizes in millimetres: 2 * (240 + 370) /
		' 1000 = 1.22.
		Dim dMajor As Double = (insideHeight + outsideHeight) * 2 / 1000

		AddCharacteristic("截面周长", CTDbl(dMajor), characteristic)
		' zcHeight is divided by 1000 like the other millimetre values.
		AddCharacteristic("底面高", CTDbl(zcHeight / 1000), characteristic)

		AddAnnotation(curEle, characteristic)

		' Each applied item adds at most one entry to resCol1 and one to resCol4 under its own
		' name. A name appearing twice would make Collection.Add raise an ArgumentException
		' outside any Try.
		For Each columnCount1 As String In columnC
			If appliedCountItem.Contains(columnCount1) Then
				Dim temStr As String = String.Empty
				If curType.Length > 0 AndAlso floorParam.modelRuleItem.Contains(curType) Then
					Dim tarCollection As Collection
					tarCollection = CType(floorParam.modelRuleItem(curType), Collection)
					' Takes the first model rule whose countItem equals this item name; Exit For
					' stops at that match.
					For Each mrc As ModelCalcRule In tarCollection
						If mrc.countItem = columnCount1 Then
							temStr = mrc.model
							Exit For
						End If
					Next
				End If
				Dim curResult = New Collection
				' VB creates a separate new CalcResult for each name in this declaration.
				' curItemValue feeds resCol1 and curQDValue feeds resCol4 when the two
				' calculations differ.
				Dim curItemValue, curQDValue As New CalcResult

				curItemValue.characteristic = characteristic
				' Both results start with the same characteristic text and a remark from GetRemark
				' for this item. Individual cases may overwrite the remark.
				curItemValue.remark = GetRemark(curEle, curValue.cptClass, columnCount1)

				curQDValue.characteristic = characteristic
				curQDValue.remark = GetRemark(curEle, curValue.cptClass, columnCount1)

				Select Case columnCount1
					' Length item: height in millimetres shown as metres, so 2900 gives 2.9. The
					' same object is stored in both collections.
					Case "长度"
						curItemValue.formula = "长度(m)=" & CTDbl(height / 1000)
						curItemValue.result = height / 1000
						resCol1.Add(curItemValue, columnCount1)
						resCol4.Add(curItemValue, columnCount1)

					Case "长宽高"
						curItemValue.formula = "长(m)=" & CTDbl(insideHeight / 1000) & "*宽(m)=" & CTDbl(outsideHeight / 1000)
						' Cross-section area in square metres: 240 * 370 / 1000 / 1000 = 0.0888.
						curItemValue.result = insideHeight * outsideHeight / 1000 / 1000
						resCol1.Add(curItemValue, columnCount1)
						resCol4.Add(curItemValue, columnCount1)

					Case "周长" '构造柱周长
						' AddTQDRemark receives both results first, then the remark field on both
						' is set to volRemark.
						AddTQDRemark(concreteLevel, concreteletterD, isModel, vconcreteStrength, curItemValue, curQDValue)
						curItemValue.remark = volRemark
						curQDValue.remark = volRemark
						' With isQDDERule False this case adds nothing to either collection.
						If isQDDERule Then
							Dim userRuleArrayList As ArrayList = Nothing
							Dim userQDRuleArrayList As ArrayList = Nothing
							' One calculation serves both collections only when GetUserDefineRule
							' returns True and the two base heights match. Otherwise the plain
							' result uses zcHeight with userRuleArrayList, and the QD result uses
							' zcHeightQD with userQDRuleArrayList.
							If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) AndAlso zcHeight = zcHeightQD Then
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeight,
									 userRuleArrayList,
									 isErr,
									 curItemValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curItemValue, columnCount1)
							Else
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeight,
									 userRuleArrayList,
									 isErr,
									 curItemValue,
									 columnCount1)
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeightQD,
									 userQDRuleArrayList,
									 isErr,
									 curQDValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curQDValue, columnCount1)
							End If
						End If
					' Same single-or-double pattern as the previous case, sent to the same volume
					' helper under this item name.
					Case "体积" '构造柱体积
						If isQDDERule Then
							Dim userRuleArrayList As ArrayList = Nothing
							Dim userQDRuleArrayList As ArrayList = Nothing
							If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) AndAlso zcHeight = zcHeightQD Then
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeight,
									 userRuleArrayList,
									 isErr,
									 curItemValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curItemValue, columnCount1)
							Else
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeight,
									 userRuleArrayList,
									 isErr,
									 curItemValue,
									 columnCount1)
								CalcGZZMYCVol(curEle,
									 tSolid,
									 tArea1,
									 colGZZMYC,
									 totalArea,
									 zcHeightQD,
									 userQDRuleArrayList,
									 isErr,
									 curQDValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curQDValue, columnCount1)
							End If
						End If

					Case "模板" '构造柱模板
						' Only the plain result gets templeteRemark here. curQDValue keeps the
						' remark from GetRemark until a cached entry replaces it.
						curItemValue.remark = templeteRemark
						Dim resCol1c As New Collection
						Dim resCol4c As New Collection
						If isQDDERule Then
							Dim userRuleArrayList As ArrayList = Nothing
							Dim userQDRuleArrayList As ArrayList = Nothing
							If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) AndAlso zcHeight = zcHeightQD Then
								Dim resColumn1 As Collection = Nothing
								Dim resColumn3 As Collection = Nothing
								' GetItemAddValue must leave both collections set, because Count
								' is read on them directly. Each is read as pairs: the odd
								' position holds the text passed to the helper as girderStr and
								' used as the cache key, and the even position holds the key under
								' which the result is stored.
								GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
								' Cache of results by girderStr. In this branch both loops share
								' it because the plain and QD settings match, so a girderStr
								' already computed for resColumn1 is reused for resColumn3 instead
								' of recalculated.
								Dim vResColumn1 As New Collection
								If resColumn1.Count > 0 Then
									Dim count2 As Integer = resColumn1.Count
									' Pairs are 1-based: with four entries, i takes 1 and 3 and
									' reads positions 2 and 4 as storage keys. An odd count would
									' make the read at i + 1 go out of range.
									For i As Integer = 1 To count2 Step 2
										' 已经存在，不在计算，直接赋值
										If vResColumn1.Contains(CStr(resColumn1(i))) Then
											' A cache hit stores the result of Copy and also
											' leaves curQDValue set to a Copy of the cached entry,
											' so later iterations start from that value.
											curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
											resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
										Else
											Dim girderStr As String = CStr(resColumn1(i))

											CalcGZZMYCArea(curEle,
												 tSolid,
												 insideHeight,
												 outsideHeight,
												 surfaceAreaHeight,
												 totalLen,
												 colGZZMYC,
												 zcHeight,
												 userRuleArrayList,
												 girderStr,
												 isErr,
												 curQDValue,
												 columnCount1)
											resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											' The result is cached under girderStr only when it is
											' first computed.
											vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))
										End If
									Next
								End If
								' This loop computes with userQDRuleArrayList into resCol1c, which
								' ends up in resCol4. The loop above computes with
								' userRuleArrayList into resCol4c, which ends up in resCol1.
								If resColumn3.Count > 0 Then
									Dim count4 As Integer = resColumn3.Count
									For j As Integer = 1 To count4 Step 2
										' 已经存在，不在计算，直接赋值
										If vResColumn1.Contains(CStr(resColumn3(j))) Then
											curItemValue = CType(vResColumn1.Item(resColumn3(j)), CptLib.CalcResult).Copy
											resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
										Else
											Dim girderStr As String = CStr(resColumn3(j))

											CalcGZZMYCArea(curEle,
												 tSolid,
												 insideHeight,
												 outsideHeight,
												 surfaceAreaHeight,
												 totalLen,
												 colGZZMYC,
												 zcHeight,
												 userQDRuleArrayList,
												 girderStr,
												 isErr,
												 curItemValue,
												 columnCount1)
											resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											vResColumn1.Add(curItemValue.Copy, CStr(resColumn3(j)))
										End If
									Next
								End If

								' Each collection receives a nested collection of per-key results
								' rather than a single CalcResult.
								resCol4.Add(resCol1c, columnCount1)
								resCol1.Add(resCol4c, columnCount1)
							Else
								Dim resColumn1 As Collection = Nothing
								Dim resColumn3 As Collection = Nothing
								GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
								' Here the QD height may differ, so the second loop keeps its own
								' cache, vResColumn11, and computes with zcHeightQD.
								Dim vResColumn1 As New Collection
								If resColumn1.Count > 0 Then
									Dim count2 As Integer = resColumn1.Count
									For i As Integer = 1 To count2 Step 2
										' 已经存在，不在计算，直接赋值
										If vResColumn1.Contains(CStr(resColumn1(i))) Then
											curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
											resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
										Else
											Dim girderStr As String = CStr(resColumn1(i))

											CalcGZZMYCArea(curEle,
												 tSolid,
												 insideHeight,
												 outsideHeight,
												 surfaceAreaHeight,
												 totalLen,
												 colGZZMYC,
												 zcHeight,
												 userRuleArrayList,
												 girderStr,
												 isErr,
												 curQDValue,
												 columnCount1)
											resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))
										End If
									Next
								End If
								Dim vResColumn11 As New Collection
								If resColumn3.Count > 0 Then
									Dim count4 As Integer = resColumn3.Count
									For j As Integer = 1 To count4 Step 2
										' 已经存在，不在计算，直接赋值
										If vResColumn11.Contains(CStr(resColumn3(j))) Then
											curItemValue = CType(vResColumn11.Item(resColumn3(j)), CptLib.CalcResult).Copy
											resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
										Else
											Dim girderStr As String = CStr(resColumn3(j))

											CalcGZZMYCArea(curEle,
												 tSolid,
												 insideHeight,
												 outsideHeight,
												 surfaceAreaHeight,
												 totalLen,
												 colGZZMYC,
												 zcHeightQD,
												 userQDRuleArrayList,
												 girderStr,
												 isErr,
												 curItemValue,
												 columnCount1)
											resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											vResColumn11.Add(curItemValue.Copy, CStr(resColumn3(j)))
										End If
									Next
								End If
								resCol4.Add(resCol1c, columnCount1)
								resCol1.Add(resCol4c, columnCount1)
							End If
						End If
					Case "截水圈"  '构造柱截水圈
						' Same single-or-double pattern as the earlier cases when isQDDERule is
						' True, using CalcGZZMYCJSJ, which takes only the solid, a height and a
						' rule list.
						If isQDDERule Then
							Dim userRuleArrayList As ArrayList = Nothing
							Dim userQDRuleArrayList As ArrayList = Nothing
							If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) AndAlso zcHeight = zcHeightQD Then
								CalcGZZMYCJSJ(curEle,
									 tSolid,
									 zcHeight,
									 userRuleArrayList,
									 curItemValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curItemValue, columnCount1)
							Else
								CalcGZZMYCJSJ(curEle,
									 tSolid,
									 zcHeight,
									 userRuleArrayList,
									 curItemValue,
									 columnCount1)
								CalcGZZMYCJSJ(curEle,
									 tSolid,
									 zcHeightQD,
									 userQDRuleArrayList,
									 curQDValue,
									 columnCount1)
								resCol1.Add(curItemValue, columnCount1)
								resCol4.Add(curQDValue, columnCount1)
							End If
						Else
							' Without the QD rules, one rule list chooses which neighbour
							' collections take part. Its entries select colQwall, colTwall,
							' colGirder and colFloor independently, and the first two are merged
							' by AddTwoCollection into girderBoardCol.
							Dim userRuleArrayList As ArrayList = GetUserDefineRule(curType, columnCount1)
							Dim girderColPale As Collection = Nothing
							Dim boardColPale As Collection = Nothing
							Dim girderBoardCol As Collection = Nothing
							Dim girderColc As Collection = Nothing
							Dim boardColc As Collection = Nothing

							If Not userRuleArrayList Is Nothing AndAlso userRuleArrayList.Count > 0 Then
								If userRuleArrayList.Contains("墙") Then boardColPale = colQwall
								If userRuleArrayList.Contains("基础") Then girderColPale = colTwall
								If userRuleArrayList.Contains("梁") Then girderColc = colGirder
								If userRuleArrayList.Contains("板") Then boardColc = colFloor
							End If
							AddTwoCollection(boardColPale, girderColPale, girderBoardCol)
							' Fills tjmlTotal, tAreaTotal and tAreaBanTotal, which start at 0 at
							' the top of the method, and collects details in curResult for the
							' deduction check below.
							GetGZZMYCTempleteGirderBoardArea(tSolid, girderColc, boardColc, girderBoardCol, Nothing, tjmlTotal, tAreaTotal, tAreaBanTotal, 0, curResult, columnCount1)

							curItemValue.formula = "模板面积（㎡）" & "= " & CTDbl(tjmlTotal / 1000 / 1000) & "-" & CTDbl(tAreaTotal / 1000 / 1000) & "-" & CTDbl(tAreaBanTotal / 1000 / 1000)
							' The net value is the first total minus the other two, each divided
							' by 1000 * 1000. For example, 2,400,000 - 300,000 - 100,000 gives
							' 2.0.
							curItemValue.result = tjmlTotal / 1000 / 1000 - tAreaTotal / 1000 / 1000 - tAreaBanTotal / 1000 / 1000
							GetDedectionsCheckContent(curEle, curResult, ElevationLib.MemoryProperDataClass.CurType, columnCount1, curItemValue)
							resCol1.Add(curItemValue, columnCount1)
							resCol4.Add(curItemValue, columnCount1)
						End If
					Case "吊模" '构造柱吊模
						Dim resCol1c As New Collection
						Dim resCol4c As New Collection
						' This item is calculated only when the current rule name contains the
						' given character or CGCondition is non-zero. Otherwise empty nested
						' collections are stored under its name.
						If PubModule.curCalcRuleName.Contains("吊") OrElse CGCondition <> 0 Then
							' Column height runs from zcDownHeight to upheight. It is replaced by
							' the span from GetPoleAbsoluteUDHeight when IsHaveCTDownPiller
							' returns True, and the Integer declaration rounds the difference.
							Dim columnHeight As Integer = upheight - zcDownHeight
							If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
								Dim downPirllerHeight As Integer = 0
								Dim downPirllerElevation As Integer = 0
								GetPoleAbsoluteUDHeight(m_doc, curEle, downPirllerHeight, downPirllerElevation)
								columnHeight = downPirllerHeight - downPirllerElevation
							End If
							' Passes that height less girderHeight. Note that tLenLw and tAreaLw
							' were accumulated earlier with the CGCondition value in effect before
							' this call.
							GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, columnHeight - girderHeight, CGCondition, ZJCCondition)
							' When isQDDERule is False nothing is stored for this item, unlike the
							' outer Else below.
							If isQDDERule Then

								Dim userRuleArrayList As ArrayList = Nothing
								Dim userQDRuleArrayList As ArrayList = Nothing

								' Sharing one cache across both loops additionally needs equal
								' modes for three of the method settings read earlier.
								If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) _
								 AndAlso zcHeight = zcHeightQD _
								 AndAlso tdyclMethod.mode = tdyclMethodQd.mode _
								 AndAlso tdymlMethod.mode = tdymlMethodQd.mode _
								 AndAlso zdlMethod.mode = zdlMethodQd.mode Then ' 是否与清单标高一样，情况才一样

									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									' Storage keys come from the lookup under the same fixed name
									' used by the previous case.
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2

											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))

												CalcGZZMYCCGArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 zcUpHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))
											End If

										Next
									End If
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2

											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn1.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))

												' The second loop uses the QD height, top height,
												' rule list and method settings.
												CalcGZZMYCCGArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 zcUpHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn1.Add(curItemValue.Copy, CStr(resColumn3(j)))
											End If
										Next
									End If
									' As in the previous case, resCol4c is stored in resCol1 and
									' resCol1c in resCol4.
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								Else
									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))
												CalcGZZMYCCGArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 zcUpHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))

											End If

										Next
									End If
									Dim vResColumn2 As New Collection
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn2.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn2.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))

												CalcGZZMYCCGArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 zcUpHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn2.Add(curItemValue.Copy, CStr(resColumn3(j)))

											End If
										Next
									End If
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								End If
							End If
						Else
							' Condition not met: both collections still get an empty nested
							' collection under this name.
							resCol1.Add(resCol4c, columnCount1)
							resCol4.Add(resCol1c, columnCount1)
						End If
					Case "凿桩头"
						Dim resCol1c As New Collection
						Dim resCol4c As New Collection
						If PubModule.curCalcRuleName.Contains("吊") OrElse CGCondition <> 0 Then
							Dim columnHeight As Integer = upheight - zcDownHeight
							If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
								Dim downPirllerHeight As Integer = 0
								Dim downPirllerElevation As Integer = 0
								GetPoleAbsoluteUDHeight(m_doc, curEle, downPirllerHeight, downPirllerElevation)
								columnHeight = downPirllerHeight - downPirllerElevation
							End If
							GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, columnHeight - girderHeight, CGCondition, ZJCCondition)
							If isQDDERule Then
								Dim userRuleArrayList As ArrayList = Nothing
								Dim userQDRuleArrayList As ArrayList = Nothing

								If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) _
								 AndAlso zcHeight = zcHeightQD _
								 AndAlso tdyclMethod.mode = tdyclMethodQd.mode _
								 AndAlso tdymlMethod.mode = tdymlMethodQd.mode _
								 AndAlso zdlMethod.mode = zdlMethodQd.mode Then ' 是否与清单标高一样，情况才一样

									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim wzhResColumn1 As Collection = Nothing
									Dim wzhResColumn3 As Collection = Nothing
									' A second lookup supplies values read in step with resColumn1
									' and resColumn3 by the same index, so it needs at least as
									' many entries. Each value is multiplied by 1000, so 0.5
									' becomes 500.
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "底面高", wzhResColumn1, wzhResColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))
												Dim zhb As Double = CDbl(wzhResColumn1(i) * 1000)
												' Same flow as the previous case, but through
												' CalcGZZMYCCGYSArea with the extra zhb value and no
												' top height.
												CalcGZZMYCCGYSArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 zhb,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))
											End If
										Next
									End If
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn1.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))
												Dim zhb As Double = CDbl(wzhResColumn3(j) * 1000)
												CalcGZZMYCCGYSArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 zhb,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn1.Add(curItemValue.Copy, CStr(resColumn3(j)))
											End If
										Next
									End If
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								Else
									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim wzhResColumn1 As Collection = Nothing
									Dim wzhResColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "底面高", wzhResColumn1, wzhResColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))
												Dim zhb As Double = CDbl(wzhResColumn1(i) * 1000)
												CalcGZZMYCCGYSArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 zhb,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))

											End If

										Next
									End If
									Dim vResColumn2 As New Collection
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn2.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn2.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))
												Dim zhb As Double = CDbl(wzhResColumn3(j) * 1000)
												CalcGZZMYCCGYSArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 zhb,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn2.Add(curItemValue.Copy, CStr(resColumn3(j)))

											End If
										Next
									End If
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								End If
							Else
								' With isQDDERule False this item still stores empty nested
								' collections, unlike the previous case.
								resCol1.Add(resCol4c, columnCount1)
								resCol4.Add(resCol1c, columnCount1)
							End If
						Else
							resCol1.Add(resCol4c, columnCount1)
							resCol4.Add(resCol1c, columnCount1)
						End If
					Case "竖向钢筋" '构造柱竖向钢筋
						Dim resCol1c As New Collection
						Dim resCol4c As New Collection
						' Same gating, height derivation and pairwise loops as the previous case,
						' with CalcGZZMYCCGYXArea as the helper.
						If PubModule.curCalcRuleName.Contains("吊") OrElse CGCondition <> 0 Then
							Dim columnHeight As Integer = upheight - zcDownHeight
							If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
								Dim downPirllerHeight As Integer = 0
								Dim downPirllerElevation As Integer = 0
								GetPoleAbsoluteUDHeight(m_doc, curEle, downPirllerHeight, downPirllerElevation)
								columnHeight = downPirllerHeight - downPirllerElevation
							End If
							GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, columnHeight - girderHeight, CGCondition, ZJCCondition)
							If isQDDERule Then
								Dim userRuleArrayList As ArrayList = Nothing
								Dim userQDRuleArrayList As ArrayList = Nothing

								If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) _
								 AndAlso zcHeight = zcHeightQD _
								 AndAlso tdyclMethod.mode = tdyclMethodQd.mode _
								 AndAlso tdymlMethod.mode = tdymlMethodQd.mode _
								 AndAlso zdlMethod.mode = zdlMethodQd.mode Then ' 是否与清单标高一样，情况才一样

									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim wzhResColumn1 As Collection = Nothing
									Dim wzhResColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "底面高", wzhResColumn1, wzhResColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))
												Dim zhb As Double = CDbl(wzhResColumn1(i) * 1000)
												CalcGZZMYCCGYXArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 zhb,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))
											End If
										Next
									End If
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn1.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))
												Dim zhb As Double = CDbl(wzhResColumn3(j) * 1000)
												CalcGZZMYCCGYXArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 zhb,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn1.Add(curItemValue.Copy, CStr(resColumn3(j)))
											End If
										Next
									End If
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								Else
									Dim resColumn1 As Collection = Nothing
									Dim resColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "模板", resColumn1, resColumn3)
									Dim wzhResColumn1 As Collection = Nothing
									Dim wzhResColumn3 As Collection = Nothing
									GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, columnCount1, "底面高", wzhResColumn1, wzhResColumn3)
									Dim vResColumn1 As New Collection
									If resColumn1.Count > 0 Then
										Dim count2 As Integer = resColumn1.Count
										For i As Integer = 1 To count2 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn1.Contains(CStr(resColumn1(i))) Then
												curQDValue = CType(vResColumn1.Item(resColumn1(i)), CptLib.CalcResult).Copy
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
											Else
												Dim girderStr As String = CStr(resColumn1(i))
												Dim zhb As Double = CDbl(wzhResColumn1(i) * 1000)
												CalcGZZMYCCGYXArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeight,
													 userRuleArrayList,
													 tdyclMethod,
													 tdymlMethod,
													 zdlMethod,
													 girderStr,
													 zhb,
													 isErr,
													 curQDValue,
													 columnCount1)
												resCol4c.Add(curQDValue.Copy, resColumn1(i + 1))
												vResColumn1.Add(curQDValue.Copy, CStr(resColumn1(i)))

											End If

										Next
									End If
									Dim vResColumn2 As New Collection
									If resColumn3.Count > 0 Then
										Dim count4 As Integer = resColumn3.Count
										For j As Integer = 1 To count4 Step 2
											' 已经存在，不在计算，直接赋值
											If vResColumn2.Contains(CStr(resColumn3(j))) Then
												curItemValue = CType(vResColumn2.Item(resColumn3(j)), CptLib.CalcResult).Copy
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
											Else
												Dim girderStr As String = CStr(resColumn3(j))
												Dim zhb As Double = CDbl(wzhResColumn3(j) * 1000)
												CalcGZZMYCCGYXArea(curEle,
													 tSolid,
													 insideHeight,
													 outsideHeight,
													 surfaceAreaHeight,
													 totalLen,
													 tLenLw,
													 colGZZMYC,
													 zcHeightQD,
													 userQDRuleArrayList,
													 tdyclMethodQd,
													 tdymlMethodQd,
													 zdlMethodQd,
													 girderStr,
													 zhb,
													 isErr,
													 curItemValue,
													 columnCount1)
												resCol1c.Add(curItemValue.Copy, resColumn3(j + 1))
												vResColumn2.Add(curItemValue.Copy, CStr(resColumn3(j)))
											End If
										Next
									End If
									resCol1.Add(resCol4c, columnCount1)
									resCol4.Add(resCol1c, columnCount1)
								End If
							Else
								resCol1.Add(resCol4c, columnCount1)
								resCol4.Add(resCol1c, columnCount1)
							End If
						Else
							resCol1.Add(resCol4c, columnCount1)
							resCol4.Add(resCol1c, columnCount1)
						End If
					Case "渗透面" ' 构造柱渗透面
						' Area of the graphic from GetUpGraphy, or 0 if it returns Nothing. It
						' becomes the result only when PubModule.IsUserDefineRule is True;
						' otherwise the result keeps its earlier value.
						Dim userDefineSolid As GraphicsBlock = GetUpGraphy(m_doc, m_app, curEle)
						Dim area = 0.0
						If Not userDefineSolid Is Nothing Then
							area = userDefineSolid.CalcArea
						End If
						If PubModule.IsUserDefineRule Then
							curItemValue.formula = "渗透面积(㎡)=" & CTDbl(area / 1000 / 1000)
							curItemValue.result = area / 1000 / 1000
						End If
						GetDedectionsCheckContent(curEle, curResult, ElevationLib.MemoryProperDataClass.CurType, columnCount1, curItemValue)
						resCol1.Add(curItemValue, columnCount1)
						resCol4.Add(curItemValue, columnCount1)
					Case "丝头打磨" '构造柱丝头打磨
						' Gated like the previous cases by the rule name or CGCondition, but
						' calculated as a single value through the volume helper rather than
						' pairwise loops.
						If PubModule.curCalcRuleName.Contains("吊") OrElse CGCondition <> 0 Then
							Dim columnHeight As Integer = upheight - zcDownHeight
							If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
								Dim downPirllerHeight As Integer = 0
								Dim downPirllerElevation As Integer = 0
								GetPoleAbsoluteUDHeight(m_doc, curEle, downPirllerHeight, downPirllerElevation)
								columnHeight = downPirllerHeight - downPirllerElevation
							End If
							GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, columnHeight - girderHeight, CGCondition, ZJCCondition)
							If isQDDERule Then
								Dim userRuleArrayList As ArrayList = Nothing
								Dim userQDRuleArrayList As ArrayList = Nothing

								' Here the mode checks cover zmlMethod instead of tdyclMethod,
								' matching the settings passed to CalcGZZMYCCGVol.
								If GetUserDefineRule(curType, columnCount1, userRuleArrayList, userQDRuleArrayList) _
								 AndAlso zcHeight = zcHeightQD _
								 AndAlso zmlMethod.mode = zmlMethodQd.mode _
								 AndAlso tdymlMethod.mode = tdymlMethodQd.mode _
								 AndAlso zdlMethod.mode = zdlMethodQd.mode Then ' 是否与清单标高一样，情况才一样
									' Receives the full-height totalArea and the above-level
									' tAreaLw from the segment walk, plus the characteristic text.
									CalcGZZMYCCGVol(curEle,
										 tSolid,
										 tArea1,
										 colGZZMYC,
										 totalArea,
										 tAreaLw,
										 zcHeight,
										 userRuleArrayList,
										 zmlMethod,
										 tdymlMethod,
										 zdlMethod,
										 isErr,
										 curItemValue,
										 columnCount1,
										 characteristic)
									resCol1.Add(curItemValue, columnCount1)
									resCol4.Add(curItemValue, columnCount1)
								Else
									CalcGZZMYCCGVol(curEle,
										 tSolid,
										 tArea1,
										 colGZZMYC,
										 totalArea,
										 tAreaLw,
										 zcHeight,
										 userRuleArrayList,
										 zmlMethod,
										 tdymlMethod,
										 zdlMethod,
										 isErr,
										 curItemValue,
										 columnCount1,
										 characteristic)
									CalcGZZMYCCGVol(curEle,
										 tSolid,
										 tArea1,
										 colGZZMYC,
										 totalArea,
										 tAreaLw,
										 zcHeightQD,
										 userQDRuleArrayList,
										 zmlMethodQd,
										 tdymlMethodQd,
										 zdlMethodQd,
										 isErr,
										 curQDValue,
										 columnCount1,
										 characteristic)
									resCol1.Add(curItemValue, columnCount1)
									resCol4.Add(curQDValue, columnCount1)
								End If
							End If
						Else
							' When the gate fails, the result is only checked by
							' GetDedectionsCheckContent and then stored unchanged in both
							' collections.
							GetDedectionsCheckContent(curEle, curResult, ElevationLib.MemoryProperDataClass.CurType, columnCount1, curItemValue)
							resCol1.Add(curItemValue, columnCount1)
							resCol4.Add(curItemValue, columnCount1)
						End If
					Case Else
						' Unhandled item names clear the class-level curValue instead of adding
						' anything to resCol1 or resCol4.
						curValue.formula = ""
						curValue.result = 0
				End Select
			End If
		Next
		' Only under isQDDERule are the collections passed on: resCol1 is finished in ZDYDE mode
		' and resCol4 in ZDYQD mode, then GetQDResult takes both and GetEnterpriseResult takes
		' resCol4. Otherwise the results built above go no further in this method.
		If isQDDERule Then
			GetItemResult(resCol1, Mode.ZDYDE)
			GetItemResult(resCol4, Mode.ZDYQD)
			GetQDResult(resCol1, resCol4)
			GetEnterpriseResult(resCol4)
		End If
	End Sub
End Class
