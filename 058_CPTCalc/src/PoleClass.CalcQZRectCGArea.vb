' Works out the formwork-style side area of a rectangular pole for the part above a height
' threshold, for a Revit element. The method first exits early when the rule name and threshold
' don't call for a split. Otherwise it picks the neighbouring element collections that the rule
' list names and settles the threshold and extra-floor count. It then either hands off to
' CalcKJZSplitCGArea or computes the perimeter × height area minus overlaps. The overlaps come
' from the pole's solid faces when intersecting items exist, or from two overlap routines
' otherwise. Finally it writes the formula text and result into calcResult and runs the detection
' check.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports CptLib
Imports RevitLib
Imports RevitLib.RevitVersionClass
Imports btFy13pd5uf4WC4h18

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "情切部分矩形面面积计算"
    ''' <summary>
    ''' Takes the section width and depth (xVal, yVal), the total height zcHeight and the rule keys
    ''' in arrRule, and writes its output only through calcResult. The three CalcMethod arguments
    ''' choose how the area, the extra floors and the split are done. Intersection lookups use the
    ''' class field curEle, not elem; elem and cursolid are only handed on or cut.
    ''' </summary>
    Private Sub CalcQZRectCGArea(ByVal elem As Autodesk.Revit.DB.Element,
                                 ByVal cursolid As Autodesk.Revit.DB.Solid,
                                 ByVal curFaceArr As FaceArray,
                                 ByVal xVal As Double,
                                 ByVal yVal As Double,
                                 ByVal zcHeight As Double,
                                 ByVal zcUpHeight As Double,
                                 ByVal arrRule As ArrayList,
                                 ByVal CGAreaMethod As CalcMethod,
                                 ByVal CGAddFloorMethod As CalcMethod,
                                 ByVal CGSplitMethod As CalcMethod,
                                 ByVal mbGirderCondition As Double,
                                 ByVal colLJYParam As Microsoft.VisualBasic.Collection,
                                 ByRef calcResult As CalcResult,
                                 ByVal countItem As String, ByVal characteristic As String)
        ' Gathers, per component type, the collection of neighbouring elements whose contact with
        ' the pole is deducted; each field stays unset unless its rule key is present.
        Dim interElem As New PoleAreaInterElem
        Dim colInterKPole As Microsoft.VisualBasic.Collection
        Dim colInterQPole As Microsoft.VisualBasic.Collection
        Dim colInterGPole As Microsoft.VisualBasic.Collection
        ' Becomes True once any filtered intersection set or any of the YZYTB, YZKTB or YZLT
        ' collections is non-empty; it chooses the solid-face branch over the overlap-area branch.
        Dim IsHave As Boolean = False
        Dim colGirderJCL As Microsoft.VisualBasic.Collection = Nothing
        Dim colLJYList As Microsoft.VisualBasic.Collection = Nothing
        ' These five values receive the outputs of GetPoleModuleOverGirderAndBoardArea and are
        ' subtracted in the overlap branch; they stay zero on the other paths.
        Dim interPoleArea As Double = 0
        Dim boardOverLength As Double = 0
        Dim interAreaZM As Double = 0
        Dim interQJSD As Double = 0
        Dim interLJY As Double = 0
        ' Shared by every intersection routine below and finally read by
        ' GetDedectionsCheckContent, so it must be the same instance throughout.
        Dim colDetections As New Microsoft.VisualBasic.Collection
        ' Without the rule-name match and with a zero threshold there is nothing above the
        ' threshold to split. Only the detection check runs, against curEle rather than the face
        ' array used at the end.
        If PubModule.curCalcRuleName.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(12318)) = False AndAlso PubModule.CGCondition = 0 Then
            '门垛、护角的例外情况是“不区分高度”，这里先不考虑
            '-----------突破判断-----------------
            GetDedectionsCheckContent(curEle, colDetections, MemoryProperDataClass.CurType, countItem, calcResult)
            '-----------突破判断-----------------
            Exit Sub
        End If
        ' Counted height of the pole, taken as the class fields upheight minus zcDownHeight; both
        ' this and curJLCGCondition are later divided by 1000 for the formula.
        Dim curpoleDownHeight As Integer = upheight - zcDownHeight

        ' When a lower pillar is found under this one, the counted height is replaced by the
        ' difference of the absolute heights that GetPoleAbsoluteUDHeight returns.
        If IsHaveCTDownPiller(PubModule.m_doc, PubModule.m_app, curEle) Then
            Dim downPolerH As Integer = 0
            Dim UperHeight As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, curEle, downPolerH, UperHeight)


            curpoleDownHeight = downPolerH - UperHeight
        End If
        ' Area is split only when the total height exceeds the threshold and the area mode is not
        ' the excluded one. Otherwise calcResult is left as it is and only the final detection
        ' check runs.
        If zcHeight > PubModule.CGCondition AndAlso CGAreaMethod.mode <> kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
            Dim curJLCGCondition As Double = 0
            Dim PdCondition As Boolean = False
            ' In this mode nothing is subtracted from the height, so the whole pole is counted;
            ' PdCondition tells the overlap routines whether the threshold applies.
            If CGAreaMethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7304) Then
                curJLCGCondition = 0
                PdCondition = False
            Else
                curJLCGCondition = PubModule.CGCondition
                PdCondition = True
            End If

            ' Each rule key enables one component type. Types passed through
            ' FilterIntersectElement keep only the items that intersect curEle and set IsHave when
            ' any remain. The collections below that are assigned whole are not filtered and,
            ' apart from the last three, do not affect IsHave.
            If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not interElem.colInterZM Is Nothing AndAlso interElem.colInterZM.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not interElem.colInterZD Is Nothing AndAlso interElem.colInterZD.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                    interElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If Not interElem.colInterJSJ Is Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                        IsHave = True
                    End If
                End If
                ' The K-pole, G-pole and Q-pole sets stay Nothing unless their keys are present;
                ' they are merged into interElem.colInterPole just after.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7570)) Then
                    interElem.listInterRFQPole = colRFQPole
                    colInterKPole = colKPole
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(14850)) Then
                    colInterGPole = colGPole
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7582)) Then
                    colInterQPole = colQPole
                End If
                ' Merges the selected pole sets into colInterPole; the second call adds the Q
                ' poles alone.
                AddTwoCollection(colInterKPole, colInterGPole, interElem.colInterPole)
                AddTwoCollection(colInterQPole, Nothing, interElem.colInterPole)
                ' When this key is present, colInterPole is replaced by the full pole collection,
                ' so the merged sets above are discarded.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                    interElem.colInterPole = colPole
                    interElem.listInterRFQPole = colRFQPole
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                    interElem.colInterTWall = colTwall
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                End If
                ' Must run after both the girder and the JCL sets are chosen; the combined set is
                ' what the overlap branch and CalcKJZSplitCGArea receive as girders.
                AddTwoCollection(interElem.colInterGirder, interElem.colInterJCL, colGirderJCL)
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                    interElem.colInterBoard = colFloor
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                    interElem.colInterStairsLanding = colStairsLanding
                End If
                ' colLJYList is left Nothing unless this key is present, so the overlap routine
                ' and the split routine then get no LJY parameters.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                    colLJYList = colLJYParam
                    interElem.colInterLJY = colLJY
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                    interElem.colInterYZL = colYZL
                End If
                ' Both this key and the next one copy into the same colInterYZQ, so when both are
                ' present the second copy goes into the set that already holds the first.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                    interElem.colInterYZB = colYZB
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                    interElem.colInterYZYTB = colYZYTB
                    If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                    interElem.colInterYZKTB = colYZKTB
                    If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                        IsHave = True
                    End If
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                    interElem.colInterYZLT = colYZLT
                    If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                        IsHave = True
                    End If
                End If

            End If

            ' Records the total height in the remark when pole counts are taken by height.
            If isPoleAmountByHeight = True Then
                calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
            End If

            ' Runs before the ZJCCondition test and the plane cut, which read
            ' PubModule.CGCondition and ZJCCondition after this call.
            GetJLCGZJCCondition(PubModule.JLCGConditions,
                                PubModule.JLZJCConditions,
                                zcHeight, PubModule.CGCondition,
                                PubModule.ZJCCondition)


            ' Starts at 0 and is passed to GetAddfloor only when ZJCCondition is positive. Its
            ' value then appears in the characteristic text and is used as the final multiplier in
            ' split mode.
            Dim addFloorNums As Integer = 0

            If PubModule.ZJCCondition > 0 Then
                calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, CGAddFloorMethod.mode, addFloorNums) & kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                calcResult.characteristic = characteristic & kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & addFloorNums & kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
            End If
            '-----------------修改面积计算规则 20190702 20200222-------------
            If CGAreaMethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(15552) Then
                ' This mode hands the whole calculation to CalcKJZSplitCGArea and returns at once,
                ' so the formula, result and final detection check below are skipped here.
                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, IsHave, interElem,
                                 CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, Nothing,
                                 mbGirderCondition, colLJYList, colGirderJCL)
                Exit Sub
            End If
            '-----------------修改面积计算规则 20190702 20200222-------------
            If IsHave OrElse isGenericModel Then

                Dim cursolid1 As Solid = cursolid
                Dim curFaceArrNew As FaceArray = curFaceArr
                ' The cut plane faces +Z at the pole bottom plus the threshold, divided by 304.8
                ' to turn millimetres into Revit's internal feet. CutWithHalfSpace keeps the part
                ' on the normal's side, so only the solid above the threshold remains. The faces
                ' are then rebuilt from that solid.
                If CGAreaMethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                    Dim plane1 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                    cursolid1 = BooleanOperationsUtils.CutWithHalfSpace(cursolid, plane1)
                    curFaceArrNew = GetPoleMoudle(cursolid1)
                End If

                ' Measures, per component type, the pole face area covered by the intersecting
                ' items; each module value is subtracted as is, without the /1000/1000 scaling
                ' used for the gross term.
                Dim curPole As PoleModuleInfo = GetPoleSubArea(cursolid1, curFaceArrNew, True, interElem, colDetections, countItem)
                ' The formula text lists the same terms, in the same order, as the result below,
                ' so a term added to one must be added to the other.
                calcResult.formula = (kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) & CTDbl(xVal / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(yVal / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27898) & CTDbl((curpoleDownHeight / 1000)) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(curJLCGCondition / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) & CTDbl(curPole.InterYZZModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(curPole.InterYZLModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(curPole.InterYZQModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(curPole.InterYZNEQModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(curPole.InterYZBModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(curPole.InterYZYTBModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(curPole.InterYZKTBModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(curPole.InterYZLTModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(curPole.InterMTJModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(curPole.InterDLJCModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(curPole.InterZDModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(curPole.InterJSJModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(curPole.InterJCLModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(curPole.InterTXJCModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(curPole.InterSBJCModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(curPole.InterZMModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(curPole.InterPoleModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(curPole.InterTWallModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(curPole.InterGirderModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(curPole.InterRFQGirderModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(curPole.InterBoardModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13718) & CTDbl(curPole.InterStairsLandingModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) & CTDbl(curPole.InterMCDModule) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(11486) & CTDbl(curPole.InterLJYModule))

                ' Gross area is perimeter × counted height. For example, with xVal 500, yVal 600,
                ' height 4500 and threshold 3600, it is 1100 × 2 × 900 / 1,000,000 = 1.98 before
                ' the module deductions.
                calcResult.result =
                     (xVal + yVal) * 2 * (curpoleDownHeight - curJLCGCondition) / 1000 / 1000 -
                    (curPole.InterYZZModule + curPole.InterYZLModule + curPole.InterYZQModule +
                    curPole.InterYZNEQModule + curPole.InterYZBModule + curPole.InterYZYTBModule +
                    curPole.InterYZKTBModule + curPole.InterYZLTModule + curPole.InterMTJModule + curPole.InterDLJCModule +
                    curPole.InterZDModule + curPole.InterJSJModule + curPole.InterJCLModule +
                    curPole.InterTXJCModule + curPole.InterSBJCModule + curPole.InterZMModule +
                    curPole.InterPoleModule + curPole.InterTWallModule +
                    curPole.InterGirderModule + curPole.InterRFQGirderModule + curPole.InterBoardModule +
                    curPole.InterStairsLandingModule + curPole.InterMCDModule + curPole.InterLJYModule)

            Else


                ' Without intersecting solids, deductions are measured as overlap areas in the
                ' same squared units as the gross term. They are declared at zero and passed to
                ' the two overlap routines.
                Dim totInterTwallArea As Double = 0
                Dim interYZPoleArea As Double = 0
                Dim colInterPJK As List(Of CptLib.OverObjClass) = Nothing
                Dim totalIntersolidArea As Double = 0
                Dim colLJYArea As Double = 0
                Dim totDLJCIntersolidArea As Double = 0
                Dim interYZBArea As Double = 0
                Dim intersolidArea As Double = 0
                Dim interYZKTBArea As Double = 0

                ' Covers walls, poles, YZ columns, beams, slabs and walls. colInterPJK,
                ' PdCondition and colDetections are passed on to the girder and board routine, so
                ' this call must come first.
                totInterTwallArea = GetPoleModuleOverWallPoleArea(
                                                        curEle,
                                                        interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterYZQ,
                                                        interElem.colInterTWall, interElem.colInterPole,
                                                        interElem.listInterRFQPole, Nothing,
                                                        False, False, Nothing,
                                                        PdCondition, PubModule.CGCondition,
                                                        colInterPJK,
                                                        totalIntersolidArea, colLJYArea, totDLJCIntersolidArea,
                                                        interYZPoleArea, interYZKTBArea,
                                                        colDetections, intersolidArea, interElem.colInterYZB, interYZBArea)
                Dim totInterGirderPole As Double = 0
                Dim overObjList As List(Of CptLib.OverObjClass) = Nothing
                ' Girders here are the merged girder and JCL set, checked against
                ' mbGirderCondition; the results fill interAreaZM, interPoleArea,
                ' totInterGirderPole, interQJSD, boardOverLength and interLJY.
                GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, interElem.colInterBoard,
                                                    colGirderJCL,
                                                interElem.listInterRFQGirder,
                                                interElem.colInterStairsLanding,
                                                False, False, PdCondition,
                                                PubModule.CGCondition,
                                                colInterPJK, colLJYList,
                                                overObjList, interAreaZM,
                                                interPoleArea, totInterGirderPole,
                                                interQJSD, boardOverLength,
                                                interLJY, colDetections)

                ' Every overlap value is divided by 1000 twice, so the text shows the same units
                ' as the result.
                calcResult.formula = (kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) & CTDbl(xVal / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(yVal / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27898) & CTDbl((curpoleDownHeight / 1000)) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(curJLCGCondition / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) & CTDbl(totalIntersolidArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(colLJYArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(totDLJCIntersolidArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(interYZBArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(intersolidArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(interYZPoleArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27826) & CTDbl(interYZKTBArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(totInterTwallArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(interPoleArea / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(totInterGirderPole / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13736) & CTDbl(boardOverLength / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(interAreaZM / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(interQJSD / 1000 / 1000) &
                    kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(interLJY / 1000 / 1000))

                ' All terms are subtracted before the single division. For example, gross 1100 × 2
                ' × 900 = 1,980,000 minus 180,000 of overlaps gives 1.8.
                calcResult.result =
                    ((xVal + yVal) * 2 * (curpoleDownHeight - curJLCGCondition) - totalIntersolidArea - colLJYArea - totDLJCIntersolidArea -
                    interYZBArea - intersolidArea - interYZPoleArea -
                    interYZKTBArea - totInterTwallArea -
                    interPoleArea - boardOverLength - interAreaZM -
                    interQJSD - interLJY - totInterGirderPole) / 1000 / 1000
            End If
            ' The same key that picks the half-space cut picks the split here. The formula is
            ' wrapped and the result multiplied by addFloorNums, so 1.8 with 2 extra floors
            ' becomes 3.6.
            If CGSplitMethod.mode = kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & addFloorNums
                calcResult.result *= addFloorNums
            End If
        End If
        ' Reached after both branches and when the height test fails, but not after the early exit
        ' or the CalcKJZSplitCGArea hand-off. It checks the original, uncut face array.
        GetDedectionsCheckContent(curFaceArr, colDetections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region


End Class
