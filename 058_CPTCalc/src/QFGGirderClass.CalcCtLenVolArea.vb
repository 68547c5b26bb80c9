' Computes the length, volume and area of a sill board on the current element (curEle) as a
' readable formula string and a numeric result, both written into calcResult. All three subs
' follow the same pattern. Each rule name found in arrRule switches one class-level element
' collection (poles, walls, beams, boards, openings) into the deduction set, and AddTwoCollection
' merges those collections in pairs. Deduction helpers then measure overlaps and record the
' elements they touch in a shared collection, which GetDedectionsCheckContent finally receives
' together with countItem. The subs share only the class-level collections and curEle, so those
' must be loaded before any of them is called.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib.ElevationCommonUtils
Imports ElevationLib.ElevationCreateClass
Imports ElevationLib.ElevationDrawingClass

Imports System.Math
Imports CadLib
Imports CptLib.Model
Imports ComponentLib
Imports CPTCalc.CptCalcCmd
Imports CPTCalc.Public
Imports CptLib.Dlg
Imports CptLib
Imports CommonLib

#Region "QFGGirderClass"
Partial Public Class QFGGirderClass
	Inherits BaseGraphy

#Region "构件内杆件、墙、板、杆件"
#End Region
#Region "计算式子"
	''' <summary>
	''' 计算窗台板长度
	''' </summary>
	Private Sub CalcCtLen(ByVal wallply As Double, ByVal ply As Double, ByVal listCurve As List(Of Curve),
	 ByVal arrRule As ArrayList, ByVal colCT1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
#Region "计算窗台板长度"
		Dim colInter As New Collection
		Dim interInfo As New YDInterElem
		Dim interEle As Collection
		'需要扣减的柱子
		Dim colInterPole As Collection
		Dim colInterKPole As Collection
		Dim colInterQPole As Collection
		Dim colInterGPole As Collection
		'需要扣减的梁
		Dim colInterQL As Collection
		Dim colInterGL As Collection
		Dim colInterFL As Collection
		Dim interCtLen As Double
		' When arrRule is Nothing or empty, no collection is switched on, so interInfo keeps its
		' default members and the result starts from the raw curve length alone.
		If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains("勘探杆件") Then
				colInterKPole = colKPole
			End If
			If arrRule.Contains("全球杆件") Then
				colInterQPole = colQPole
			End If
			If arrRule.Contains("钢杆件") Then
				colInterGPole = colGPole
			End If
			' The two pole selections are combined into colInterPole, and that is combined with
			' the steel poles into interInfo.colInterPole, so a pole category left unselected
			' simply adds nothing.
			AddTwoCollection(colInterKPole, colInterQPole, colInterPole)
			AddTwoCollection(colInterPole, colInterGPole, interInfo.colInterPole)

			If arrRule.Contains("砖墙") Then
				interInfo.colInterTWall = colTwall
			End If
			If arrRule.Contains("圈墙") Then
				interInfo.colInterQWall = colQWall
			End If
			If arrRule.Contains("横向大料") Then
				interInfo.colInterGirder = colGirder
			End If
			If arrRule.Contains("全球梁") Then
				colInterQL = colQL
			End If
			If arrRule.Contains("附加梁") Then
				colInterFL = colFL
			End If
			' The two beam selections are merged first, and the steel beams are added in the
			' second step, giving the single colInterQFG1 set that GetYDSubLen deducts.
			AddTwoCollection(colInterQL, colInterFL, interEle)
			If arrRule.Contains("钢梁") Then
				colInterGL = colGL
			End If
			AddTwoCollection(interEle, colInterGL, interInfo.colInterQFG1)

			If arrRule.Contains("台阶板") Then
				' The board collection comes from the colCT1 argument rather than a class-level
				' field, so the caller decides which boards count here.
				interInfo.colInterCT = colCT1
			End If
			If arrRule.Contains("门窗洞") Then
				interInfo.colInterMCD = colMCD
			End If
		End If
		' The gross length is the sum of every curve's Length; an empty listCurve gives 0.
		interCtLen = listCurve.Sum(Function(c) c.Length())
		' GetYDSubLen returns one deduction length per category and adds the intersecting elements
		' it finds to colInter for the check content below.
		Dim interItem = GetYDSubLen(curEle, listCurve, interInfo, colInter, True)
		' When the board is thicker than the wall (ply > wallply), the door and window opening
		' deduction is dropped, so openings are not subtracted in that case.
		If ply > wallply Then
			interItem.interMCDLen = 0
		End If
		' The terms appear in the same order as the subtraction below, so any new deduction must
		' be added to both the formula and the result.
		calcResult.formula = CTDbl(interCtLen) & "-" &
						CTDbl(interItem.interPoleLen) & "-" &
						CTDbl(interItem.interGirderLen) & "-" &
						CTDbl(interItem.interWallLen) & "-" &
						CTDbl(interItem.interBoardLen) & "-" &
						CTDbl(interItem.interQFGLen) & "-" &
						CTDbl(interItem.interCTLen) & "-" &
						CTDbl(interItem.interYDLen) & "-" &
						CTDbl(interItem.interMCDLen)
		' Example: curves totalling 1800 with a pole deduction of 240, an opening deduction of 900
		' and the other deductions at 0 give 1800-240-900 = 660.
		calcResult.result = interCtLen - interItem.interPoleLen - interItem.interGirderLen -
						 interItem.interWallLen - interItem.interBoardLen -
					   interItem.interQFGLen - interItem.interCTLen - interItem.interYDLen - interItem.interMCDLen

		' colInter now holds the elements that GetYDSubLen reported, and these drive the deduction
		' check content attached to calcResult.
		GetDedectionsCheckContent(curEle, colInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
#End Region
	End Sub

	''' <summary>
	''' 计算窗台板体积
	''' </summary>
	Private Sub CalcCtVol(ByVal length As Double, ByVal windowsillWidth As Double, ByVal windowsillHeight As Double,
	ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
#Region "计算窗台板体积"
		Dim colInter As New Collection
		Dim interCrossGirderVol As Double = 0
		Dim interGirderVol As Double = 0
		Dim pcInterCrossGirderVol As Double = 0
		Dim pcIngerCrossGirderFormula As String = ""
		Dim pcInterGirderFormula As String = ""
		Dim intergirdercross1 As Double() = Nothing
		Dim intergirdercross2 As Double() = Nothing
		Dim pcintergirdercross1 As Double() = Nothing
		Dim pcintergirdercross2 As Double() = Nothing
		Dim girder1 As Collection
		Dim girder2 As Collection
		Dim girder3 As Collection
		Dim colInterKPole As Collection
		Dim colInterQPole As Collection
		Dim colInterPole As Collection
		Dim colInterGPole As Collection
		Dim colInterCrossgirder1 As Collection
		Dim colInterTWall As Collection
		Dim colInterQWall As Collection
		Dim colInterQFG2 As Collection
		Dim colInterQL As Collection
		Dim colInterFL As Collection
		Dim colInterGL As Collection
		Dim colInterCT As Collection
		Dim pcColInterPole As Collection
		Dim pcColInterGirder As Collection
		Dim pcColInterTwall As Collection
		Dim colInterQFG1 As Collection
		Dim colInterMCD As Collection
		' The rule filtering mirrors CalcCtLen, but the merged groups go into local collections
		' that feed the volume helpers instead of a YDInterElem.
		If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains("勘探杆件") Then
				colInterKPole = colKPole
			End If
			If arrRule.Contains("全球杆件") Then
				colInterQPole = colQPole
			End If
			If arrRule.Contains("钢杆件") Then
				colInterGPole = colGPole
			End If
			AddTwoCollection(colInterKPole, colInterQPole, colInterPole)
			AddTwoCollection(colInterPole, colInterGPole, colInterCrossgirder1)
			If arrRule.Contains("砖墙") Then
				colInterTWall = colTwall
			End If
			If arrRule.Contains("圈墙") Then
				colInterQWall = colQWall
			End If
			AddTwoCollection(colInterTWall, colInterQWall, colInterQFG2)
			If arrRule.Contains("横向大料") Then
				colInterQFG1 = colGirder
			End If
			If arrRule.Contains("全球梁") Then
				colInterQL = colQL
			End If
			If arrRule.Contains("附加梁") Then
				colInterFL = colFL
			End If
			AddTwoCollection(colInterQL, colInterFL, pcColInterPole)
			If arrRule.Contains("钢梁") Then
				colInterGL = colGL
			End If
			AddTwoCollection(pcColInterPole, colInterGL, pcColInterGirder)
			AddTwoCollection(colInterQL, colGL, pcColInterTwall)
			If arrRule.Contains("台阶板") Then
				colInterCT = colCT
			End If
			If arrRule.Contains("门窗洞") Then
				colInterMCD = colMCD
			End If
		End If
		Dim pcColCrossPole As Collection = Nothing
		Dim pcColCrossTwall As Collection = Nothing
		Dim pcColInterQFG2 As Collection = Nothing
		' The value is divided by 1000 three times in the result, so it is treated as a volume.
		' pcColCrossPole receives the poles found, and GetTwallLength then uses them.
		Dim pcgirderLen As Double = GetPoleVol(colInterCrossgirder1, pcColCrossPole, colInter, True)
		Dim pctwallLen As Double = GetTwallLength(colInterTWall, pcColCrossPole, pcColCrossTwall, colInter)
		' The crossed poles and walls are merged into pcColInterQFG2, which the first and third
		' cross-girder volume calls use as their crossing set.
		AddTwoCollection(pcColCrossPole, pcColCrossTwall, pcColInterQFG2)

		' ClassifyGirder splits the selected boards into three groups: girder3 feeds a volume
		' deduction, while girder1 and girder2 feed the end deductions further down.
		ClassifyGirder(colInterCT, girder1, girder2, girder3)
		interGirderVol = 0
		' The three GetCrossGirderVolume calls add their results directly. In the final result
		' their sum is subtracted without further scaling, unlike the other volume terms.
		interCrossGirderVol = GetCrossGirderVolume(curEle, colInterQFG1, Nothing, Nothing, Nothing, Nothing, pcColInterQFG2, intergirdercross1, intergirdercross2, interGirderVol, 0, colInter)
		interCrossGirderVol += GetCrossGirderVolume(curEle, Nothing, Nothing, colInterMCD, Nothing, Nothing, Nothing, Nothing, pcColCrossPole, Nothing, Nothing, 0, 0, pcInterCrossGirderVol, 0, colInter)
		interCrossGirderVol += GetCrossGirderVolume(curEle, Nothing, Nothing, Nothing, Nothing, girder3, pcColInterQFG2, pcintergirdercross1, pcintergirdercross2, 0, 0, colInter)
		' The cross arrays filled above are turned into formula fragments, which are appended to
		' the formula string after the pole term.
		pcInterGirderFormula = FilterFormula1(pcintergirdercross1, pcintergirdercross2)
		pcIngerCrossGirderFormula = FilterFormula(intergirdercross1, intergirdercross2)

		Dim interEndGirderLMCD As Double = 0
		Dim pcEndGirderLMCD As Double = 0
		Dim pcendgirderLen As Double = 0
		' The first call deducts pole and girder ends into pcendgirderLen and pcEndGirderLMCD. The
		' second deducts the ends of the girder1/girder2 boards into interEndGirderLMCD.
		SubEndGirder(curEle, Nothing, Nothing, colInterCrossgirder1, colInterQFG1, pcendgirderLen, pcEndGirderLMCD, colInter)
		SubEndGirder(curEle, girder1, girder2, Nothing, Nothing, 0, interEndGirderLMCD, colInter)
		calcResult.formula = "主墙体积=" & CTDbl(length / 1000) & "-" & CTDbl(interEndGirderLMCD / 1000) & "-" & CTDbl(pcendgirderLen / 1000) & "-" & CTDbl(pcEndGirderLMCD / 1000) &
		   "*" & CTDbl(windowsillWidth / 1000) & "*" & CTDbl(windowsillHeight / 1000) &
		   "-" & CTDbl(pcgirderLen / 1000 / 1000 / 1000) & pcIngerCrossGirderFormula & pcInterGirderFormula & "-" &
		   CTDbl(interGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(pctwallLen / 1000 / 1000 / 1000) & "-" & CTDbl(pcInterCrossGirderVol / 1000 / 1000 / 1000)
		' The net length times the cross-section is scaled by 1000 once per dimension. Example:
		' length 1500 with no end deductions, width 240 and height 60 gives 1500*240*60/1e9 =
		' 0.0216, before the volume deductions are subtracted.
		calcResult.result = (length - interEndGirderLMCD - pcendgirderLen - pcEndGirderLMCD) * (windowsillWidth * windowsillHeight) / 1000 / 1000 / 1000 - pcgirderLen / 1000 / 1000 / 1000 - interCrossGirderVol - interGirderVol / 1000 / 1000 / 1000 - pctwallLen / 1000 / 1000 / 1000 - pcInterCrossGirderVol / 1000 / 1000 / 1000

		GetDedectionsCheckContent(curEle, colInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
#End Region
	End Sub
	''' <summary>
	''' 计算窗台板面积
	''' </summary>
	Private Sub CalcCtArea(ByVal colTemplateFace As Collection, ByVal dtFaces As Collection, ByVal length As Double, ByVal windowsillWidth As Double, ByVal windowsillHeight As Double, ByVal wallWidth As Double,
	ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
#Region "计算窗台板面积"
		Dim areaSub1 As Double = 0
		Dim areaSub2 As Double = 0
		Dim colInterGirder2 As Collection = Nothing
		Dim colInterGirder3 As Collection = Nothing
		Dim colInterBoard As Collection = Nothing
		Dim intertwallAreaSub1Formula As String = ""
		Dim intertwallAreaSub2Formula As String = ""
		Dim colInterKPole As Collection
		Dim colInterQPole As Collection
		Dim colInterCrossPole As Collection
		Dim colInterGPole As Collection
		Dim colInterPole As Collection 'pc构件的相交杆件
		Dim colInterTWall As Collection
		Dim colInterQWall As Collection
		Dim colInterWalls As Collection
		Dim colInterQL As Collection 'pc构件相交梁
		Dim colInterFL As Collection
		Dim colInterGL As Collection
		Dim colInterCT As Collection
		Dim colInterQFL As Collection
		Dim colInterQFG1 As Collection
		Dim colInterMCD As Collection
		Dim colInterGirder1 As Collection
		Dim colInterGirder As Collection
		Dim dedcolInter As New Collection
		Dim calDT As Boolean = False
		' The extra rule 大放脚 sets calDT, which enables the added area computed further below.
		If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

			If arrRule.Contains("勘探杆件") Then
				colInterKPole = colKPole
			End If

			If arrRule.Contains("全球杆件") Then
				colInterQPole = colQPole
			End If
			If arrRule.Contains("钢杆件") Then
				colInterGPole = colGPole
			End If
			AddTwoCollection(colInterKPole, colInterQPole, colInterCrossPole)
			AddTwoCollection(colInterCrossPole, colInterGPole, colInterPole)
			If arrRule.Contains("砖墙") Then
				colInterTWall = colTwall
			End If
			If arrRule.Contains("圈墙") Then
				colInterQWall = colQWall
			End If
			AddTwoCollection(colInterTWall, colInterQWall, colInterWalls)
			If arrRule.Contains("横向大料") Then
				colInterGirder = colGirder
			End If
			If arrRule.Contains("全球梁") Then
				colInterQL = colQL
			End If
			If arrRule.Contains("附加梁") Then
				colInterFL = colFL
			End If
			AddTwoCollection(colInterQL, colInterFL, colInterQFL)
			If arrRule.Contains("钢梁") Then
				colInterGL = colGL
			End If
			AddTwoCollection(colInterQFL, colInterGL, colInterQFG1)
			AddTwoCollection(colInterQL, colGL, colInterGirder1)
			If arrRule.Contains("台阶板") Then
				colInterCT = colCT
			End If
			If arrRule.Contains("门窗洞") Then
				colInterMCD = colMCD
			End If
			If arrRule.Contains("大放脚") Then
				calDT = True
			End If
		End If
		Dim pcColPole As Collection = Nothing
		Dim pcColTwall As Collection = Nothing
		Dim colInterQFG2 As Collection = Nothing
		Dim pcPolelen As Double = 0
		' The pole deduction length is taken from the filtered poles, and pcColPole receives the
		' poles found so that GetTwallLength can use them next.
		pcPolelen = GetPoleLength(colInterPole, pcColPole, dedcolInter, True)
		Dim pcTwalllen As Double = 0
		Dim pcTwallSub As Double = 0
		GetTwallLength(colInterTWall, pcColPole, pcColTwall, dedcolInter)
		AddTwoCollection(pcColPole, pcColTwall, colInterQFG2)
		' The selected boards double as colInterBoard for the cross-girder module calls.
		colInterBoard = colInterCT
		' This call and the GetCrossGirderModule1 call accumulate into areaSub1 and the
		' intertwallAreaSub1Formula fragment, and areaSub1 is later subtracted from the result.
		GetCrossGirderModule(curEle, 1, False, False, False, colInterGirder, colInterCT, Nothing, colInterQWall, colInterMCD, Nothing, Nothing, colInterBoard, colInterQFG2, Nothing, areaSub1, 0, intertwallAreaSub1Formula, dedcolInter, intertwallAreaSub2Formula)
		GetCrossGirderModule2(curEle, 1, True, False, colInterGirder, Nothing, Nothing, colInterQWall, colInterMCD, colInterGirder2, colInterGirder3, colInterBoard, colInterQFG2, Nothing, 0, 0, CStr(0), dedcolInter, pcTwallSub, "")
		' This call works on the class-level colGirder, colBoard, colQWall and colMCD, so its part
		' does not depend on arrRule. It also writes areaSub2, which is used in the next term.
		GetCrossGirderModule1(curEle, 1, True, False, colGirder, Nothing, colBoard, colQWall, colMCD, Nothing, Nothing, colInterBoard, colInterQFG2, Nothing, areaSub1, areaSub2, intertwallAreaSub1Formula, dedcolInter, "")
		Dim endSub1 As Double = 0
		Dim endSub2 As Double = 0
		SubEndGirder(curEle, colInterGirder2, colInterGirder3, colInterPole, colInterGirder, endSub1, endSub2, dedcolInter)
		' width is a class member here. The product with length minus areaSub2 is later added
		' after dividing by 1000 twice.
		Dim interPole As Double = length * width - areaSub2
		Dim hdareaSub2 As Double = 0
		' Without the 大放脚 rule, hdareaSub2 stays 0 and adds nothing to the result.
		If calDT Then
			Dim dedcolInter1 As New Collection
			' Wall side faces that are not parallel to the mid line are passed to
			' GetGirderDTAreaByEntity together with the filtered collections. GetNeedCalcDTLines
			' uses its own dedcolInter1 collection.
			Dim wallFaces As GraphicsBlock() = GetWallSideNotParallelMidLine(curEle, False)
			GetNeedCalcDTLines(curEle, colGirder, dedcolInter1)
			hdareaSub2 = GetGirderDTAreaByEntity(curEle, 1, wallFaces, colInterGirder, colInterQFG1, colInterCT, colInterMCD, Nothing, colQWall, colInterQFG2, dedcolInter1, dedcolInter, colInterTWall)
		End If
		calcResult.formula = "立面面积=" & CTDbl(windowsillHeight / 1000) & "*2*(" & CTDbl(0 / 1000 / 1000) & "+" & CTDbl(length / 1000) & "-" & CTDbl(pcPolelen / 1000) & "-" & CTDbl(pcTwalllen / 1000) &
")+" & CTDbl(interPole / 1000 / 1000) & intertwallAreaSub1Formula & "+" & CTDbl(hdareaSub2 / 1000 / 1000)
		' Example: height 100, length 1500 and pole deduction 300 give 100*2*1200/1e6 = 0.24.
		' areaSub1 is then subtracted, and hdareaSub2 and interPole are added, each divided by
		' 1e6.
		calcResult.result = windowsillHeight * 2 * (length - pcPolelen - pcTwalllen) / 1000 / 1000 - areaSub1 / 1000 / 1000 + hdareaSub2 / 1000 / 1000 + interPole / 1000 / 1000

		' The check content uses the template faces minus any face that also appears in dtFaces; a
		' Nothing or empty dtFaces keeps every template face.
		Dim tempFaceArray As New FaceArray()
		For Each tempFace As Face In colTemplateFace
			Dim isIntertwallFace As Boolean = False
			If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
				For Each dtFace As Face In dtFaces
					' The first face that matches with = marks the template face as excluded, so
					' the scan stops early.
					If dtFace = tempFace Then
						isIntertwallFace = True
						Exit For
					End If
				Next
			End If
			If isIntertwallFace = False Then
				tempFaceArray.Append(tempFace)
			End If
		Next
		' Unlike the length and volume subs, this check content is built from the filtered face
		' array rather than from curEle.
		GetDedectionsCheckContent(tempFaceArray, dedcolInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
#End Region
	End Sub

#End Region

End Class
#End Region
