' Works out the formwork area of one girder whose height measure exceeds the threshold from
' GetJLCGZJCCondition, and writes the formula text, numeric result, remarks and characteristic
' into a CalcResult. Rule codes in arrRule choose which neighbouring element collections go onto a
' GirderModuleInterElem and into local collections, and they raise flags that change the deduction
' and bottom-face logic. If a marked intersecting element set is non-empty and the girder is not
' isAnGirder, a gross side-face area is passed to CalcGirderMould and the method returns at once.
' Otherwise a chain of helper calls, sharing listElem and the face parameter collections, fills
' deduction lengths and areas in millimetres, and the net area is converted to square metres.
' Every path that does not return early ends with the deduction and side-face check-content calls.
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.CADCommon
Imports CadLib.CADOperation
Imports CadLib.ConstSharing
Imports CadLib.MathSharing
Imports CptLib
Imports CptLib.CommandDeclare
Imports CptLib.Sharing
Imports CadLib.Layer
Imports CptLib.Structures
Imports EWDraw
Imports CadLib.CADStruct
Imports ElevationLib.ModuleElevationSharing

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Widths, heights and lengths are in millimetres and results are in square metres. calcResult
    ''' is ByRef: remark is appended to, while formula, result and characteristic are overwritten.
    ''' When zcHeight does not exceed the threshold, only the two check calls at the end touch it.
    ''' </summary>
    Private Sub CalcLlCGArea(listSideFace As List(Of Face), ByVal girderSides() As GraphicsBlock, ByVal xs As Integer,
                         ByVal isAnGirder As Boolean, ByVal zcHeight As Double, arrRule As ArrayList,
                         ByVal thickestBoardPly As Double, ByVal colParallelGirder As Collection,
                         ByVal colParallelGirderParam As Collection, ByVal colCrossGirder1 As Collection,
                         ByVal colCrossGirder2 As Collection, ByVal colEndCrossWall As Collection,
                         ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection,
                         ByVal cgSplitMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod,
                         ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' These accumulators are filled by the helper calls below. VB sets Double locals to 0, so
        ' any term that is never written adds nothing to the final formula.
        Dim crossLength, crossArea, crossExtraArea, girder1Length, girder2Length, crossArea2 As Double
        Dim sideSubArea, subArea1, subArea2, subArea3, subArea4, subArea5 As Double
        Dim crossVArea, crossVArea2, endLength As Double
        ' Carries the collections chosen by arrRule into CalcGirderMould and the polygon-girder
        ' helper. The local colInter* variables carry the subset that the rectangular deduction
        ' helpers take as separate arguments.
        Dim ginterElem As New GirderModuleInterElem
        Dim listElem As New Collection
        ' Raised by any rule whose element set is non-empty, or for rule 16 only when the set
        ' holds a slanted column. When it is true and isAnGirder is false, the method takes the
        ' short gross-area path and skips every deduction helper.
        Dim isExistYTB As Boolean = False
        Dim colInterYP As Collection = Nothing
        Dim colInterTYTGParam As Collection = Nothing
        Dim colInterPole As Collection = Nothing
        Dim colInterGirderXGZ As Collection = Nothing
        Dim colInterSEZG As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterHJD As Collection = Nothing
        Dim colInterYX As Collection = Nothing
        Dim colInterLJYParam As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim colInterStairsLanding As Collection = Nothing
        Dim isDoubleNJB7 As Boolean = False
        Dim vBase As Boolean = False
        Dim isPolygonGirder As Boolean = False
        Dim isBRG As Boolean = False
        Dim isNoBX As Boolean = False
        Dim isBWZ As Boolean = False
        Dim isCGBZ As Boolean = False
        Dim thickLJY As Double = 0
        Dim intersubArea2, minusField, lightRing, intersubArea1, lightRingArea, minusFieldVArea, minusFieldArea As Double
        Dim jcGirderMouldCount As Integer
        ' ArrayList.Contains compares with Equals, so rule codes must be stored as strings; an
        ' integer 16 would not match "16". A list that is Nothing or empty leaves every flag False
        ' and every intersection collection Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("16") Then
                colInterPole = colKQZ
                ginterElem.colInterPole = colKQZ
                Dim slantColumnCount As Double = 0
                ' For Each over Nothing throws, so colKQZ must be set when rule 16 is present.
                ' Only FamilyInstance elements are tested, so three vertical columns still leave
                ' isExistYTB False.
                For Each ele As Element In colKQZ
                    If TypeOf ele Is FamilyInstance AndAlso CType(ele, FamilyInstance).IsSlantedColumn Then
                        slantColumnCount = slantColumnCount + 1
                    End If
                Next
                If slantColumnCount > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("26") Then
                ' colZM is first narrowed through FilterIntersectElement against curEle and then
                ' tested for emptiness. Rule 27 below instead tests the whole stairs collection.
                ginterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If ginterElem.colInterZM IsNot Nothing AndAlso ginterElem.colInterZM.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("27") Then
                ginterElem.colInterStairs = colStairs
                If ginterElem.colInterStairs IsNot Nothing AndAlso ginterElem.colInterStairs.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            ' Rules 28, 21/33, 34 and 44 all store the same colTwall and differ only in the flag
            ' they raise. More than one of these flags can be raised together and passed on at
            ' once.
            If arrRule.Contains("28") Then
                colInterTWall = colTwall
                ginterElem.colInterTWall = colTwall
                isBRG = True
            End If
            ' A list holding both 21 and 33 behaves the same as a list holding one of them.
            If arrRule.Contains("21") OrElse arrRule.Contains("33") Then
                colInterTWall = colTwall
                ginterElem.colInterTWall = colTwall
                isNoBX = True
            End If
            If arrRule.Contains("34") Then
                colInterTWall = colTwall
                ginterElem.colInterTWall = colTwall
                isBWZ = True
            End If
            If arrRule.Contains("44") Then
                colInterTWall = colTwall
                ginterElem.colInterTWall = colTwall
                isCGBZ = True
            End If
            ' Rules 9, 54 and 55 attach identical girder collections; only 55 also sets
            ' isDoubleNJB7.
            If arrRule.Contains("9") Then
                colInterGirderXGZ = colGirder
                ginterElem.colInterGirder1 = colCrossGirder1
                ginterElem.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("12") Then
                colInterSEZG = colFloor
                ginterElem.colInterBoard = colFloor
                ' thickLJY is later subtracted from the height compared with the threshold, so
                ' that height is the full UpHeight minus zcDownHeight unless rule 12 is present.
                thickLJY = thickestBoardPly
            End If
            If arrRule.Contains("23") Then
                colInterHJD = colHJD
                ginterElem.colInterHJD = colHJD
            End If
            ' The parameter collection goes to the side helpers, while the element collection goes
            ' onto ginterElem.
            If arrRule.Contains("36") Then
                colInterTYTGParam = colTYTGParam
                ginterElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("49") Then
                ' vBase brings in the bottom face: width joins the perimeter in each formula and
                ' GetGirderBottomSubArea runs.
                vBase = True
            End If
            If arrRule.Contains("54") Then
                colInterGirderXGZ = colGirder
                ginterElem.colInterGirder1 = colCrossGirder1
                ginterElem.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("55") Then
                colInterGirderXGZ = colGirder
                ginterElem.colInterGirder1 = colCrossGirder1
                ginterElem.colInterGirder2 = colCrossGirder2
                isDoubleNJB7 = True
            End If
            If arrRule.Contains("56") Then
                isPolygonGirder = True
            End If
            If arrRule.Contains("68") Then
                colInterStairsLanding = colStairsLanding
                ginterElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("57") Then
                colInterYX = colYXParam
                ginterElem.colInterYX = colYX
            End If

            ' Both parts are kept: the parameters go to GetGirderSideSubModule and the elements go
            ' to GetGirderBottomSubArea and ginterElem.
            If arrRule.Contains("113") Then
                colInterLJYParam = colLJYParam
                colInterLJY = colLJY
                ginterElem.colInterLJY = colLJY
            End If
            If arrRule.Contains("58") Then
                colInterYP = colYP
                ginterElem.colInterYP = colYP
            End If
            If arrRule.Contains("72") Then
                ginterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("73") Then
                ginterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("74") Then
                ' Rules 74 and 75 both write into the same target, colInterYZQ, through
                ' CopyCollection, in that order.
                CopyCollection(colYZQ, ginterElem.colInterYZQ)
            End If
            If arrRule.Contains("75") Then
                CopyCollection(colYZNEQ, ginterElem.colInterYZQ)
            End If
            If arrRule.Contains("77") Then
                ginterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("78") Then
                ginterElem.colInterYZYTB = colYZYTB
                If ginterElem.colInterYZYTB IsNot Nothing AndAlso ginterElem.colInterYZYTB.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("79") Then
                ginterElem.colInterYZKTB = colYZKTB
                If ginterElem.colInterYZKTB IsNot Nothing AndAlso ginterElem.colInterYZKTB.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("80") Then
                ginterElem.colInterYZLT = colYZLT
                If ginterElem.colInterYZLT IsNot Nothing AndAlso ginterElem.colInterYZLT.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("84") Then
                ginterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If ginterElem.colInterMTJ IsNot Nothing AndAlso ginterElem.colInterMTJ.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("87") OrElse arrRule.Contains("88") Then
                ginterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If ginterElem.colInterDLJC IsNot Nothing AndAlso ginterElem.colInterDLJC.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("94") Then
                ginterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If ginterElem.colInterJSJ IsNot Nothing AndAlso ginterElem.colInterJSJ.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("95") Then
                ginterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If ginterElem.colInterJCL IsNot Nothing AndAlso ginterElem.colInterJCL.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            If arrRule.Contains("86") OrElse arrRule.Contains("100") Then
                ginterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If ginterElem.colInterTXJC IsNot Nothing AndAlso ginterElem.colInterTXJC.Count > 0 Then
                    isExistYTB = True
                End If
            End If
            ' Rules 28 and 33 are tested a second time for the SBJC set, in addition to the wall
            ' flags raised above.
            If arrRule.Contains("28") OrElse arrRule.Contains("33") Then
                ginterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If ginterElem.colInterSBJC IsNot Nothing AndAlso ginterElem.colInterSBJC.Count > 0 Then
                    isExistYTB = True
                End If
            End If
        End If

        ' These totals are reset before the threshold test. They are passed to
        ' CalcModulePoleWallArea, and each appears as a subtracted term in the final formulas.
        intersubArea2 = 0
        minusField = 0
        lightRing = 0
        intersubArea1 = 0
        lightRingArea = 0
        minusFieldVArea = 0
        minusFieldArea = 0
        jcGirderMouldCount = 0
        ' CGCondition and ZJCCondition are not locals. The later call with the net height looks
        ' them up again from the same two condition lists.
        Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

        ' At or below the threshold nothing is computed, and control falls through to the check
        ' calls at the end.
        If zcHeight > CGCondition Then

            If isExistYTB AndAlso Not isAnGirder Then

                ' The zcHeight test repeats the outer condition, so only isGirderAmountByHeight
                ' decides whether the remark is added.
                If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                    calcResult.remark += "柱距%=" & CTDbl(zcHeight) & "(大于标准高度)"
                End If

                ' jcGirderMouldCount starts at 0 and is only handed to GetAddfloor. If
                ' ZJCCondition is not above zero the count stays 0, and the "G" split below then
                ' multiplies the result by 0.
                If ZJCCondition > 0 Then
                    calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, jcGirderMouldCount) & "张加筋板"
                    calcResult.characteristic = characteristic + ",加筋板数量" & jcGirderMouldCount & ";"
                End If

                ' Gross area with no deductions. For example, height 600 and length 5000 give 0.6
                ' × 2 × 5 = 6.0. With vBase and width 300 the bottom is added: (1.2 + 0.3) × 5 =
                ' 7.5.
                If vBase Then
                    calcResult.formula = "高" & CTDbl(width / 1000) & "X长" & CTDbl(height / 1000) & "X宽" & CTDbl(length / 1000)
                    calcResult.result = ((height / 1000 * 2) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = "高" & CTDbl(height / 1000) & "X长" & CTDbl(length / 1000)
                    calcResult.result = (height / 1000) * 2 * (length / 1000)
                End If
                ' On this path CalcGirderMould receives ginterElem and the flags after the gross
                ' figure has been written into calcResult.
                CalcGirderMould(ginterElem, isBRG, isNoBX, isBWZ, isCGBZ, vBase, isPolygonGirder, countItem, calcResult)
                ' In "G" mode the whole figure is repeated once per counted board. For example,
                ' 6.0 with 3 boards becomes 18.0, and the formula gains a leading "=" and a
                ' trailing "X3".
                If cgSplitMethod.mode = "G" Then
                    calcResult.formula = "=" & calcResult.formula & "X" & jcGirderMouldCount
                    calcResult.result = calcResult.result * jcGirderMouldCount
                End If
                ' Returning here skips GetDedectionsCheckContent and GetSideFaceCheckContent.
                Exit Sub
            End If

            If isGirderAmountByHeight Then
                calcResult.remark += "柱距%=" & CTDbl(zcHeight) & "(大于标准高度)"
            End If

            ' These start as Nothing and are passed from helper to helper, so the call order below
            ' matters: HJD first, then poles and walls, then cross girders, then the sides.
            Dim listPolyLines() As GraphicsBlock = Nothing
            Dim colParamBottom As Collection = Nothing
            Dim colParamSide1 As Collection = Nothing
            Dim colParamSide2 As Collection = Nothing
            Dim colParamHJD As Collection = Nothing
            ' Gives the girder length taken up by the HJD set, which is subtracted from length in
            ' the final formula. listPolyLines, colParamBottom and colParamHJD are handed to it
            ' before any other helper sees them.
            Dim intersubLength As Double = CalcHJDLen1(colInterHJD, listPolyLines, colParamBottom, colParamHJD, listElem)

            ' Supplies the pole, wall and YZ deduction totals such as minusField, lightRing and
            ' intersubArea1/2. It also receives colParamSide1 and colParamSide2, which the side
            ' helpers use later.
            CalcModulePoleWallArea(curEle, girderSides, vBase, False, isBRG, isNoBX, isBWZ, isCGBZ, ginterElem.colInterYZL, colInterPole, colInterTWall, False, CGCondition, zcDownHeight, listPolyLines, minusField, minusFieldVArea, minusFieldArea, colParamBottom, colParamSide1, colParamSide2, listElem, lightRing, ginterElem.colInterYZQ, lightRingArea, ginterElem.colInterYZB, intersubArea1, intersubArea2, ginterElem.colInterYZZ)

            Dim colCrossParam As Collection = Nothing
            Dim useNewMethod As Integer = 1
            If useNewMethod <> 0 Then
                ' Cross girders shorten the formwork run by crossLength and remove crossArea.
                ' Their parameters are merged into all three face collections so that the side and
                ' bottom helpers see them.
                GetCrossGirderLengthArea2017_New(curEle, girderSides, vBase, False, listPolyLines, colParamSide1, colParamSide2, colInterGirderXGZ, crossLength, crossArea, crossVArea, colCrossParam, crossExtraArea, 0, listElem)
                AddParam(colParamBottom, colCrossParam)
                AddParam(colParamSide1, colCrossParam)
                AddParam(colParamSide2, colCrossParam)
            End If
            If useNewMethod = 0 Then
                If isDoubleNJB7 Then
                    Dim girder1Elems As New ElementArray
                    Dim girder2Elems As New ElementArray
                    Dim colEndParam As Collection = Nothing
                    GetCrossGirderLength(colInterGirderXGZ, girderSides, vBase, colParamSide1, colParamSide2, listPolyLines, girder1Length, girder2Length, girder1Elems, girder2Elems, colCrossParam, crossVArea2, crossArea2, colEndParam, listElem)
                    SubEndPointGirder(curEle, listPolyLines, girder1Elems, girder2Elems, girder2Length, girder1Length, endLength, colCrossParam, colEndParam, listElem)
                    AddParam(colParamBottom, colCrossParam)
                    AddParam(colParamSide1, colCrossParam)
                    AddParam(colParamSide2, colCrossParam)
                End If
            End If

            Dim sideCrossArea As Double = 0
            If girderSides IsNot Nothing Then
                ' Indexes 0 and 1 are read, so girderSides must hold at least two blocks when it
                ' is not Nothing. Each side adds to sideSubArea, and both calls share
                ' sideCrossArea and subArea1 to subArea5.
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(0), xs, colInterSEZG, colInterStairsLanding, colParallelGirder, colParallelGirderParam, colParamSide1, colInterTYTGParam, colInterYX, colInterLJYParam, colInterYP, False, sideCrossArea, subArea1, subArea2, subArea3, subArea4, subArea5, listElem)
                sideSubArea += GetGirderSideSubModule(curEle, girderSides(1), xs, colInterSEZG, colInterStairsLanding, colParallelGirder, colParallelGirderParam, colParamSide2, colInterTYTGParam, colInterYX, colInterLJYParam, colInterYP, False, sideCrossArea, subArea1, subArea2, subArea3, subArea4, subArea5, listElem)
            End If
            If vBase Then
                ' Bottom-face deductions go into subArea4 only when vBase includes the bottom.
                subArea4 += GetGirderBottomSubArea(colInterLJY, colParamBottom, colInterSEZG, colParallelGirder, colParallelGirderParam, sideCrossArea, sideSubArea, listElem)
            End If
            ' The cross area found on the sides is added to both cross totals, so whichever
            ' formula runs subtracts it.
            crossArea += sideCrossArea
            crossArea2 += sideCrossArea

            Dim dAreaHP As Double = 0
            ' For a polygon girder, dAreaHP is measured on the faces found by
            ' GetPolygonGirderMBLength. It is added to the result, not subtracted.
            If isPolygonGirder Then
                dAreaHP = 0
                Dim mbLength As Double = 0
                Dim mbHeight As Double = 0
                Dim colPG As Collection = Nothing
                Dim mbFace As Face = Nothing
                Dim mbValue1 As Double = 0
                Dim mbValue2 As Double = 0
                Dim listPerSideFace As New List(Of Face)
                GetPolygonGirderMBLength(m_app, curEle, mbLength, 0, mbHeight, colPG, mbFace, mbValue1, mbValue2, listSideFace, listPerSideFace)
                Call GetPolygonGirderIntersectMouldArea2(curEle, isBRG, isNoBX, isBWZ, isCGBZ, isPolygonGirder, colPG,
                                                         ginterElem, vBase, mbFace, dAreaHP, listElem, countItem, False)
            End If

            If useNewMethod <> 0 Then
                If Not isAnGirder Then
                    ' The threshold is checked again at the net height, UpHeight minus
                    ' zcDownHeight minus thickLJY. If that height is not above it, formula and
                    ' result stay unset. GetAddfloor still receives zcHeight, so the board count
                    ' follows the gross height.
                    Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, UpHeight - zcDownHeight - thickLJY, CGCondition, ZJCCondition)
                    If UpHeight - zcDownHeight - thickLJY > CGCondition Then
                        If ZJCCondition > 0 Then
                            calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, jcGirderMouldCount) & "张加筋板"
                            calcResult.characteristic = characteristic + ",加筋板数量" & jcGirderMouldCount & ";"
                        End If
                        If vBase Then
                            calcResult.formula = "W=" & CTDbl(width / 1000) & ",H=" & CTDbl(height / 1000) & ",L=" & CTDbl(length / 1000) &
                                ",HJD=" & CTDbl(intersubLength / 1000) & ",CG=" & CTDbl(crossLength / 1000) &
                                ",CGA=" & CTDbl(crossArea / 1000 / 1000) & ",SS=" & CTDbl(sideSubArea / 1000 / 1000) &
                                ",A2=" & CTDbl(intersubArea2 / 1000 / 1000) & ",MF=" & CTDbl(minusField / 1000 / 1000) &
                                ",LR=" & CTDbl(lightRing / 1000 / 1000) & ",A1=" & CTDbl(intersubArea1 / 1000 / 1000) &
                                ",LRA=" & CTDbl(lightRingArea / 1000 / 1000) & ",MFV=" & CTDbl(minusFieldVArea / 1000 / 1000) &
                                ",MFA=" & CTDbl(minusFieldArea / 1000 / 1000) & ",CGE=" & CTDbl(crossExtraArea / 1000 / 1000) &
                                ",S1=" & CTDbl(subArea1 / 1000 / 1000) & ",S3=" & CTDbl(subArea3 / 1000 / 1000) &
                                ",S5=" & CTDbl(subArea5 / 1000 / 1000) & ",S2=" & CTDbl(subArea2 / 1000 / 1000) &
                                ",S4=" & CTDbl(subArea4 / 1000 / 1000) & ",HP=" & CTDbl(dAreaHP / 1000 / 1000)
                            ' The net area in mm² is divided by 10^6. For example, width 300,
                            ' height 600, length 6000, crossLength 300 and all other terms 0 give
                            ' 1500 × 5700 = 8,550,000 mm², which is 8.55 m².
                            calcResult.result = ((width + height * 2) * (length - crossLength - intersubLength) + dAreaHP + crossExtraArea - intersubArea2 - minusField - lightRing - intersubArea1 - lightRingArea - crossArea - sideSubArea - minusFieldVArea - minusFieldArea - subArea1 - subArea3 - subArea2 - subArea4 - subArea5) / 1000 / 1000
                        Else
                            calcResult.formula = "H=" & CTDbl(height / 1000) & ",L2=" & CTDbl(length / 1000) &
                                ",HJD=" & CTDbl(intersubLength / 1000) & ",CG=" & CTDbl(crossLength / 1000) &
                                ",CGA=" & CTDbl(crossArea / 1000 / 1000) & ",SS=" & CTDbl(sideSubArea / 1000 / 1000) &
                                ",A2=" & CTDbl(intersubArea2 / 1000 / 1000) & ",MF=" & CTDbl(minusField / 1000 / 1000) &
                                ",LR=" & CTDbl(lightRing / 1000 / 1000) & ",A1=" & CTDbl(intersubArea1 / 1000 / 1000) &
                                ",LRA=" & CTDbl(lightRingArea / 1000 / 1000) & ",MFV=" & CTDbl(minusFieldVArea / 1000 / 1000) &
                                ",MFA=" & CTDbl(minusFieldArea / 1000 / 1000) & ",CGE=" & CTDbl(crossExtraArea / 1000 / 1000) &
                                ",S1=" & CTDbl(subArea1 / 1000 / 1000) & ",S3=" & CTDbl(subArea3 / 1000 / 1000) &
                                ",S5=" & CTDbl(subArea5 / 1000 / 1000) & ",S2=" & CTDbl(subArea2 / 1000 / 1000) &
                                ",S4=" & CTDbl(subArea4 / 1000 / 1000) & ",HP=" & CTDbl(dAreaHP / 1000 / 1000)
                            ' This uses the same terms without the bottom width. subArea4 is still
                            ' subtracted here; without vBase it only holds what the side helpers
                            ' added.
                            calcResult.result = (height * 2 * (length - crossLength - intersubLength) + dAreaHP + crossExtraArea - intersubArea2 - minusField - lightRing - intersubArea1 - lightRingArea - crossArea - sideSubArea - minusFieldVArea - minusFieldArea - subArea1 - subArea3 - subArea2 - subArea4 - subArea5) / 1000 / 1000
                        End If
                        ' Same per-board multiplication as the early path, so a zero board count
                        ' gives a result of 0.
                        If cgSplitMethod.mode = "G" Then
                            calcResult.formula = "=" & calcResult.formula & "X" & jcGirderMouldCount
                            calcResult.result = calcResult.result * jcGirderMouldCount
                        End If
                    End If
                End If
            ElseIf Not isAnGirder Then
                Call GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, UpHeight - zcDownHeight - thickLJY, CGCondition, ZJCCondition)
                If UpHeight - zcDownHeight - thickLJY > CGCondition Then
                    If ZJCCondition > 0 Then
                        calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, cgAddFloorMethod.mode, jcGirderMouldCount) & "张加筋板"
                        calcResult.characteristic = characteristic + ",加筋板数量" & jcGirderMouldCount & ";"
                    End If
                    If vBase Then
                        calcResult.formula = "W=" & CTDbl(width / 1000) & ",H=" & CTDbl(height / 1000) & ",L=" & CTDbl(length / 1000) &
                            ",HJD=" & CTDbl(intersubLength / 1000) & ",G1=" & CTDbl(girder1Length / 1000) &
                            ",G2=" & CTDbl(girder2Length / 1000) &
                            ",CGA=" & CTDbl(crossArea2 / 1000 / 1000) & ",SS=" & CTDbl(sideSubArea / 1000 / 1000) &
                            ",A2=" & CTDbl(intersubArea2 / 1000 / 1000) & ",MF=" & CTDbl(minusField / 1000 / 1000) &
                            ",LR=" & CTDbl(lightRing / 1000 / 1000) & ",A1=" & CTDbl(intersubArea1 / 1000 / 1000) &
                            ",LRA=" & CTDbl(lightRingArea / 1000 / 1000) & ",MFV=" & CTDbl(minusFieldVArea / 1000 / 1000) &
                            ",MFA=" & CTDbl(minusFieldArea / 1000 / 1000) & ",CGE=" & CTDbl(crossExtraArea / 1000 / 1000) &
                            ",S1=" & CTDbl(subArea1 / 1000 / 1000) & ",S3=" & CTDbl(subArea3 / 1000 / 1000) &
                            ",S5=" & CTDbl(subArea5 / 1000 / 1000) & ",S2=" & CTDbl(subArea2 / 1000 / 1000) &
                            ",S4=" & CTDbl(subArea4 / 1000 / 1000) & ",HP=" & CTDbl(dAreaHP / 1000 / 1000)
                        calcResult.result = ((width + height * 2) * (length - girder1Length - girder2Length - intersubLength) + dAreaHP + crossExtraArea - intersubArea2 - minusField - lightRing - intersubArea1 - lightRingArea - crossArea2 - sideSubArea - minusFieldVArea - minusFieldArea - subArea1 - subArea3 - subArea2 - subArea4 - subArea5) / 1000 / 1000
                    Else
                        calcResult.formula = "H=" & CTDbl(height / 1000) & ",L2=" & CTDbl(length / 1000) &
                            ",HJD=" & CTDbl(intersubLength / 1000) & ",G1=" & CTDbl(girder1Length / 1000) &
                            ",G2=" & CTDbl(girder2Length / 1000) &
                            ",CGA=" & CTDbl(crossArea2 / 1000 / 1000) & ",SS=" & CTDbl(sideSubArea / 1000 / 1000) &
                            ",A2=" & CTDbl(intersubArea2 / 1000 / 1000) & ",MF=" & CTDbl(minusField / 1000 / 1000) &
                            ",LR=" & CTDbl(lightRing / 1000 / 1000) & ",A1=" & CTDbl(intersubArea1 / 1000 / 1000) &
                            ",LRA=" & CTDbl(lightRingArea / 1000 / 1000) & ",MFV=" & CTDbl(minusFieldVArea / 1000 / 1000) &
                            ",MFA=" & CTDbl(minusFieldArea / 1000 / 1000) & ",CGE=" & CTDbl(crossExtraArea / 1000 / 1000) &
                            ",S1=" & CTDbl(subArea1 / 1000 / 1000) & ",S3=" & CTDbl(subArea3 / 1000 / 1000) &
                            ",S5=" & CTDbl(subArea5 / 1000 / 1000) & ",S2=" & CTDbl(subArea2 / 1000 / 1000) &
                            ",S4=" & CTDbl(subArea4 / 1000 / 1000) & ",HP=" & CTDbl(dAreaHP / 1000 / 1000)
                        calcResult.result = (height * 2 * (length - girder1Length - girder2Length - intersubLength) + dAreaHP + crossExtraArea - intersubArea2 - minusField - lightRing - intersubArea1 - lightRingArea - crossArea2 - sideSubArea - minusFieldVArea - minusFieldArea - subArea1 - subArea3 - subArea2 - subArea4 - subArea5) / 1000 / 1000
                    End If
                    If cgSplitMethod.mode = "G" Then
                        calcResult.formula = "=" & calcResult.formula & "X" & jcGirderMouldCount
                        calcResult.result = calcResult.result * jcGirderMouldCount
                    End If
                End If
            End If
        End If

        ' Runs after both the below-threshold path and the full deduction path, reporting the
        ' elements gathered in listElem against the side faces.
        GetDedectionsCheckContent(listSideFace, listElem, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' The polygon flag is passed on so the side-face check matches the way the area was
        ' measured.
        GetSideFaceCheckContent(False, isPolygonGirder, Nothing, calcResult)
    End Sub

End Class
