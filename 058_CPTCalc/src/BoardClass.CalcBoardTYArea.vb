' Computes the formwork-style area of a board element and writes a readable deduction formula and
' a numeric result into calcResult. The selected rule codes in arrRule first decide which
' class-level element collections are copied into a BoardInterElem and which flags are set. The
' standard path then takes a base area in square-millimetre-scale units and subtracts intersection
' areas from CalcGirderAndTWallArea, GetBoardHoleArea and GetBoardOverAreaByEntity. Every other
' case subtracts module values from GetIntersectModule taken over the bottom faces. colTdlnk is
' shared by all these calls and is handed to the final deduction check.
Imports CadLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.UI.Selection
Imports Func
Imports CommonLib
Imports Autodesk.Revit.ApplicationServices
Imports BaseControlLib.MessageShow
Imports BaseControlLib


Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads class state such as curEle, CurGraphy, Ply and the col* element collections. It writes
    ''' Ply for roofs, so later callers see the roof thickness in metres.
    ''' </summary>
    Sub CalcBoardTYArea(curSolid As Solid, holeSolid As Solid, area As Double, tempAreastr As String, vol As Double, len As Double,
                        isStander As Boolean, xs As Double, IsMultiDraw As Boolean,
                        bottomArea As Double, listBottomFace As List(Of Face), sideArea As String, listSideFace As List(Of Face),
                        holeSideArea As String, listHoleSideFace As List(Of Face),
                        slabSolid As Solid, slabBottomArea As String, listSlabBottomFace As List(Of Face), slabSideArea As String, listSlabSideFace As List(Of Face),
                        arrRule As ArrayList, colEndCrossGirder As Collection,
                        colJSJParam As Collection, colJSJHoleParam As Collection, colDGParam As Collection, mbPoleCondition As Double, mbHoleCondition As Double,
                        ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Gathers every intersection collection chosen by the rules, so that both calculation
        ' paths and GetIntersectModule see the same set.
        Dim resultInter As New BoardInterElem

        ' Set when any rule-selected collection of this kind is non-empty; that forces the
        ' module-based path even for standard boards.
        Dim isCollectionZM As Boolean = False
        Dim colKP As Collection = Nothing
        Dim colQP As Collection = Nothing

        Dim colLG As Collection = Nothing
        Dim colCG As Collection = Nothing
        Dim colKG As Collection = Nothing
        Dim colDG1 As Collection = Nothing


        Dim isPole As Boolean = False
        Dim isHole As Boolean = False
        Dim isHoleGirder As Boolean = False

        ' Defaults to the hole parameters and is switched to colJSJParam only when rule 7602 is
        ' selected.
        Dim colJSJ1 As Collection = colJSJHoleParam
        Dim colDGParam1 As Collection = Nothing
        Dim colTdlnk As New Collection

        Dim isJSJHole As Boolean = False
        ' 选择后判定
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("16") Then
                colKP = colKPole
            End If
            If arrRule.Contains("17") Then
                colQP = colQPole
            End If
            If arrRule.Contains("10960") Then
                ' Only elements of colZM that FilterIntersectElement keeps for curEle are stored,
                ' unlike the other rules, which store the whole collection.
                resultInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If resultInter.colInterZM IsNot Nothing AndAlso resultInter.colInterZM.Count > 0 Then
                    isCollectionZM = True
                End If
            End If

            If arrRule.Contains("8316") Then
                resultInter.colInterHJD = colHJD
            End If

            If arrRule.Contains("29") Then
                resultInter.colInterBoard = colFloor
                resultInter.colInterBoard1 = colCrossBoard1
                resultInter.colInterBoard2 = colCrossBoard2
            End If

            If arrRule.Contains("16078") Then
                isHole = True
                resultInter.holeSolid = holeSolid
            End If

            If arrRule.Contains("28") Then
                resultInter.colInterTWall = colTwall
            End If
            ' Each girder rule also sets isHoleGirder; without one of them the girder deduction is
            ' zeroed after CalcGirderAndTWallArea.
            If arrRule.Contains("18") Then
                colLG = colLGirder
                isHoleGirder = True
            End If
            If arrRule.Contains("60") Then
                colCG = colCGirder
                isHoleGirder = True
            End If
            If arrRule.Contains("64") Then
                colKG = colKGirder
                isHoleGirder = True
            End If
            If arrRule.Contains("13740") Then
                colDG1 = colDGirder
                isHoleGirder = True
            End If

            If arrRule.Contains("14") Then
                isPole = True
            End If
            If arrRule.Contains("4609") Then
            End If

            If arrRule.Contains("22") Then
                resultInter.colInterLJY = colLJY
            End If

            '结算减结算孔
            If arrRule.Contains("7602") Then
                isJSJHole = True
                resultInter.colInterJsj = colJSJ
                colJSJ1 = colJSJParam
            End If
            '垫沟
            If arrRule.Contains("36") Then
                resultInter.colInterDG = colDG
                colDGParam1 = colDGParam
            End If
            ' The pole and girder parts picked above are combined here with AddTwoCollection, so
            ' this must run after all their rule checks; colInterGirder is the target of two
            ' calls.
            AddTwoCollection(colKP, colQP, resultInter.colInterPole)
            AddTwoCollection(colLG, colCG, resultInter.colInterGirder)
            AddTwoCollection(colKG, colDG1, resultInter.colInterGirder)

            If arrRule.Contains("38") Then
                resultInter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("34") Then
                resultInter.colInterYZL = colYZL
            End If
            If arrRule.Contains("32") Then
                ' Rules 32 and -13 both feed colInterYZQ, from colYZQ and colYZNEQ respectively.
                CopyCollection(colYZQ, resultInter.colInterYZQ)
            End If
            If arrRule.Contains("-13") Then
                CopyCollection(colYZNEQ, resultInter.colInterYZQ)
            End If
            If arrRule.Contains("35") Then
                resultInter.colInterYZB = colYZB
            End If

            If arrRule.Contains("37") Then
                resultInter.colInterYZYTB = colYZYTB
                If (resultInter.colInterYZYTB IsNot Nothing AndAlso resultInter.colInterYZYTB.Count > 0) Then
                    isCollectionZM = True
                End If
            End If

            If arrRule.Contains("69") Then
                resultInter.colInterYZKTB = colYZKTB
                If (resultInter.colInterYZKTB IsNot Nothing AndAlso resultInter.colInterYZKTB.Count > 0) Then
                    isCollectionZM = True
                End If
            End If
            If arrRule.Contains("71") Then
                resultInter.colInterYZLT = colYZLT
                If (resultInter.colInterYZLT IsNot Nothing AndAlso resultInter.colInterYZLT.Count > 0) Then
                    isCollectionZM = True
                End If
            End If

        End If

        ' The intersection-area path runs only for a standard board with no flagged collection and
        ' a factor of 1 within 0.0001; for example xs = 1.00005 passes, while xs = 1.001 falls
        ' through to the module path.
        If isStander AndAlso Not isCollectionZM AndAlso Math.Abs(xs - 1) < 0.0001 Then
            Dim colHoleIntersect As Collection = Nothing
            Dim colGeriderOrTWallIntersect As Collection = Nothing
            Dim interPoleArea As Double = 0
            Dim interGirderArea As Double = 0
            Dim interJSJArea As Double = 0
            Dim interDGArea As Double = 0

            Dim interGirderOrTWallArea As Double = 0
            Dim interLJYArea As Double = 0
            Dim interSlabEdgeArea As Double = 0

            Dim interYZZArea As Double = 0
            Dim interYZLArea As Double = 0
            Dim interYZQArea As Double = 0
            Dim interYZNEQArea As Double = 0
            Dim interYZBArea As Double = 0

            Dim interHoleDGOrZMArea As Integer = 0
            Dim interHoleDGOrZMAreaHeight As Double = 0
            Dim interhjdArea As Double = 0
            Dim tempAreastr1 As String = ""

            ' With the hole rule, colHoleIntersect, tempAreastr1 and holeHeight are handed to
            ' GetBoardHoleArea and read afterwards; the returned area is stored in an Integer.
            If isHole Then
                tempAreastr1 = ""
                Dim holeHeight As Double = 0
                interHoleDGOrZMArea = GetBoardHoleArea(PubModule.m_doc, PubModule.m_app, curEle, 0, CurGraphy, colHoleIntersect, tempAreastr1, holeHeight)
                ' Hole height times the board thickness is added back to the result at the end, as
                ' a side area of the hole.
                interHoleDGOrZMAreaHeight = CTDbl(holeHeight * Ply)
            End If

            ' mbPoleCondition is multiplied by 1000 twice to put it in the same units as the
            ' intersection areas this call fills.
            CalcGirderAndTWallArea(resultInter.colInterYZL, resultInter.colInterPole, resultInter.colInterHJD, resultInter.colInterGirder, resultInter.colInterTWall, resultInter.colInterLJY, resultInter.colInterSlabEdge, colJSJ1, colDGParam1, isHoleGirder, colHoleIntersect,
            xs, colEndCrossGirder, mbPoleCondition * 1000 * 1000, interYZLArea, interPoleArea, interhjdArea,
            interGirderArea, interGirderOrTWallArea, interLJYArea, interSlabEdgeArea, interJSJArea, interDGArea, colGeriderOrTWallIntersect, colTdlnk,
             interYZQArea, resultInter.colInterYZQ, interYZBArea, resultInter.colInterYZB, interYZNEQArea, interYZZArea, resultInter.colInterYZZ)
            If Not isHoleGirder OrElse resultInter.colInterGirder.Count = 0 Then
                interGirderArea = 0
            End If
            Dim addallCollection As Collection = Nothing
            ' Hole and girder or wall intersections are merged so GetBoardOverAreaByEntity can
            ' take both into account.
            AddTwoCollection(colHoleIntersect, colGeriderOrTWallIntersect, addallCollection)

            ' Without rule 7602 the pit area is folded into the hole area and its own term is
            ' cleared, so it still shows in the total only when the hole rule keeps that area
            ' below.
            If Not isJSJHole Then
                interHoleDGOrZMArea = interHoleDGOrZMArea + interJSJArea
                interJSJArea = 0
            End If

            ' Without the hole rule, the hole area is dropped, including any pit area merged into
            ' it just above.
            If Not isHole Then
                interHoleDGOrZMArea = 0
            End If

            ' Module deductions along the hole side faces are added only when poles are selected
            ' and the hole exceeds the threshold; with mbHoleCondition = 0.5 the hole area must be
            ' above 500000.
            If isPole And interHoleDGOrZMArea > mbHoleCondition * 1000 * 1000 Then
                Dim resultModuleInfo_hole As BoardClass.BoardModuleInfo = Nothing
                '比较孔截面之前计算，之后计算截面-孔
                resultModuleInfo_hole = GetIntersectModule(curEle, listHoleSideFace,
                                                                                resultInter, colTdlnk, countItem)

                ' Module values are multiplied by 1000 twice so they add to areas held in the
                ' smaller unit.
                interYZZArea += resultModuleInfo_hole.interYZZModule * 1000 * 1000
                interYZLArea += resultModuleInfo_hole.interYZLModule * 1000 * 1000
                interYZQArea += resultModuleInfo_hole.interYZQModule * 1000 * 1000
                interYZNEQArea += resultModuleInfo_hole.interYZNEQModule * 1000 * 1000
                interYZBArea += resultModuleInfo_hole.interYZBModule * 1000 * 1000
                interPoleArea += resultModuleInfo_hole.interPoleModule * 1000 * 1000
                interhjdArea += resultModuleInfo_hole.interHJDModule * 1000 * 1000
                interJSJArea += resultModuleInfo_hole.interJSJModule * 1000 * 1000
                interDGArea += resultModuleInfo_hole.interDGModule * 1000 * 1000
                interGirderArea += resultModuleInfo_hole.interGirderModule * 1000 * 1000
                interGirderOrTWallArea += resultModuleInfo_hole.interTWallModule * 1000 * 1000
                interLJYArea += resultModuleInfo_hole.interLJYModule * 1000 * 1000
                interSlabEdgeArea += resultModuleInfo_hole.interSlabEdgeModule * 1000 * 1000

            End If

            ' Without rule 14 the hole text and the hole height add-back are both cleared.
            If Not isPole Then
                tempAreastr1 = ""
                interHoleDGOrZMAreaHeight = 0
            End If

            Dim actOver As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, resultInter.colInterBoard, addallCollection, False,
                                                                 0, Nothing, colTdlnk)

            ' isOutWall marks that calcResult has already been filled by a direct area, so the
            ' deduction formula below is skipped.
            Dim isOutWall As Boolean = False
            If Not TypeOf (curEle) Is Floor Then
                isOutWall = True
                If TypeOf (curEle) Is FootPrintRoof OrElse TypeOf (curEle) Is ExtrusionRoof Then
                    ' Roof thickness is read in feet and converted to metres, and the result is
                    ' volume divided by that thickness; a zero thickness gives 0.
                    Ply = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                    Dim resultRoofTemp As Double = CDbl(IIf(Ply = 0, 0, vol / Ply))
                    calcResult.formula = "面积" + CTDbl(resultRoofTemp)
                    calcResult.result = resultRoofTemp
                Else
                    ' Any element that is neither a floor nor one of these roofs uses the whole
                    ' surface area of its extracted solid, converted from square feet to square
                    ' metres.
                    Dim resultExtraSolid As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                    calcResult.formula = "面积" + CTDbl(resultExtraSolid)
                    calcResult.result = resultExtraSolid
                End If
            End If

            If TypeOf (curEle) Is Floor Then
                If IsMultiDraw Then
                    ' A floor drawn in several parts takes its computed host area from Revit,
                    ' converted from square feet.
                    Dim resultMultiDrawBoard As Double = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                    calcResult.formula = "面积" + CTDbl(resultMultiDrawBoard)
                    calcResult.result = resultMultiDrawBoard
                    isOutWall = True
                End If
            End If

            If Not isOutWall Then
                ' Each deduction is shown divided by 1000 twice; the hole term is hole area plus
                ' any merged pit area, and tempAreastr1 adds the hole description when it is still
                ' set.
                calcResult.formula = "底面积" + tempAreastr + "-洞" & CTDbl(interHoleDGOrZMArea / 1000 / 1000) + "-相交孔" & CTDbl(actOver / 1000 / 1000) _
                + "-圈梁" + CTDbl(interYZZArea / 1000 / 1000) + "-二处梁" + CTDbl(interYZLArea / 1000 / 1000) _
                + "-压型梁" + CTDbl(interYZQArea / 1000 / 1000) + "-压型内弯梁" + CTDbl(interYZNEQArea / 1000 / 1000) _
                 + "-梯步" + CTDbl(interYZBArea / 1000 / 1000) _
                 + "-柱墩" + CTDbl(interPoleArea / 1000 / 1000) _
                + "-承台梁" + CTDbl(interhjdArea / 1000 / 1000) _
                  + "-深基坑集水井" + CTDbl(interJSJArea / 1000 / 1000) _
                + "-深基坑垫沟" + CTDbl(interDGArea / 1000 / 1000) _
                 + "-梁" + CTDbl(interGirderArea / 1000 / 1000) _
                 + "-梁及墙" + CTDbl(interGirderOrTWallArea / 1000 / 1000) _
                 + "-二处梁" + CTDbl(interLJYArea / 1000 / 1000) _
                  + "-边缘模块" + CTDbl(interSlabEdgeArea / 1000 / 1000) + tempAreastr1

                ' For example, area 10,000,000, a hole of 500,000, a girder of 1,000,000, an
                ' overlap of 0 and a hole side of 200,000 give (10,000,000 - 500,000 - 1,000,000 +
                ' 200,000) / 1,000,000 = 8.7.
                calcResult.result = (area - interYZZArea - interYZLArea - interYZQArea - interYZNEQArea - interYZBArea - interHoleDGOrZMArea - interhjdArea - interPoleArea - interGirderArea - actOver - interGirderOrTWallArea - interJSJArea - interSlabEdgeArea - interDGArea + interHoleDGOrZMAreaHeight) / 1000 / 1000
            End If
        Else
            ' Runs for non-standard boards, flagged collections or a factor other than 1.
            ' Deductions come from GetIntersectModule over the bottom faces of curSolid.
            Dim listAllFace As New List(Of Face)
            listAllFace.AddRange(listBottomFace)
            Dim resultModuleInfo As BoardClass.BoardModuleInfo = Nothing
            resultModuleInfo = GetIntersectModule(curSolid, listAllFace,
                                                                                resultInter, colTdlnk, countItem)

            ' '扣除洞的处理
            If resultModuleInfo.interHoleModule < mbHoleCondition Then
                resultModuleInfo.interHoleModule = 0
            End If
            ' A standard board starts from area converted by 1000 twice; any other board starts
            ' from bottomArea as given.
            If isStander Then
                calcResult.formula = "底面积" + tempAreastr
                calcResult.result = area / 1000 / 1000
            Else
                calcResult.formula = "楼板体积" & CTDbl(bottomArea)
                calcResult.result = bottomArea
            End If

            ' The labels follow the same order as the subtraction below, so the shown formula
            ' matches the number.
            calcResult.formula += "-圈梁" + CTDbl(resultModuleInfo.interYZZModule) _
                        + "-二处梁" + CTDbl(resultModuleInfo.interYZLModule) _
                        + "-压型梁" + CTDbl(resultModuleInfo.interYZQModule) _
                        + "-压型内弯梁" + CTDbl(resultModuleInfo.interYZNEQModule) _
                        + "-梯步" + CTDbl(resultModuleInfo.interYZBModule) _
                        + "-梯板" + CTDbl(resultModuleInfo.interYZYTBModule) _
                        + "-坡道" + CTDbl(resultModuleInfo.interYZKTBModule) _
                        + "-螺旋坡道" + CTDbl(resultModuleInfo.interYZLTModule) _
                        + "-超薄模块" + CTDbl(resultModuleInfo.interZMModule) _
                        + "-柱墩" + CTDbl(resultModuleInfo.interPoleModule) _
                        + "-承台梁" + CTDbl(resultModuleInfo.interHJDModule) _
                        + "-墙" + CTDbl(resultModuleInfo.interTWallModule) _
                        + "-主梁及圈梁" + CTDbl(resultModuleInfo.interGirderModule) _
                        + "-深基坑集水井" + CTDbl(resultModuleInfo.interJSJModule) _
                        + "-深基坑垫沟" + CTDbl(resultModuleInfo.interDGModule) _
                        + "-二处梁" + CTDbl(resultModuleInfo.interLJYModule) _
                        + "-边缘模块" + CTDbl(resultModuleInfo.interSlabEdgeModule) _
                        + "-板" + CTDbl(resultModuleInfo.interBoardModule) _
                        + "-洞" + CTDbl(resultModuleInfo.interHoleModule)


            ' All nineteen module values are subtracted from the base at once.
            calcResult.result -= (resultModuleInfo.interYZZModule + resultModuleInfo.interYZLModule + resultModuleInfo.interYZQModule + resultModuleInfo.interYZNEQModule + resultModuleInfo.interYZBModule + resultModuleInfo.interYZYTBModule + resultModuleInfo.interYZKTBModule + resultModuleInfo.interYZLTModule + resultModuleInfo.interZMModule + resultModuleInfo.interPoleModule + resultModuleInfo.interHJDModule + resultModuleInfo.interTWallModule + resultModuleInfo.interGirderModule + resultModuleInfo.interJSJModule + resultModuleInfo.interDGModule + resultModuleInfo.interLJYModule + resultModuleInfo.interSlabEdgeModule + resultModuleInfo.interBoardModule + resultModuleInfo.interHoleModule)

        End If

        '校验
        GetDedectionsCheckContent(listBottomFace, colTdlnk, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
