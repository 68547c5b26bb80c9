' Both methods compute a girder BaoWen quantity and a matching formula string. Each reads the rule
' list to decide which pole, board, wall and girder elements take part. It then measures the
' deductions against those elements, subtracts them from a base length × height (or from a polygon
' area), and passes the ids of the involved elements to GetDedectionsCheckContent.
' CalcGirderBaoWenVol returns its figures through the ByRef result and formula, while
' CalcGirderBaoWenArea writes them into calcResult. Both read curEle, CurGraphy and the col*
' collections from the enclosing class rather than from their parameters.
Imports System.Data.OleDb
Imports System.Data.SqlServerCe
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports CadLib
Imports CADLib.BaseGraphy
Imports CptLib
Imports DevExpress.XtraEditors
Imports EDMBaseEngine
Imports ElevationLib.EDMCmd
Imports ElevationLib.MemoryProperDataClass
Imports EWDrawConversionLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports PaperGenerateCommon
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLib


Partial Public Class BaoWenClass
	Inherits BaoWenDecorateBase


#Region "包问"
	''' <summary>
	''' Builds a length-based figure: the girder length is reduced by whichever pole,
	''' crossing-girder and wall lengths the rules enable, then multiplied by a height that is
	''' reduced by the board thickness. Results and formula leave through the ByRef parameters;
	''' calcResult only receives the check content at the end.
	''' </summary>
	Private Sub CalcGirderBaoWenVol(ByVal glist As List(Of Element), girderLenWidth As Collection, len As Double, width As Double, girderBWHeight As Double, isRect As Boolean, ByVal arrRule As ArrayList, poleLen As Double, poleAreaGraphys() As GraphicsBlock, boardPly As Double, TWallLen As Double, TwallLenWithoutPole As Double, ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String)
		' Ids of every element that contributed a deduction, keyed by the id's string form. Each
		' rule block checks Contains before Add, because Collection.Add raises an error on a
		' duplicate key and the same id may appear in more than one QM3DCheckIdClass list.
		Dim colGirderCheckId As New Collection
		Dim curFloorYHeight As Double = 0
		Dim curPoleLen As Double = 0
		Dim curTWallLen As Double = 0
		Dim isUsePole As Boolean = False
		Dim isUseGirder As Boolean = False
		Dim isOutToWall As Boolean = False
		' With a Nothing or empty rule list, every deduction stays 0, so the result is just
		' (girderBWHeight × len) scaled.
		If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains(BWHZHG16) Then
				isUsePole = True
				curPoleLen = poleLen
				For Each curId As Integer In QM3DCheckIdClass.colPole
					If Not colGirderCheckId.Contains(curId) Then
						colGirderCheckId.Add(curId, curId.ToString)
					End If
				Next
			End If
			If arrRule.Contains(BWSBH29) OrElse arrRule.Contains(BWSBHGJG68) Then
				isUseGirder = True
			End If
			If arrRule.Contains(BWSBH32) Then
				curFloorYHeight = boardPly
				For Each curId As Integer In QM3DCheckIdClass.colBoard
					If Not colGirderCheckId.Contains(curId) Then
						colGirderCheckId.Add(curId, curId.ToString)
					End If
				Next
			End If
			' The wall length depends on whether the pole rule was seen first: TWallLen when poles
			' are deducted, TwallLenWithoutPole otherwise. This keeps a length shared by a pole
			' and a wall from being deducted twice.
			If arrRule.Contains(BWWQMCC17) OrElse arrRule.Contains(BWWQMCCZD) Then
				If isUsePole Then
					curTWallLen = TWallLen
				Else
					curTWallLen = TwallLenWithoutPole
				End If
				For Each curId As Integer In QM3DCheckIdClass.colWall
					If Not colGirderCheckId.Contains(curId) Then
						colGirderCheckId.Add(curId, curId.ToString)
					End If
				Next
			End If
			If arrRule.Contains(BWGLQM73) Then
				isOutToWall = True
				For Each curId As Integer In QM3DCheckIdClass.colGirder
					If Not colGirderCheckId.Contains(curId) Then
						colGirderCheckId.Add(curId, curId.ToString)
					End If
				Next
			End If
		End If

		Dim interGirderLen As Double = 0
		Dim interGirderHeight As Double = 0
		Dim interPoleHeight As Double = 0

		Dim interGirderWidth As Double = 0
		' Crossing girders are measured only when BWSBH29 or BWSBHGJG68 is in the rules. Pole
		' outlines are passed in only when poles are also deducted.
		If isUseGirder Then
			If Not glist Is Nothing AndAlso glist.Count > 0 Then
				Dim curEle As Element = glist(0)
				BaseGraphy.ConstructGirderAreaObj(curEle)
				If isUsePole Then
					GetCrossGirderLength(curEle, colGirder, poleAreaGraphys, interGirderLen, interGirderHeight, Nothing, interGirderWidth, Nothing, colGirderCheckId)
				Else
					GetCrossGirderLength(curEle, colGirder, Nothing, interGirderLen, interGirderHeight, Nothing, interGirderWidth, Nothing, colGirderCheckId)
				End If

				' The crossing-girder deduction along the length is the sum of the two lengths
				' returned by GetCrossGirderLength.
				interPoleHeight = interGirderHeight + interGirderLen
			Else
				' With no element in glist, the class-level curEle and CurGraphy are used, and
				' interPoleHeight comes straight from GetGirderBWCrossGirder.
				If isUsePole Then
					GetGirderBWCrossGirder(curEle, CurGraphy, girderBWHeight, colGirder, poleAreaGraphys, interPoleHeight, interGirderWidth, colGirderCheckId)
				Else
					GetGirderBWCrossGirder(curEle, CurGraphy, girderBWHeight, colGirder, Nothing, interPoleHeight, interGirderWidth, colGirderCheckId)
				End If
			End If
		End If
		' Worked example: len 6000, pole 400, crossing girder 300, wall 200 gives 6000 − 900 =
		' 5100.
		Dim GirderBWDeduLen As Double = len - (curPoleLen + interPoleHeight + curTWallLen)

		Dim interGirderVol As Double = 0
		If isOutToWall Then
			' For a single element, width is added to the height. With width 200, height 500,
			' board 100 and a deduction length of 5100, the result is (600 × 5100)/1e6 minus
			' interGirderWidth/1e6, i.e. 3.06 minus that crossing term.
			If girderLenWidth Is Nothing OrElse girderLenWidth.Count = 0 Then '单个构件
				formula = LRJA87 & CTDbl(width / 1000) & CCXXHJ75 & CTDbl(girderBWHeight / 1000) & BHD52 & CTDbl(curFloorYHeight / 1000) & CCHD46 & CTDbl(len / 1000) & JZXC74 & CTDbl(curPoleLen / 1000) & JZJM27 & CTDbl(curTWallLen / 1000) & GLACKG70 & CTDbl(interGirderWidth / 1000 / 1000)
				result = ((width + girderBWHeight - curFloorYHeight) * GirderBWDeduLen) / 1000 / 1000 - interGirderWidth / 1000 / 1000
			Else
				Dim minusGirderWithVol As Double = 0
				Dim colCount As Integer = girderLenWidth.Count
				' girderLenWidth is read in groups of three, starting at the 1-based Collection
				' index. Worked example: items 300, 500, 100 with poles on add 500 × (300 − 100) =
				' 100000, which is 0.1 once scaled by 1/1000000. The third item is ignored when
				' poles are off.
				For i As Integer = 1 To colCount Step 3
					Dim curPoleWidth As Double = 0
					If isUsePole Then
						curPoleWidth = CDbl(girderLenWidth(i + 2))
					End If
					minusGirderWithVol += CDbl(girderLenWidth(i + 1)) * (CDbl(girderLenWidth(i)) - curPoleWidth)
				Next
				formula = QDHD42 & CTDbl(girderBWHeight / 1000) & BHD52 & CTDbl(curFloorYHeight / 1000) & CCHD46 & CTDbl(len / 1000) & JZXC74 & CTDbl(curPoleLen / 1000) & JZJM27 & CTDbl(curTWallLen / 1000) & GLACKG70 & CTDbl(interGirderWidth / 1000 / 1000) & JCBW84 & CTDbl(minusGirderWithVol / 1000 / 1000)
				result = ((girderBWHeight - curFloorYHeight) * GirderBWDeduLen) / 1000 / 1000 - interGirderWidth / 1000 / 1000 + minusGirderWithVol / 1000 / 1000
			End If
		Else
			formula = QDHD42 & CTDbl(girderBWHeight / 1000) & BHD52 & CTDbl(curFloorYHeight / 1000) & CCHD46 & CTDbl(len / 1000) & JZXC74 & CTDbl(curPoleLen / 1000) & JZJM27 & CTDbl(curTWallLen / 1000) & JMGHCH77 & CTDbl(interPoleHeight / 1000) & GLACKG70 & CTDbl(interGirderWidth / 1000 / 1000)
			result = ((girderBWHeight - curFloorYHeight) * GirderBWDeduLen) / 1000 / 1000 - interGirderWidth / 1000 / 1000
		End If

		' A non-rectangular girder discards the computed figure and formula. The check content
		' below is still recorded.
		If Not isRect Then
			formula = ""
			result = 0
		End If
		' curEle here is the class member, not the local taken from glist.
		GetDedectionsCheckContent(curEle, colGirderCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
	End Sub

	''' <summary>
	''' Produces an area into calcResult. A non-rectangular face subtracts many typed sub-areas from
	''' polygonLBWArea as given. A rectangular face uses girderBWHeight × len plus any out-to-wall
	''' area minus side deductions, all scaled by 1/1000000.
	''' </summary>
	Private Sub CalcGirderBaoWenArea(ByVal decSolid As Solid, ByVal face As Face, polygonLBWArea As Double, ByVal glist As List(Of Element), len As Double, width As Double, girderBWHeight As Double, isRect As Boolean, ByVal arrRule As ArrayList, ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
		Dim interElemInfo As New decInterElem
		Dim decSubAreaInfo As decSubAreaInfo
		Dim colGirderCheckId As Collection = New Collection

		Dim colPole As Collection = Nothing
		Dim colTwall As Collection = Nothing
		Dim colGirder As Collection = Nothing
		Dim colBoard As Collection = Nothing

		Dim isOutToWall As Boolean = False
		' Each rule selects one class collection for the rectangular branch and mirrors it into
		' interElemInfo for the polygon branch. A collection left as Nothing is skipped as a
		' deduction.
		If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains(BWHZHG16) Then
				colPole = Me.colPole
				interElemInfo.ColInterPole = Me.colPole
			End If
			If arrRule.Contains(BWSBH29) OrElse arrRule.Contains(BWSBHGJG68) Then
				colGirder = Me.colGirder
				interElemInfo.ColInterGirder = Me.colGirder
			End If
			If arrRule.Contains(BWSBH32) Then
				colBoard = Me.colFloor
				interElemInfo.ColInterBoard = Me.colFloor
			End If
			If arrRule.Contains(BWWQMCC17) OrElse arrRule.Contains(BWWQMCCZD) Then
				interElemInfo.ColInterTWall = Me.colTwall
				colTwall = Me.colTwall
			End If
			If arrRule.Contains(BWGLQM73) Then
				isOutToWall = True
			End If
		End If

		Dim interPoleArea As Double = 0
		Dim interTwallArea As Double = 0
		Dim interGirderArea As Double = 0
		Dim interBoardArea As Double = 0
		Dim outToWallArea As Double = 0
		If Not isRect Then
			colGirderCheckId = New Collection
			' GetWQMSubArea fills colGirderCheckId itself and returns every sub-area that is
			' subtracted below.
			decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, interElemInfo, colGirderCheckId, countItem)
			calcResult.formula = REWQMMJ73 & CTDbl(polygonLBWArea) & JZMJ60 & CTDbl(decSubAreaInfo.InterPoleArea) & QMMJ70 & CTDbl(decSubAreaInfo.InterTWallArea) & QQMJ41 & CTDbl(decSubAreaInfo.InterQWallArea) & LBMJ25 & CTDbl(decSubAreaInfo.InterBoardArea) & ZHMJ84 & CTDbl(decSubAreaInfo.InterMcdArea) & GLMJ19 & CTDbl(decSubAreaInfo.InterGirderArea) & WLMJ18 & CTDbl(decSubAreaInfo.InterQQArea) & TJXMJ62 & CTDbl(decSubAreaInfo.InterTJXArea) & TJMJ73 & CTDbl(decSubAreaInfo.InterStairArea) & BDMJ43 & CTDbl(decSubAreaInfo.InterStepArea) & PDMJ29 & CTDbl(decSubAreaInfo.InterRampwayArea) & TYTGMJ35 & CTDbl(decSubAreaInfo.InterTYTGArea) & YXMJ39 & CTDbl(decSubAreaInfo.InterYXArea) & YPMJ49 & CTDbl(decSubAreaInfo.InterYPArea) & CTMJ37 & CTDbl(decSubAreaInfo.InterCTArea) & GLLMJ58 & CTDbl(decSubAreaInfo.InterGLArea) & KTBMJ39 & CTDbl(decSubAreaInfo.InterKTBArea)
			calcResult.result = polygonLBWArea _
				- decSubAreaInfo.InterPoleArea _
				- decSubAreaInfo.InterTWallArea _
				- decSubAreaInfo.InterQWallArea _
				- decSubAreaInfo.InterBoardArea _
				- decSubAreaInfo.InterMcdArea _
				- decSubAreaInfo.InterGirderArea _
				- decSubAreaInfo.InterQQArea _
				- decSubAreaInfo.InterTJXArea _
				- decSubAreaInfo.InterStairArea _
				- decSubAreaInfo.InterStepArea _
				- decSubAreaInfo.InterRampwayArea _
				- decSubAreaInfo.InterTYTGArea _
				- decSubAreaInfo.InterYXArea _
				- decSubAreaInfo.InterYPArea _
				- decSubAreaInfo.InterCTArea _
				- decSubAreaInfo.InterGLArea _
				- decSubAreaInfo.InterKTBArea
		Else
			If Not glist Is Nothing AndAlso glist.Count > 0 Then
				Dim curGirderEle As Element = glist(0)
				Dim appHight As Integer = 0
				Dim crossHight As Integer = 0
				' Only crossHight is used afterwards: half of it sets the offset of the area built
				' from the relocated section line.
				ElevationLib.MemoryProperDataClass.GetGriderHeight(curGirderEle.Document, curGirderEle, appHight, crossHight, m_app)

				Dim sectionLine As GraphicsBlock = GetDecorateMoveToWallLocationLine(curGirderEle, curEle)
				Dim tGraphy As GraphicsBlock = GetAreaObj(sectionLine, crossHight / 2)
				Dim interGraphy As GraphicsBlock = Nothing '距离相交的截面
				' Starting at Integer.MaxValue lets the first parallel edge found win. interGraphy
				' stays Nothing if no edge of tGraphy is parallel to sectionLine.
				Dim tRealIntersectDist As Double = Integer.MaxValue
				If TypeOf tGraphy Is PolyLineBlock Then
					Dim curtGraphy As PolyLineBlock = tGraphy
					' Walks the polyline edges and keeps the edge parallel to the section line
					' that lies closest to CurGraphy. The last pass joins ps(Length − 2) back to
					' ps(0).
					For j As Integer = 0 To curtGraphy.ps.Length - 2
						Dim curLineObj As GraphicsBlock
						If j < curtGraphy.ps.Length - 2 Then
							curLineObj = LayerObjectClass.ConstructGraphy(curtGraphy.ps(j), curtGraphy.ps(j + 1))
						Else
							curLineObj = LayerObjectClass.ConstructGraphy(curtGraphy.ps(j), curtGraphy.ps(0))
						End If
						If LayerObjectClass.IsParallelObj(curLineObj, sectionLine) Then
							Dim curDist As Double = Math.Abs(GetTwoObjDist(curLineObj, CurGraphy))
							If curDist < tRealIntersectDist Then
								interGraphy = curLineObj
								tRealIntersectDist = curDist
							End If
						End If
					Next
				ElseIf TypeOf tGraphy Is UnionBlock Then
					Dim curtGraphy As UnionBlock = tGraphy
					Dim colLineObj As New Collection
					For Each tDetObj As GraphicsBlock In curtGraphy.data
						If LayerObjectClass.IsParallelObj(tDetObj, sectionLine) Then
							Dim curDist As Double = Math.Abs(GetTwoObjDist(tDetObj, CurGraphy))
							If curDist < tRealIntersectDist Then
								interGraphy = tDetObj
								tRealIntersectDist = curDist
							End If
						End If
					Next
				End If
				CalcSidePoleWallGirderArea(curGirderEle, interGraphy, colPole, colTwall, colGirder, colBoard, interPoleArea, interTwallArea, interGirderArea, interBoardArea, colGirderCheckId)

				' When GetGirderOutWallArea returns no out-to-wall lines, the whole tGraphy area
				' is counted and deductions are taken against tGraphy. Otherwise deductions are
				' taken per returned line, while the returned area is kept.
				If isOutToWall Then
					Dim curColOutToWallLine As Collection = Nothing
					outToWallArea = GetGirderOutWallArea(curGirderEle, interGraphy, colWall, curColOutToWallLine)
					If curColOutToWallLine Is Nothing OrElse curColOutToWallLine.Count = 0 Then
						outToWallArea = tGraphy.CalcArea
						CalcPoleWallGirderArea(curGirderEle, tGraphy, False, colPole, colTwall, colGirder, colBoard, interPoleArea, interTwallArea, interGirderArea, interBoardArea, colGirderCheckId)
					Else
						For Each curTLine As GraphicsBlock In curColOutToWallLine
							CalcPoleWallGirderArea(curGirderEle, curTLine, False, colPole, colTwall, colGirder, colBoard, interPoleArea, interTwallArea, interGirderArea, interBoardArea, colGirderCheckId)
						Next
					End If
				End If
			Else
				' Without a girder element, the side deductions are measured on the class-level
				' curEle and CurGraphy.
				CalcSidePoleWallGirderArea(curEle, CurGraphy, colPole, colTwall, colGirder, colBoard, interPoleArea, interTwallArea, interGirderArea, interBoardArea, colGirderCheckId)
			End If
			calcResult.formula = LDHD66 & CTDbl(girderBWHeight / 1000) & LCD71 & CTDbl(len / 1000) & JCBW84 & CTDbl(outToWallArea / 1000 / 1000) & JZMJ60 & CTDbl(interPoleArea / 1000 / 1000) & QMMJ70 & CTDbl(interTwallArea / 1000 / 1000) & GLMJ19 & CTDbl(interGirderArea / 1000 / 1000) & LBMJ25 & CTDbl(interBoardArea / 1000 / 1000)
			' Worked example: height 500, len 6000, no out-to-wall area, deductions totalling
			' 200000 give (3000000 − 200000)/1000000 = 2.8.
			calcResult.result = (girderBWHeight * len + outToWallArea - interPoleArea - interTwallArea - interGirderArea - interBoardArea) / 1000 / 1000
		End If
		' Runs for both branches, so the ids gathered by either path reach calcResult.
		GetDedectionsCheckContent(curEle, colGirderCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
	End Sub
#End Region

End Class
