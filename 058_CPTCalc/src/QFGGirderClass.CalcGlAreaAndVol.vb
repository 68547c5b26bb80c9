' Computes the formwork area and the concrete volume of a channel-type girder (槽型梁 in the formula
' text), writing both a readable formula string and a numeric result into a CalcResult. Each
' method first reads the rule list arrRule to decide which of the class's shared element
' collections (poles, walls, girders, ring beams, openings, boards) count as deductions, merging
' related groups with AddTwoCollection. The chosen groups go to geometry helpers that return
' lengths, areas or volumes. Those values are subtracted from a base value taken either from the
' girder's box dimensions or from its Revit solid and faces. Millimetre values are divided by 1000
' once per dimension, and each method ends by passing its collected deduction items to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Analysis
Imports CptLib
Imports System.Windows.Forms
Imports CADLib
Imports Autodesk.Revit.ApplicationServices
Imports ElevationLib.ElevationClass
Imports CptLib.ProjectXmlData
Imports CADLib.MyDefaultVariableClass

Imports GraphicsLib3D.Structure3DLib
Imports GraphicsLib3D.Structure3DLib.Elements3D

Imports AxEWDRAWLib
Imports GraphicsLib3D
Imports GraphicsLib3D.GraphicsLib3D.Elements3D

Imports ComponentLib.ComponentBaseClass
Imports ComponentLib.ComponentClass

Imports CptLib.CalcBase

Imports ElevationLib.MemoryProperDataClass
Imports System.Windows.Controls

Imports ComponentLib.ComponentClass.ComponentClass3D
Imports ElevationLib.AddProMethodClass

Imports GraphicsLib3D.GraphicsLib3D
Imports ProjectXmlAndImge.ProjectXmlAndImgeShows
Imports CPTCalc.ClassifyMaterialsModule
Imports System.Environment


Partial Public Class QFGGirderClass
	Inherits BaseGraphy

       ''' <summary>
       ''' Length-based variant of the formwork area. The web length is reduced by pole and
       ''' end-section lengths and multiplied by twice the height; opening, top and DT areas are
       ''' then added. The remaining template faces are listed for checking. length, width and
       ''' height are in millimetres, and calcResult is filled in place.
       ''' </summary>
       Private Sub CalcGlArea(ByVal colTemplateFace As Collection, ByVal lowestFaces As Collection,
                              ByVal dtFaces As Collection, ByVal length As Double,
                              ByVal width As Double, ByVal height As Double, ByVal arrRule As ArrayList,
                              ByRef calcResult As CalcResult, ByVal countItem As String)
           ' Every deducted item the helpers below report goes into tempDedectionArrs, which is
           ' the list finally passed to GetDedectionsCheckContent.
           Dim tempDedectionArrs As New Collection
           Dim twallVolume As Double = 0
           Dim intersectVolume As Double = 0
           Dim totalNum1Arr As Collection = Nothing
           Dim totalNum2Arr As Collection = Nothing
           Dim totalQGLArr As Collection = Nothing
           Dim strOther As String = ""
           Dim totalKPoleArr As Collection = Nothing
           Dim hasMCD As Boolean = False
           Dim totalQPoleArr As Collection = Nothing
           Dim totalPoleUnionQPole As Collection = Nothing
           Dim totakGPoleArr As Collection = Nothing
           Dim totalPoleArr As Collection = Nothing
           Dim totalTWallArr As Collection = Nothing
           Dim totalQWallArr As Collection = Nothing
           Dim totalTWallUnionQWall As Collection = Nothing
           Dim totalBoardArr As Collection = Nothing
           Dim totalQLArr As Collection = Nothing
           Dim totalFLArr As Collection = Nothing
           Dim totalGLArr As Collection = Nothing
           Dim totalQLFLArr As Collection = Nothing
           Dim totalQLFL_GL_Arr As Collection = Nothing
           Dim totalQL_GL_Arr As Collection = Nothing
           Dim totalGirderArr As Collection = Nothing
           Dim totalMCDArr As Collection = Nothing
           Dim needCalcDTArea As Boolean = False
           Dim curIsOut As Boolean = GetIsAddBottom()

           ' If arrRule is Nothing or empty, every total* collection stays Nothing and no
           ' deduction group is chosen. Otherwise each rule key switches on one shared class
           ' collection.
           If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
               If arrRule.Contains(ruleKp) Then
                   totalKPoleArr = colKPole
               End If
               If arrRule.Contains(ruleQp) Then
                   totalQPoleArr = colQPole
               End If
               If arrRule.Contains(ruleGp) Then
                   totakGPoleArr = colGPole
               End If
               ' colKPole, colQPole and colGPole are merged in two steps (K with Q, then with G)
               ' into totalPoleArr. AddTwoCollection writes each merge into its third argument.
               AddTwoCollection(totalKPoleArr, totalQPoleArr, totalPoleUnionQPole)
               AddTwoCollection(totalPoleUnionQPole, totakGPoleArr, totalPoleArr)

               ''添加砖与墙的并集
               If arrRule.Contains(ruleRbc) Then
                   totalTWallArr = colTwall
               End If
               If arrRule.Contains(ruleQ) Then
                   totalQWallArr = colQWall
               End If

               AddTwoCollection(totalTWallArr, totalQWallArr, totalTWallUnionQWall)
               '添加梁
               If arrRule.Contains(ruleGl) Then
                   totalGirderArr = colGirder
               End If
               ''添加圈梁

               If arrRule.Contains(ruleQl) Then
                   totalQLArr = colQL
               End If
               If arrRule.Contains(ruleFl) Then
                   totalFLArr = colFL
               End If

               ' colQL and colFL merge into totalQLFLArr. Together with colGL this becomes
               ' totalQLFL_GL_Arr, which only the DT area call below uses.
               AddTwoCollection(totalQLArr, totalFLArr, totalQLFLArr)

               If arrRule.Contains(ruleGlang) Then
                   totalGLArr = colGL
               End If
               ''圈梁
               AddTwoCollection(totalQLFLArr, totalGLArr, totalQLFL_GL_Arr)

               ''构造柱与圈梁相交
               AddTwoCollection(totalQLArr, colGL, totalQL_GL_Arr)

               If arrRule.Contains(rule88) Then
               End If

               ''添加开洞
               If arrRule.Contains(ruleLtbcd) Then
                   totalMCDArr = colMCD
                   hasMCD = True
               End If

               ''求板
               If arrRule.Contains(ruleGlb) Then
                   totalBoardArr = colBoard
               End If

               If arrRule.Contains(ruleGlcd) Then
                   totalMCDArr = colMCD
               End If
               ' rule94 only switches on the extra DT area computed after the end deductions.
               If arrRule.Contains(rule94) Then
                   needCalcDTArea = True
               End If
           End If

           Dim poleArr As Collection = Nothing
           Dim twallArr As Collection = Nothing
           Dim intersectArr As Collection = Nothing ''多个元素的交集
           Dim totalPoleLen As Double = 0
           ' The returned pole length is subtracted from the girder length in the result. poleArr,
           ' passed in as Nothing, is then handed to GetTwallLength and merged into intersectArr.
           totalPoleLen = GetPoleLength(totalPoleArr, poleArr, tempDedectionArrs, True)
           Dim totalTwallLen As Double = 0
           ' twallArr from this call is merged with poleArr into intersectArr. intersectArr is the
           ' list of intersecting elements handed to the cross-girder, opening and DT calls.
           GetTwallLength(totalTWallArr, poleArr, twallArr, tempDedectionArrs)
           AddTwoCollection(poleArr, twallArr, intersectArr)

           Dim mcdOtherLen As Double = 0
           Dim mcdArea As Double = 0
           Dim mcdLen As Double = 0
           totalQGLArr = totalQL_GL_Arr
           ' From here curIsOut is False, so the cross-girder call receives False and the lowest
           ' faces are dropped from the checked faces further down.
           curIsOut = False
           Dim needSubArea As Double = 0

           ' Three cross-girder passes run in order on the same tempDedectionArrs. The first uses
           ' the rule-selected girders, boards, Q walls and openings and is given twallVolume and
           ' strOther. The second is given totalNum1Arr, totalNum2Arr and needSubArea, which later
           ' feed SubEndGirder and the opening area. The third uses the full colGirder, colBoard,
           ' colQWall and colMCD regardless of arrRule, and is also given intersectVolume.
           GetCrossGirderModule(curEle, 1, curIsOut, False, False, totalGirderArr, Nothing, totalBoardArr, totalQWallArr, totalMCDArr,
                                Nothing, Nothing, totalQGLArr, intersectArr, Nothing, twallVolume, 0, strOther, tempDedectionArrs, "")

           GetCrossGirderModule2(curEle, 1, True, False, totalGirderArr, Nothing, Nothing, totalQWallArr, totalMCDArr, totalNum1Arr,
                                 totalNum2Arr, totalQGLArr, intersectArr, Nothing, 0, 0, 0, tempDedectionArrs, needSubArea, "")

           GetCrossGirderModule1(curEle, 1, True, False, colGirder, Nothing, colBoard, colQWall, colMCD, Nothing,
                                 Nothing, totalQGLArr, intersectArr, Nothing, twallVolume, intersectVolume, strOther, tempDedectionArrs, "")

           ''求门洞的面积
           If hasMCD Then
               mcdArea = GetMCDSideArea(curEle, totalMCDArr, intersectArr)
			CalcDoorLen(totalMCDArr, tempDedectionArrs, mcdLen, mcdOtherLen, intersectArr)
			' The opening term is the openings' side area, plus twice the door length from
			' CalcDoorLen, plus needSubArea from the second cross-girder pass. All of it is
			' divided by 1000 twice when used below.
			mcdArea = mcdArea + mcdLen * 2 + needSubArea
		Else
			' Without ruleLtbcd no opening term is added, even if ruleGlcd put openings into the
			' cross-girder calls.
			mcdArea = 0
		End If

           ''减端部
           Dim endPoleLen As Double = 0
           Dim endPoleArea As Double = 0

           ' SubEndGirder receives the two lists from the second cross-girder pass together with
           ' the poles and girders. endPoleLen and endPoleArea start at 0 here and are subtracted
           ' from the length in both the formula and the result.
           SubEndGirder(curEle, totalNum1Arr, totalNum2Arr, totalPoleArr, totalGirderArr, endPoleLen, endPoleArea, tempDedectionArrs)
           ' Top face in square millimetres, e.g. 6000 × 200 = 1,200,000, which becomes 1.2 after
           ' the two /1000 steps.
           Dim topArea As Double = length * width
           Dim outDTArea As Double = 0

           ' The DT area needs the girder's DT lines, collected into naCollection, and the mid
           ' lines of its non-parallel wall sides. GetGirderDTAreaByEntity then works against the
           ' rule-selected girders, ring beams, openings, boards and twalls, plus the full
           ' colQWall.
           If needCalcDTArea Then
               Dim naCollection As New Collection
               GetNeedCalcDTLines(curEle, colGirder, naCollection)
               Dim arrLine As GraphicsBlock() = GetWallSideNotParallelMidLine(curEle, False)
               outDTArea = GetGirderDTAreaByEntity(curEle, 1, arrLine, totalGirderArr,
                                                   totalQLFL_GL_Arr, Nothing, totalMCDArr, totalBoardArr, colQWall, intersectArr, naCollection, tempDedectionArrs, totalTWallArr)
           End If


           ' Both branches compute the same numeric result and differ only in the labels of the
           ' formula text.
           If curIsOut Then
               calcResult.formula = "(槽型梁长度=" + CTDbl(length / 1000) + "-" + CTDbl(totalPoleLen / 1000) +
                                                 "-" + CTDbl(endPoleLen / 1000) + "-" + CTDbl(endPoleArea / 1000) + "-" + CTDbl(totalTwallLen / 1000) + ")*槽型梁高度=" + CTDbl(height / 1000) + "*=" + CTDbl(mcdArea / 1000 / 1000) + ")+" + CTDbl(topArea / 1000 / 1000) + strOther + "-" + CTDbl(outDTArea / 1000 / 1000)
               calcResult.result = ((length - totalPoleLen - endPoleLen - endPoleArea - totalTwallLen) * (height * 2) / 1000 / 1000) + topArea / 1000 / 1000 + CDbl(CTDbl(mcdArea / 1000 / 1000)) - (twallVolume + intersectVolume) / 1000 / 1000 + outDTArea / 1000 / 1000
           Else
               calcResult.formula = "(槽型梁长度=" + CTDbl(length / 1000) + "-" + CTDbl(totalPoleLen / 1000) +
                                                  "-" + CTDbl(endPoleLen / 1000) + "-" + CTDbl(endPoleArea / 1000) + "-" + CTDbl(totalTwallLen / 1000) + ")*槽型梁腹板高度=" + CTDbl(height / 1000) + "*槽型梁开洞面积=" + CTDbl(mcdArea / 1000 / 1000) + ")+" + CTDbl(topArea / 1000 / 1000) + strOther + "-" + CTDbl(outDTArea / 1000 / 1000)
               ' Worked numbers: length 6000, poles 400, no end deduction and height 500 give
               ' (6000 − 400) × 1000 / 10^6 = 5.6 for both webs. To that the 1.2 top area and the
               ' opening term are added, (twallVolume + intersectVolume)/10^6 is subtracted, and
               ' the DT area is added. The opening term goes through CTDbl's text and back through
               ' CDbl, so the result uses the value printed in the formula.
               calcResult.result = ((length - totalPoleLen - endPoleLen - endPoleArea - totalTwallLen) * (height * 2) / 1000 / 1000) + topArea / 1000 / 1000 + CDbl(CTDbl(mcdArea / 1000 / 1000)) - (twallVolume + intersectVolume) / 1000 / 1000 + outDTArea / 1000 / 1000
           End If


           ' A face goes into newFaces only if it is not a DT face and, while curIsOut is False,
           ' not a lowest face. Matches are tested with the GeometryObject = operator after
           ' casting both sides to GeometryObject.
           Dim newFaces As New Autodesk.Revit.DB.FaceArray
           For Each tempFace As Autodesk.Revit.DB.Face In colTemplateFace
               Dim isDt As Boolean = False
               If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                   For Each tface As Autodesk.Revit.DB.Face In dtFaces
                       Dim objTFace As GeometryObject = tface
                       Dim objTemp As GeometryObject = tempFace
                       If objTFace = objTemp Then
                           isDt = True
                           Exit For
                       End If
                   Next
               End If
               If Not isDt Then
                   Dim islowes As Boolean = False
                   If lowestFaces IsNot Nothing AndAlso lowestFaces.Count <> 0 AndAlso curIsOut = False Then
                       For Each tface As Autodesk.Revit.DB.Face In lowestFaces
                           Dim objTFace As GeometryObject = tface
                           Dim objTemp As GeometryObject = tempFace
                           If objTFace = objTemp Then
                               islowes = True
                               Exit For
                           End If
                       Next
                   End If
                   If Not islowes Then
                       newFaces.Append(tempFace)
                   End If
               End If
           Next


		' The filtered faces and every deduction gathered above are attached to calcResult as
		' check content.
		GetDedectionsCheckContent(newFaces, tempDedectionArrs, curType, countItem, calcResult)
	End Sub

	''' <summary>
	''' 计算槽型梁的体积
	''' </summary>
	''' <param name="yxSolidRVT"></param>
	''' <param name="arrRule"></param>
	''' <param name="calcResult"></param>
	''' <param name="countItem"></param>
	''' <remarks></remarks>
	Private Sub CalcGlVol(ByVal yxSolidRVT As Autodesk.Revit.DB.Solid, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
		' ydCompareData gathers the rule-selected deduction collections into one object, so
		' GetYDSubVol can measure all overlaps with the solid in a single call.
		Dim ydCompareData As New YDInterElem
		Dim totalKPoleArr As Collection = Nothing
		Dim totalQPoleArr As Collection = Nothing
		Dim totalPoleUnionQPole As Collection = Nothing
		Dim totalGpoleArr As Collection = Nothing
		Dim totalQLArr As Collection = Nothing
		Dim totalFLArr As Collection = Nothing
		Dim totalGLArr As Collection = Nothing
		Dim totalQL_FL_Campare As Collection = Nothing
		Dim totalQGF_GL_Arr As Collection = Nothing
		Dim arr88 As New Collection
		If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
			If arrRule.Contains(ruleKp) Then
				totalKPoleArr = colKPole
			End If
			If arrRule.Contains(ruleQp) Then
				totalQPoleArr = colQPole
			End If
			If arrRule.Contains(ruleGp) Then
				totalGpoleArr = colGPole
			End If
			AddTwoCollection(totalKPoleArr, totalQPoleArr, totalPoleUnionQPole)
			' All pole kinds merge into colInterPole, the same two-step merge as in the area
			' methods.
			AddTwoCollection(totalPoleUnionQPole, totalGpoleArr, ydCompareData.colInterPole)

			''添加砖墙
			If arrRule.Contains(ruleRbc) Then
				ydCompareData.colInterTWall = colTwall
			End If
			If arrRule.Contains(ruleQ) Then
				ydCompareData.colInterQWall = colQWall
			End If
			If arrRule.Contains(ruleGl) Then
				ydCompareData.colInterGirder = colGirder
			End If
			If arrRule.Contains(ruleQl) Then
				totalQLArr = colQL
			End If
			If arrRule.Contains(ruleFl) Then
				totalFLArr = colFL
			End If
			AddTwoCollection(totalQLArr, totalFLArr, totalQL_FL_Campare)

			If arrRule.Contains(ruleGlang) Then
				totalGLArr = colGL
			End If
			'添加构造柱圈梁交集
			AddTwoCollection(totalQL_FL_Campare, totalGLArr, totalQGF_GL_Arr)

			If arrRule.Contains(rule88) Then
			End If

			''添加开洞部分
			If arrRule.Contains(ruleGlcd) Then
				ydCompareData.colInterMCD = colMCD
			End If

			''求板
			If arrRule.Contains(ruleGlb) Then
				ydCompareData.colInterBoard = colBoard
			End If
		End If

		' ClassifyGirder splits the merged QL/FL/GL collection into the two QFG groups of
		' ydCompareData. It runs even when arrRule is empty and the merged collection is still
		' Nothing.
		ClassifyGirder(totalQGF_GL_Arr, ydCompareData.colInterQFG1, ydCompareData.colInterQFG2)
		' GetYDSubVol returns the eight overlap volumes subtracted below. arr88 starts empty here
		' and is passed on to the check content afterwards.
		Dim volInfo As YDVolInfo = GetYDSubVol(yxSolidRVT, ydCompareData, arr88, countItem)

		' A family instance placed along a curve with isRect set uses the box volume from the
		' class fields width, height and lenght. For example, 200 × 500 × 6000 = 6×10^8 mm³, which
		' gives 0.6 m³.
		If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso
				curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then

			calcResult.formula = "槽型梁的体积=梁宽B" + CTDbl(width / 1000) + "*梁高H" + CTDbl(height / 1000) + "*梁长L" + CTDbl(lenght / 1000)
			calcResult.result = ((width * height * lenght) / 1000 / 1000 / 1000)
		Else
			''计算原体积
			Dim totalGLVolume As Double = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8
			calcResult.formula = CTDbl(totalGLVolume / 1000 / 1000 / 1000)
			calcResult.result = totalGLVolume / 1000 / 1000 / 1000
		End If

		' Deduction volumes appear in the formula in the same order they are subtracted from
		' result below, each divided by 1000 three times like the base volume.
		calcResult.formula += "-" + CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interWallVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interQFGVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interCTVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interYDVol / 1000 / 1000 / 1000) +
		"-" + CTDbl(volInfo.interMCDVol / 1000 / 1000 / 1000)

		calcResult.result -= (volInfo.interPoleVol + volInfo.interGirderVol + volInfo.interWallVol +
		volInfo.interBoardVol + volInfo.interQFGVol + volInfo.interCTVol + volInfo.interYDVol + volInfo.interMCDVol) / 1000 / 1000 / 1000
		' Volume checks are recorded against the element itself rather than a filtered face list.
		GetDedectionsCheckContent(curEle, arr88, curType, countItem, calcResult)
	End Sub

       ''' <summary>
       ''' Solid-based area variant. It starts from the box surface or from templateArea and
       ''' subtracts the contact area GetYDIntersectModule reports for each deduction group. When
       ''' rule94 is set it adds dtArea, and it adds back the areas of downward or horizontal-axis
       ''' faces cut by openings. templateArea and dtArea are divided by 10^6, while the module
       ''' values are subtracted unscaled.
       ''' </summary>
       Private Sub CalcGlArea(ByVal yxSolidRVT As Autodesk.Revit.DB.Solid, ByVal colTemplateFace As Collection,
                              ByVal dtFaces As Collection, ByVal templateArea As Double,
                              ByVal dtArea As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
           ' arrDedection is handed to GetYDIntersectModule along with the deduction groups and
           ' ends up in GetDedectionsCheckContent.
           Dim arrDedection As New Collection
           Dim ydCompareData As New YDInterElem
           Dim needCalcSideFace As Boolean = False
           Dim needCalcSideFaceArea As Double = 0
           Dim totalKPoleArr As Collection = Nothing
           Dim totalQPoleArr As Collection = Nothing
           Dim totalPoleUnionQPole As Collection = Nothing
           Dim totalGpoleArr As Collection = Nothing
           Dim totalQLArr As Collection = Nothing
           Dim totalFLArr As Collection = Nothing
           Dim totalGLArr As Collection = Nothing
           Dim totalQL_FL_Campare As Collection = Nothing
           Dim totalQGF_GL_Arr As Collection = Nothing
           Dim needMCDConnect As Boolean = False

           If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
               If arrRule.Contains(ruleKp) Then
                   totalKPoleArr = colKPole
               End If
               If arrRule.Contains(ruleQp) Then
                   totalQPoleArr = colQPole
               End If
               If arrRule.Contains(ruleGp) Then
                   totalGpoleArr = colGPole
               End If
               AddTwoCollection(totalKPoleArr, totalQPoleArr, totalPoleUnionQPole)
               AddTwoCollection(totalPoleUnionQPole, totalGpoleArr, ydCompareData.colInterPole)

               ''添加砖墙
               If arrRule.Contains(ruleRbc) Then
                   ydCompareData.colInterTWall = colTwall
               End If
               ''添加强墙
               ydCompareData.colInterQWall = colQWall
               If arrRule.Contains(ruleGl) Then
                   ydCompareData.colInterGirder = colGirder
               End If
               If arrRule.Contains(ruleQl) Then
                   totalQLArr = colQL
               End If
               If arrRule.Contains(ruleFl) Then
                   totalFLArr = colFL
               End If
               AddTwoCollection(totalQLArr, totalFLArr, totalQL_FL_Campare)

               If arrRule.Contains(ruleGlang) Then
                   totalGLArr = colGL
               End If
               '添加构造柱圈梁交集
               AddTwoCollection(totalQL_FL_Campare, totalGLArr, totalQGF_GL_Arr)

               If arrRule.Contains(rule88) Then
               End If

               ''添加开洞部分
               If arrRule.Contains(ruleLtbcd) Then
                   ydCompareData.colInterMCD = colMCD
                   needMCDConnect = True
               End If

               If arrRule.Contains(ruleGlb) Then
                   ydCompareData.colInterBoard = colBoard
               End If
               ' rule94 makes GetYDIntersectModule receive the side-face flag together with
               ' dtFaces, and adds dtArea to the result.
               If arrRule.Contains(rule94) Then
                   needCalcSideFace = True
                   needCalcSideFaceArea = dtArea
               End If
           End If
           ClassifyGirder(totalQGF_GL_Arr, ydCompareData.colInterQFG1, ydCompareData.colInterQFG2)
           ' GetYDIntersectModule gets the template faces, the side-face flag with dtFaces, and
           ' every deduction group. It returns one contact value per group in YDModuleInfo.
           Dim moduleData As YDModuleInfo = GetYDIntersectModule(yxSolidRVT, colTemplateFace, True, Nothing,
                                                                 needCalcSideFace, dtFaces, ydCompareData, arrDedection, countItem)
           Dim totalSubArea As Double = 0
           ' Two kinds of template face are checked against each opening's solid: planar faces
           ' facing straight down (normal Z within PRECISION of −1, sampled at UV 0.5,0.5) and
           ' cylindrical faces whose axis is horizontal. Whatever GetNeedSubArea reports for those
           ' faces is summed into totalSubArea across all openings.
           If needMCDConnect Then
               For Each mcdEle As Element In ydCompareData.colInterMCD
                   Dim faceNormal As XYZ = Nothing
                   Dim solid As Solid = BaseGraphy.GetMCDSolid(mcdEle, faceNormal)
                   For Each tempFace As Face In colTemplateFace
                       If TypeOf tempFace Is PlanarFace Then
                           If Math.Abs(tempFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                               totalSubArea += GetNeedSubArea(tempFace, solid, True)
                           End If
                       ElseIf TypeOf tempFace Is CylindricalFace AndAlso Math.Abs(CType(tempFace, CylindricalFace).Axis.DotProduct(XYZ.BasisZ)) < PRECISION Then
                           totalSubArea += GetNeedSubArea(tempFace, solid, True)
                       End If
                   Next
               Next
           End If


           ' Box case: two webs of height H plus one width B, times the length. For example, (2 ×
           ' 500 + 200) × 6000 = 7,200,000 mm², which gives 7.2 m².
           If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso
                   curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
               calcResult.formula = "总面积=2*梁宽H" + CTDbl(height / 1000) + "+梁宽B" + CTDbl(width / 1000) + "*槽型梁长度L" + CTDbl(lenght / 1000)
               calcResult.result = ((height * 2 + width) * lenght) / 1000 / 1000
           Else
               calcResult.formula = CTDbl(templateArea / 1000 / 1000)
               calcResult.result = (templateArea / 1000 / 1000)
           End If

           ' Terms are listed in the formula in the same order they are applied to result in the
           ' next statement.
           calcResult.formula += "-" + CTDbl(needCalcSideFaceArea / 1000 / 1000) +
           "-" + CTDbl(moduleData.interPoleModule) +
           "-" + CTDbl(moduleData.interGirderModule) +
           "-" + CTDbl(moduleData.interTWallModule) +
           "-" + CTDbl(moduleData.interQWallModule) +
           "-" + CTDbl(moduleData.interBoardModule) +
           "-" + CTDbl(moduleData.interQFGModule) +
           "-" + CTDbl(moduleData.interCTModule) +
           "-" + CTDbl(moduleData.interYDModule) +
           "-" + CTDbl(moduleData.interMCDModule) +
           "+" + CTDbl(totalSubArea)

           calcResult.result += (needCalcSideFaceArea / 1000 / 1000) - moduleData.interPoleModule - moduleData.interGirderModule -
           moduleData.interTWallModule - moduleData.interQWallModule - moduleData.interBoardModule - moduleData.interQFGModule -
            moduleData.interCTModule - moduleData.interYDModule - moduleData.interMCDModule + totalSubArea
           ' Only DT faces are removed here; this variant does not filter lowest faces.
           Dim newFaces As New Autodesk.Revit.DB.FaceArray
           For Each tempFace As Autodesk.Revit.DB.Face In colTemplateFace
               Dim isDt As Boolean = False
               If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                   For Each tface As Autodesk.Revit.DB.Face In dtFaces
                       Dim objTFace As GeometryObject = tface
                       Dim objTemp As GeometryObject = tempFace
                       If objTFace = objTemp Then
                           isDt = True
                           Exit For
                       End If
                   Next
               End If
               If Not isDt Then
                   newFaces.Append(tempFace)
               End If
           Next
           ' The side-face check content is recorded first, then the deductions over the remaining
           ' faces.
           GetSideFaceCheckContent(needCalcSideFace, dtFaces, calcResult)
           GetDedectionsCheckContent(newFaces, arrDedection, curType, countItem, calcResult)
       End Sub
   End Class
