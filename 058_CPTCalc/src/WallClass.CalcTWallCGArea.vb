' Computes a wall's "CG" area into calcResult according to the mode in cgAreaMethod. The rule
' strings in arrRule first decide which candidate element collections go into a TWallInterElem and
' which module flags are set, and whether an intersection counts as found. After that the method
' either stops early, hands the whole job to CalcSTWallSplitCGArea for 方式四, or works the area out
' itself. In that last case, rectangular walls with no intersections gather lengths and deduction
' areas for each side from wallSideObjs. Otherwise Revit faces from colFace and colDtFace are
' measured and GetTQIntersectArea supplies the per-category deductions. Class fields such as
' curEle, isRectWall, height, ply and wallSideFlag, plus PubModule.CGCondition and ZJCCondition,
' are read along the way, and element ids to be checked build up in check3DWallBoardid.
Imports Autodesk.Revit.DB
Imports BaseControlLib.text
Imports CadLib
Imports CadLib.CAD
Imports CadLib.Graphics2D
Imports CptLib
Imports ElevationLib
Imports Func
Imports RevitLib.RevitVersionClass
Imports System.Drawing.Drawing2D
Imports System.Windows
Imports EwEventArgs = AxEWDRAWLib._DEWDrawEvents_SendMessageEvent
Imports ROI = System.Windows
Imports Graphics2DLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '' args: colFace 需要定位的构造面，curSolid 当前构件实体，wallSideObjs 侧面信息，boardPly 楼板厚度
    Private Sub CalcTWallCGArea(colFace As List(Of Face),
                                colDtFace As List(Of Face),
                                curSolid As Solid,
                                wallSideObjs As Collection,
                                boardPly As Double,
                                zcHeight As Double,
                                zcUpHeight As Double,
                                zcDownHeight As Double, arrRule As ArrayList,
                                colTWall1 As Collection,
                                colTWall2 As Collection,
                                colGirder1 As Collection,
                                colGirder2 As Collection,
                                colFloor1 As Collection,
                                colFloor2 As Collection,
                                colYXParam As Collection, colLJYParam As Collection,
                                girderHeight As Double, colGirderBoard3DCheckId As Collection,
                                onlyGirderHeight As Double, colGirder3DCheckId As Collection,
                                isHaveGirder As Boolean, rfqGirderVol As Double, doorWindowHoleArea As Double, doorWindowArea As Double,
                                dtjbDoorWindowArea As Double, wallPlyArea As Double, doorWindowTempletArea As Double,
                                colMCD3DCheckId As Collection, colMCDCG3DCheckId As Collection,
                                isAreaUltra As Boolean, AreaCGCondition As Double,
                                cgAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, cgSplitMethod As CalcMethod,
                                ByRef calcResult As CalcResult, countItem As String, characteristic As String)

        '' 如果是第一种方式，不做任何处理
        If cgAreaMethod.mode <> "方式一" Then
            ' Both Integers start at zero and are handed to GetWallAbsoluteUDHeight together with
            ' curEle. Only what that call leaves in them is used below, and only xcDownHeight is
            ' read afterwards.
            Dim xcDownHeight As Integer = 0 '' 下层楼板标高
            Dim xcUpHeight As Integer = 0 '' 上层楼板标高
            ' This call has to run before doorWindowBottomDisToZc is computed, because that value
            ' is derived from xcDownHeight.
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, xcDownHeight,
                                                               xcUpHeight)
            ' This is the vertical span from zcDownHeight up to the wall's absolute lower height.
            ' Assigning the Double difference to an Integer rounds it; for example 3000 - 0.4
            ' gives 3000. The span drives the early exit below and is the height factor in the
            ' rectangular-wall result.
            Dim doorWindowBottomDisToZc As Integer = xcDownHeight - zcDownHeight
            ' Collects every intersecting or candidate collection chosen by the rules. It is
            ' passed whole to CalcSTWallSplitCGArea and GetTQIntersectArea, and its individual
            ' members are passed to the side-area helpers.
            Dim interElem As New TWallInterElem
            '' 获取交集查找的构件
            Dim isFindInterElem As Boolean = False '' 是否经查找到相交的构件
            ' Set only by the 与门垛相交 rule. It later enables CalcDTLen and the top-face area, and
            ' when it stays False, dtLen, zlArea2 and rfqPoleFaceArea are forced to zero.
            Dim isJCLookTable As Boolean = False
            Dim interKPole As Collection = Nothing
            Dim interQPole As Collection = Nothing
            Dim interAllPole As Collection = Nothing
            Dim interGPole As Collection = Nothing
            ' Stays Nothing unless the 与翻墙面相交 rule is present. In that case it holds the class's
            ' colTwall collection and is passed to the side-area, top-length and GetJBLen helpers.
            Dim zjcColTWall As Collection = Nothing '' 翻墙面时该墙的集合
            Dim wallFloor1 As Collection = Nothing
            Dim wallFloor2 As Collection = Nothing
            ' These module flags are only ever switched on, never off, by the matching rule
            ' strings below. Several of them can be True at the same time when arrRule lists
            ' several rules.
            Dim isGirderModule As Boolean = False
            Dim isGirderCGModule As Boolean = False
            Dim isGirderAndCGModule As Boolean = False
            Dim isFloorBoardModule As Boolean = False
            Dim isLBModule As Boolean = False
            Dim dtjbDoorWindowHight As Double = 0   '' 门洞相连板算的门窗洞口
            Dim boardFloor1 As Collection = Nothing
            Dim boardFloor2 As Collection = Nothing
            Dim interMC As Collection = Nothing
            Dim interHole As Collection = Nothing
            Dim isMCD As Boolean = False '' 门洞的情况
            Dim isDoorWindowHoleModule As Boolean = False
            Dim isMCDTemplet As Boolean = False
            Dim interHoleArea As Double = 0
            Dim doorWindowHight As Double = 0
            Dim colInterDTJB As Collection = Nothing
            Dim isDTJBExist As Boolean = False
            Dim colYXParams As Collection = Nothing
            Dim colLJYParams As Collection = Nothing
            ' A VB Collection keyed by the id's string form. Helpers add to it, and the hole
            ' branch below adds ids only after checking the key, so one id never appears twice.
            Dim check3DWallBoardid As Collection = New Collection
            ' When arrRule is Nothing or empty, none of the intersection collections are filled,
            ' every flag stays False and isFindInterElem stays False. The wall then takes the
            ' rectangular no-intersection path if isRectWall is set.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains("与止水线相交") Then
                    ' FilterIntersectElement is given curEle and a candidate collection.
                    ' isFindInterElem becomes True only when the filtered result is non-empty, so
                    ' a rule whose candidates miss this wall does not count as an intersection.
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If Not interElem.colInterZM Is Nothing _
                        AndAlso interElem.colInterZM.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If

                ' Same pattern as above: the filtered result is stored on interElem, and only a
                ' non-empty result marks an intersection.
                If arrRule.Contains("与坡道相交") Then
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not interElem.colInterZD Is Nothing _
                        AndAlso interElem.colInterZD.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If

                If arrRule.Contains("与集水井相交") Then
                    interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If Not interElem.colInterJSJ Is Nothing _
                        AndAlso interElem.colInterJSJ.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If

                If arrRule.Contains("与集槽沟相交") Then
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not interElem.colInterJCL Is Nothing _
                        AndAlso interElem.colInterJCL.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If

                If arrRule.Contains("与设备基础相交") Then
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not interElem.colInterSBJC Is Nothing _
                        AndAlso interElem.colInterSBJC.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If


                If arrRule.Contains("与明头井相交") Then
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not interElem.colInterMTJ Is Nothing _
                        AndAlso interElem.colInterMTJ.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                ' Two different rule spellings select the same filtering, so either form in
                ' arrRule has the same effect.
                If arrRule.Contains("与垫层/基础相交") OrElse arrRule.Contains("与垫层相交") Then
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not interElem.colInterDLJC Is Nothing _
                        AndAlso interElem.colInterDLJC.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                ' Again two accepted spellings map to one filter over colTXJC.
                If arrRule.Contains("与填充墙相交") OrElse arrRule.Contains("与填墙相交") Then
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not interElem.colInterTXJC Is Nothing _
                        AndAlso interElem.colInterTXJC.Count > 0 Then
                        '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                ' ArrayList.Contains compares whole strings for equality, so the % here is a
                ' literal character and not a wildcard. This rule also supplies the RFQ pole list,
                ' which can set isFindInterElem further down.
                If arrRule.Contains("与%相交") Then
                    interKPole = colKPole
                    interElem.listInterRFQPole = colRFQPole
                End If
                ' Unlike the filtered rules, this one and the next take the class collection as it
                ' is, without intersection filtering, and do not set isFindInterElem.
                If arrRule.Contains("与K顶相交") Then
                    interQPole = colQPole
                End If
                If arrRule.Contains("与G顶相交") Then
                    interGPole = colGPole
                End If
                ' The K, Q and G collections are merged in two steps, K with Q into interAllPole
                ' and then that with G into colInterPole. Any of them is still Nothing when its
                ' rule is absent.
                Call AddTwoCollection(interKPole, interQPole, interAllPole)
                ' colInterPole is the combined set that every later pole deduction reads. The
                ' merge must therefore come after all three pole rules have been checked.
                Call AddTwoCollection(interAllPole, interGPole, interElem.colInterPole)
                If arrRule.Contains("与灰缝带相交") Then
                    interElem.colInterHJD = colHJD
                End If

                ' zjcColTWall receives the class-level colTwall, while the two parameter
                ' collections go onto interElem for the side helpers.
                If arrRule.Contains("与翻墙面相交") Then
                    zjcColTWall = colTwall
                    interElem.colInterTWall1 = colTWall1
                    interElem.colInterTWall2 = colTWall2
                End If
                ' The three girder rules assign the same girder collections and wall floors and
                ' differ only in which flag they set. With two of them in arrRule, two flags end
                ' up True.
                If arrRule.Contains("与梁相交") Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    wallFloor1 = colGirder1
                    wallFloor2 = colGirder2
                    isGirderModule = True
                End If
                ' Either spelling sets isGirderCGModule.
                If arrRule.Contains("与梁CG相交") OrElse arrRule.Contains("与CG相交") Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    wallFloor1 = colGirder1
                    wallFloor2 = colGirder2
                    isGirderCGModule = True
                End If
                ' 添加梁CG+梁的情况
                If arrRule.Contains("与梁CG+梁相交") Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    wallFloor1 = colGirder1
                    wallFloor2 = colGirder2
                    isGirderAndCGModule = True
                End If

                ' boardFloor1 and boardFloor2 come from the colFloor1 and colFloor2 parameters,
                ' but only when this rule is present. Otherwise they stay Nothing for the side
                ' helpers.
                If arrRule.Contains("与板相交") Then
                    interElem.colInterBoard = colFloor
                    boardFloor1 = colFloor1
                    boardFloor2 = colFloor2
                End If
                ' The string 与柱帽凸相交 is tested here and again in the next rule. That one entry
                ' therefore sets both isMCD and isDoorWindowHoleModule and fills both interMC and
                ' interHole.
                If arrRule.Contains("与柱帽凸台相交") OrElse arrRule.Contains("与柱帽凸相交") Then
                    interMC = colMC
                    isMCD = True
                End If
                ' isDoorWindowHoleModule, together with isMCD, decides below whether a hole area
                ' is deducted and which set of check ids is merged in.
                If arrRule.Contains("与洞口相交") OrElse arrRule.Contains("与柱帽凸相交") Then
                    interHole = colHole
                    isDoorWindowHoleModule = True
                End If
                ' 与门洞带相交 turns on both the floor-board and the LB module, while 与整砌面相交 turns on
                ' only LB. This matters for which areas survive the zeroing after the side
                ' calculations.
                If arrRule.Contains("与门洞带相交") Then
                    isFloorBoardModule = True
                    isLBModule = True
                End If
                If arrRule.Contains("与整砌面相交") Then
                    isLBModule = True
                End If
                ' isDTJBExist triggers the GetJBLen call in the rectangular path. colInterDTJB is
                ' the collection that call measures.
                If arrRule.Contains("与顶部面相交") Then
                    isDTJBExist = True
                    colInterDTJB = colDTJB
                End If
                If arrRule.Contains("与门垛相交") Then
                    isJCLookTable = True
                End If
                ' For the 飘窗 rule, doorWindowHight takes doorWindowTempletArea when isAreaUltra is
                ' True, and wallPlyArea otherwise. For example, with isAreaUltra False and
                ' wallPlyArea 500000 it becomes 500000, an mm² value that is divided by 1000 twice
                ' when it is shown.
                If arrRule.Contains("与飘窗相交") Then
                    isMCDTemplet = True
                    If isAreaUltra Then
                        doorWindowHight = doorWindowTempletArea
                    Else
                        doorWindowHight = wallPlyArea
                    End If
                End If
                ' This merge must follow both the 柱帽凸 and 洞口 rules, since each may have set one of
                ' its two inputs. The merged colInterMCD is what the helpers deduct.
                Call AddTwoCollection(interMC, interHole, interElem.colInterMCD)
                ' The parameter collections for the 烟道 and 垃圾井 rules are only forwarded when their
                ' rule is present. Otherwise the side helper's second pass gets Nothing for them.
                If arrRule.Contains("与烟道相交") Then
                    interElem.colInterYX = colYX
                    colYXParams = colYXParam
                End If
                If arrRule.Contains("与垃圾井相交") Then
                    interElem.colInterLJY = colLJY
                    colLJYParams = colLJYParam
                End If
                If arrRule.Contains("与楼梯平台板相交") Then
                    interElem.colInterStairsLanding = colStairsLanding
                End If
                ' Stairs are filtered against curEle like the earlier rules, and a non-empty
                ' result counts as an intersection.
                If arrRule.Contains("与楼梯相交") Then
                    interElem.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                    If Not interElem.colInterStairs Is Nothing AndAlso interElem.colInterStairs.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                If arrRule.Contains("与之字形相交") Then
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("与圆弧相交") Then
                    interElem.colInterYZL = colYZL
                End If
                ' Both 斜墙面 rules copy into the same colInterYZQ target. If arrRule holds both, the
                ' copy from colYZNEQ runs second.
                If arrRule.Contains("与斜墙面+弧墙面相交") Then
                    Call CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains("与斜墙面+弧墙面+内圆弧墙面相交") Then
                    Call CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains("与变截面相交") Then
                    interElem.colInterYZB = colYZB
                End If
                ' These sloped-element rules take the class collection unfiltered, yet still set
                ' isFindInterElem whenever that collection is non-empty.
                If arrRule.Contains("与扬水坡相交") Then
                    interElem.colInterYZYTB = colYZYTB
                    If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                If arrRule.Contains("与跨坎斜坡相交") Then
                    interElem.colInterYZKTB = colYZKTB
                    If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                If arrRule.Contains("与楼梯坡相交") Then
                    interElem.colInterYZLT = colYZLT
                    If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
                If arrRule.Contains("与梁斜坡面构件相交") Then
                    interElem.colInterLB = colLB
                    If Not interElem.colInterLB Is Nothing AndAlso interElem.colInterLB.Count > 0 Then '' 进行过交集查找
                        isFindInterElem = True
                    End If
                End If
            End If
            ' This test sits outside the arrRule block, but the RFQ lists are only filled by the %
            ' and girder rules. An empty or missing arrRule therefore cannot set isFindInterElem
            ' here.
            If (Not interElem.listInterRFQPole Is Nothing AndAlso interElem.listInterRFQPole.Count > 0) _
                OrElse (Not interElem.listInterRFQGirder Is Nothing AndAlso interElem.listInterRFQGirder.Count > 0) _
                Then '' 进行过交集查找
                isFindInterElem = True
            End If

            ' The thicker of the board and girder heights is what the early-exit test subtracts
            ' from the span.
            Dim xcHeight As Double = Math.Max(boardPly, girderHeight)
            '' 获取墙高的面积
            '' 墙要扣减梁和板。
            If Not (doorWindowBottomDisToZc - xcHeight > PubModule.CGCondition) Then
                ' Reached when doorWindowBottomDisToZc minus the larger of boardPly and
                ' girderHeight does not exceed CGCondition. For example, 3000 - max(120, 600) =
                ' 2400 is not above a CGCondition of 3600. Only the check content is recorded,
                ' with check3DWallBoardid still empty at this point, and calcResult's formula and
                ' result are left alone.
                Call GetDedectionsCheckContent(curEle, check3DWallBoardid, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
                Exit Sub
            End If
            '' 最外轮廓扣减
            Dim wallOutLen As Double    ''赋值墙1
            Dim wallOutLen2 As Double ''赋值墙2
            ' Starts as Nothing and is passed to GetJBLen only when the top-board rule is present.
            Dim arrInterPoles As GraphicsBlock() = Nothing
            ' With 方式四 the split calculation does all the work and fills calcResult. None of the
            ' formula code in the Else branch below runs in that case.
            If cgAreaMethod.mode = "方式四" Then
                Call CalcSTWallSplitCGArea(curSolid, zcHeight, zcUpHeight, zcDownHeight, PubModule.CGCondition, isGirderModule, isGirderCGModule, isGirderAndCGModule, isFloorBoardModule, isJCLookTable, isLBModule,
                                           isMCDTemplet, isFindInterElem, interElem, wallSideObjs, AreaCGCondition,
                                           colFace, colDtFace, CGAddFloorMethod, calcResult, countItem, characteristic)
            Else

                ' Carries side intersection data from the first helper call on a side into the
                ' second call on the same side. It is reset to Nothing between sides.
                Dim colSideInter As Collection = Nothing
                Dim dtjbArea As Double = 0
                Dim doorWindowAreaTop As Double = 0
                '' 门窗洞口的计算高度
                Dim doorWindowAreaBottom As Double = 0
                Dim templetSideArea As Double = 0
                ' Starts empty and is only passed through SimplifyFormula below, since no helper
                ' call in this method receives it.
                Dim arrSidePerimeter As String = ""
                ' These Doubles start at VB's default of 0. The ones passed by position to the
                ' helper calls receive their results there, and any a branch never reaches enter
                ' the formulas below as zero.
                Dim pHeight As Double
                Dim girderArea1 As Double
                Dim girderArea2 As Double
                Dim zlArea3 As Double
                Dim poleArea3 As Double
                Dim rfqPoleFaceArea2 As Double
                Dim rfqPoleFaceArea3 As Double
                Dim rfqPoleFaceArea4 As Double
                Dim rfqPoleFaceArea5 As Double
                Dim boardHightTop As Double
                Dim girderHightTop As Double
                Dim poleArea2 As Double
                Dim boardArea2 As Double
                Dim curLengthDT As Double
                Dim colZlSideArea As Double
                Dim boardArea3 As Double
                Dim girderArea5 As Double
                Dim dtLen As Double
                Dim rfqPoleFaceArea As Double
                Dim zlArea2 As Double
                Dim boardHightDown As Double
                Dim girderHightDown As Double
                '' 保温条件下墙扣减模数带的情况
                '' 1、对于矩形墙来说，柱子与墙不相交，那么保温模数带扣除当前构件的最大和最小面积
                '' 2、对于矩形墙来说，柱子与墙相交，那么，保温模数带扣除柱子与墙相交的面积加上墙扣除的面积
                '' 3、对于异形墙来说，需要考虑交集的情况
                If isRectWall AndAlso isFindInterElem = False Then
                    ' Side data is used only when wallSideObjs holds exactly two items. With any
                    ' other count, wallOutLen and the area accumulators keep their zero defaults.
                    ' Collection.Item is one-based, so Item(1) is the first side.
                    If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
                        '' 图形可能是一个多边形，需要分解成线段
                        Dim curDtBlock As GraphicsBlock = wallSideObjs.Item(1)
                        '' 如果是多段线，那么把类型转化为线段,因为获取周长的方法中，使用的是线段的集合，所以需要将多段线转化为线段集合
                        If TypeOf curDtBlock Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                            curDtBlock = GetIntOutWallObj1(curEle, curDtBlock)
                        End If
                        ' CInt rounds the side length to a whole number, using banker's rounding
                        ' at .5. For example, 4999.5 becomes 5000 and 5000.5 also becomes 5000.
                        wallOutLen = CInt(curDtBlock.CalcLen())
                        '墙1
                        Call GetWallModuleGirderBoardAreaByEntity(curEle, isGirderModule, isGirderCGModule, isGirderAndCGModule,
                                                          isFloorBoardModule, isAreaUltra, PubModule.CGCondition,
                                                          curDtBlock, 1, zjcColTWall, interElem.colInterYZL,
                                                          interElem.colInterPole, interElem.colInterMCD,
                                                          interElem.listInterRFQPole, interElem.colInterHJD,
                                                          wallFloor1, interElem.listInterRFQGirder, Nothing, Nothing, Nothing, Nothing,
                                                          colSideInter, colZlSideArea, girderArea1, boardArea2, poleArea2, girderArea2,
                                                          poleArea3, girderArea5, zlArea3, boardArea3, 0, 0, 0, 0, New Collection,
                                                          check3DWallBoardid, doorWindowAreaTop, interElem.colInterYZQ, templetSideArea,
                                                          interElem.colInterYZB, doorWindowAreaBottom, dtjbArea, interElem.colInterYZZ)
                        ' This second pass on the same side forces True into the floor-board flag
                        ' slot, and also passes boardFloor1, the stairs landing, the 烟道/垃圾井 params
                        ' and the colSideInter built by the first pass. Literal zeros and new
                        ' Collections fill the slots the first pass already covered, so whatever
                        ' the callee writes to those can't come back here. Only rfqPoleFaceArea2
                        ' to 5 and check3DWallBoardid are taken from it.
                        Call GetWallModuleGirderBoardAreaByEntity(curEle, isGirderModule, isGirderCGModule, isGirderAndCGModule,
                                                          True, isAreaUltra, PubModule.CGCondition,
                                                          curDtBlock, 1, zjcColTWall, interElem.colInterYZL,
                                                          interElem.colInterPole, interElem.colInterMCD,
                                                          interElem.listInterRFQPole, interElem.colInterHJD,
                                                          wallFloor1, interElem.listInterRFQGirder, boardFloor1,
                                                          interElem.colInterStairsLanding, colYXParams, colLJYParams, colSideInter,
                                                          0, 0, 0, 0, 0, 0, 0, 0, 0,
                                                          rfqPoleFaceArea2, rfqPoleFaceArea3, rfqPoleFaceArea4, rfqPoleFaceArea5,
                                                          check3DWallBoardid, New Collection, 0, interElem.colInterYZQ, 0,
                                                          interElem.colInterYZB, 0, 0, interElem.colInterYZZ)
                    End If
                    ' Clearing here keeps side 2's first pass from receiving side 1's intersection
                    ' data.
                    colSideInter = Nothing
                    '' 1、对于矩形墙来说，柱子与墙不相交，那么保温模数带扣除当前构件的最大和最小面积,以下为墙2的内容
                    If Not wallSideObjs Is Nothing AndAlso wallSideObjs.Count = 2 Then
                        '' 图形可能是一个多边形，需要分解成线段
                        Dim curDtBlock As GraphicsBlock = wallSideObjs.Item(2)
                        '' 如果是多段线，那么把类型转化为线段,因为获取周长的方法中，使用的是线段的集合，所以需要将多段线转化为线段集合
                        If TypeOf curDtBlock Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                            curDtBlock = GetIntOutWallObj1(curEle, curDtBlock)
                        End If
                        ' Side 2 goes through the same polyline conversion and rounding as side 1,
                        ' and its length goes into wallOutLen2.
                        wallOutLen2 = CInt(curDtBlock.CalcLen())
                        '墙2
                        Call GetWallModuleGirderBoardAreaByEntity(curEle, isGirderModule, isGirderCGModule, isGirderAndCGModule,
                                                          isFloorBoardModule, isAreaUltra, PubModule.CGCondition,
                                                          curDtBlock, 1, zjcColTWall, interElem.colInterYZL,
                                                          interElem.colInterPole, interElem.colInterMCD,
                                                          interElem.listInterRFQPole, interElem.colInterHJD,
                                                          wallFloor1, interElem.listInterRFQGirder, Nothing, Nothing, Nothing, Nothing,
                                                          colSideInter, colZlSideArea, girderArea1, boardArea2, poleArea2, girderArea2,
                                                          poleArea3, girderArea5, zlArea3, boardArea3, 0, 0, 0, 0, New Collection,
                                                          check3DWallBoardid, doorWindowAreaTop, interElem.colInterYZQ, templetSideArea,
                                                          interElem.colInterYZB, doorWindowAreaBottom, dtjbArea, interElem.colInterYZZ)
                        ' Side 2's areas go into the same variables side 1 used, and it is given
                        ' wallFloor1 and boardFloor1 just as side 1 was.
                        Call GetWallModuleGirderBoardAreaByEntity(curEle, isGirderModule, isGirderCGModule, isGirderAndCGModule,
                                                          True, isAreaUltra, PubModule.CGCondition,
                                                          curDtBlock, 1, zjcColTWall, interElem.colInterYZL,
                                                          interElem.colInterPole, interElem.colInterMCD,
                                                          interElem.listInterRFQPole, interElem.colInterHJD,
                                                          wallFloor1, interElem.listInterRFQGirder, boardFloor1,
                                                          interElem.colInterStairsLanding, colYXParams, colLJYParams, colSideInter,
                                                          0, 0, 0, 0, 0, 0, 0, 0, 0,
                                                          rfqPoleFaceArea2, rfqPoleFaceArea3, rfqPoleFaceArea4, rfqPoleFaceArea5,
                                                          check3DWallBoardid, New Collection, 0, interElem.colInterYZQ, 0,
                                                          interElem.colInterYZB, 0, 0, interElem.colInterYZZ)
                    End If
                    ' arrSidePerimeter is still the empty string here unless SimplifyFormula gives
                    ' something back for an empty input.
                    arrSidePerimeter = SimplifyFormula(arrSidePerimeter)
                    ' A hole deduction applies only when the 柱帽凸 or 洞口 rule was present.
                    ' isAreaUltra picks the doorWindowArea value with the CG id list, or the
                    ' doorWindowHoleArea value with the plain MCD id list.
                    If isMCD OrElse isDoorWindowHoleModule Then
                        If isAreaUltra Then
                            interHoleArea = doorWindowArea
                            For Each itemId As Integer In colMCDCG3DCheckId
                                ' The Contains check uses the id's string key, which is the same
                                ' key Add receives. A duplicate id is therefore skipped instead of
                                ' raising the duplicate-key error that Collection.Add gives.
                                If Not check3DWallBoardid.Contains(CStr(itemId)) Then
                                    check3DWallBoardid.Add(itemId, itemId.ToString)
                                End If
                            Next
                        Else
                            interHoleArea = doorWindowHoleArea
                            For Each itemId As Integer In colMCD3DCheckId
                                If Not check3DWallBoardid.Contains(CStr(itemId)) Then
                                    check3DWallBoardid.Add(itemId, itemId.ToString)
                                End If
                            Next
                        End If
                    End If
                    ' The door deduction for the top board is used only in the 柱帽凸 case and stays
                    ' zero otherwise.
                    Dim calDtjbDoorDecution As Double = 0
                    If isMCD Then
                        calDtjbDoorDecution = dtjbDoorWindowArea
                    End If
                    ''存在顶部板
                    If isDTJBExist Then
                        Dim intActTop As Double
                        Dim intActBottom As Double
                        Dim jbType As Integer
                        ' GetJBLen's return value becomes intActTop. intActBottom, jbType and
                        ' arrInterPoles are handed to it uninitialised, together with the class
                        ' fields ply and curEle.
                        intActTop = GetJBLen(colInterDTJB, interElem.colInterPole, zjcColTWall, curEle, ply, wallSideObjs, intActBottom,
                                             jbType, arrInterPoles)
                        If jbType = 1 Then
                            Dim jbArea As Double = ((intActTop - intActBottom) * (height - dtjbDoorWindowHight) - calDtjbDoorDecution) / 1000 / 1000
                        ElseIf jbType = 2 Then
                            Dim jbArea As Double = ((intActTop - intActBottom) * (height - dtjbDoorWindowHight) - calDtjbDoorDecution) / 1000 / 1000
                        ElseIf jbType = 3 Then
                            Dim jbArea As Double = ((intActTop - intActBottom) * (height - dtjbDoorWindowHight) - calDtjbDoorDecution) / 1000 / 1000
                        End If
                    End If
                    '' 交角异形柱
                    If isJCLookTable Then
                        Dim XColDTJB As Collection = Nothing
                        Dim XColDTJB1 As Collection = Nothing
                        Dim XColDTJB2 As Collection = Nothing
                        ' CalcDTLen is given three Nothing collections that
                        ' GetWallDTGirderAreaByEntity reads next. Its return value is dtLen, which
                        ' counts only while isJCLookTable is True.
                        dtLen = CalcDTLen(zjcColTWall, interElem.colInterPole, interElem.listInterRFQPole, XColDTJB, XColDTJB1,
                                          XColDTJB2, check3DWallBoardid)
                        ' The top-girder areas, including zlArea2 and rfqPoleFaceArea, are
                        ' computed only under the LB module. Without it they are zeroed just
                        ' below.
                        If isLBModule Then
                            GetWallDTGirderAreaByEntity(curEle, XColDTJB, 1, wallFloor1, interElem.listInterRFQGirder, rfqPoleFaceArea, boardFloor1,
                                                Nothing, interElem.colInterPole, XColDTJB2, zlArea2, rfqPoleFaceArea2, check3DWallBoardid,
                                                doorWindowAreaTop, interElem.colInterYZQ, templetSideArea, interElem.colInterYZB, dtjbArea,
                                                interElem.colInterYZZ, girderArea1, interElem.colInterYZL, AreaCGCondition, 0)
                        End If
                    End If
                    If Not isMCDTemplet Then
                        doorWindowTempletArea = 0
                    End If
                    '' 可面积瘦身
                    If Not isJCLookTable Then
                        dtLen = 0
                        zlArea2 = 0
                        rfqPoleFaceArea = 0
                    End If
                    ' zlArea2 and rfqPoleFaceArea need both the 门垛 rule and the LB module. Either
                    ' one missing zeroes them.
                    If Not isLBModule Then
                        zlArea2 = 0
                        rfqPoleFaceArea = 0
                    End If
                    ' girderArea5 survives only with the 门洞带 rule, the only rule that sets
                    ' isFloorBoardModule.
                    If Not isFloorBoardModule Then
                        girderArea5 = 0
                    End If
                End If
                ' This is given PubModule's condition lists and current values for this zcHeight.
                ' The early-exit test and the side calculations above read CGCondition before this
                ' call, whereas everything below reads it after.
                Call GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
                ' When zcHeight does not exceed CGCondition, this method writes nothing to
                ' calcResult, so the caller keeps whatever it already held.
                If zcHeight > PubModule.CGCondition Then '公式正向显示条件:层高大于保温条件时才显示
                    If isWallAmountByHeight Then
                        calcResult.remark &= "墙高>" & CTDbl(zcHeight) & ";"
                    End If
                    ' nodeNum stays 0 unless ZJCCondition is positive. Since the 方式四 split step at
                    ' the end multiplies the result by nodeNum, a zero there makes the final
                    ' result 0.
                    Dim nodeNum As Integer = 0
                    If PubModule.ZJCCondition > 0 Then
                        '计算增加面
                        calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, CGAddFloorMethod.mode, nodeNum) & "处:"
                        ' The remark is appended to, but characteristic is replaced outright with
                        ' the incoming characteristic text plus nodeNum.
                        calcResult.characteristic = characteristic & "墙扣减数量为:" & nodeNum & ","
                    End If
                    '' 异形墙，重新获取其计算面积，因为传入的参数为原面的交集，而搜索的构造面是原面的封闭
                    If isRectWall = False Then
                        ' For non-rectangular walls the area comes from the Revit faces themselves
                        ' and not from side lengths. heightSolid is simply curSolid unless it is
                        ' cut first.
                        Dim heightSolid As Solid = curSolid
                        '' 新方式需要修改面集合，将有交集的地方剪掉，然后再扣减面积
                        '' 扣减交集之后计算墙面积
                        If cgAreaMethod.mode = "方式四" Then
                            Dim plane2 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                            heightSolid = BooleanOperationsUtils.CutWithHalfSpace(heightSolid, plane2)
                            Dim tempFace As New List(Of Face)
                            For Each curFaceTemp1 As Face In colFace
                                For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp1, heightSolid)
                                    tempFace.Add(facelet)
                                Next
                            Next
                            colFace = tempFace
                            Dim colDtFace1 As New List(Of Face)
                            For Each curFaceTemp2 As Face In colDtFace
                                For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp2, heightSolid)
                                    colDtFace1.Add(facelet)
                                Next
                            Next
                            colDtFace = colDtFace1
                        End If
                        ' GetTQIntersectArea returns one TWallModuleInfo holding a separate
                        ' deduction for each intersecting category. The formula text and the
                        ' subtraction below both read those members.
                        Dim intactArea As TWallModuleInfo = GetTQIntersectArea(heightSolid, isGirderModule, isGirderCGModule, isGirderAndCGModule, isFloorBoardModule, colFace,
                                              isJCLookTable, colDtFace,
                                              isLBModule, interElem, check3DWallBoardid, countItem)

                        Dim addArea As Double = 0
                        ' The side area of the 柱帽凸台 template is computed from the uncut curSolid
                        ' and colMCD, and only when the 飘窗 rule is present.
                        If isMCDTemplet Then
                            addArea = GetTWallMCDSideArea(curSolid, colMCD)
                        End If

                        ' Revit face areas are in square feet, so multiplying by 0.3048 twice
                        ' gives m²; for example, 10 ft² becomes about 0.929 m². IIf evaluates both
                        ' branches, so colDtFace.Sum runs even when isJCLookTable is False, and
                        ' colDtFace must hold a list.
                        Dim interDTJBArea As Double = IIf(isJCLookTable, colDtFace.Sum(Function(x) x.Area) * 0.3048 * 0.3048, 0)
                        ' A top-face area that is not positive is taken as zero. The cap
                        ' deduction is taken once, in the deduction sum below.
                        If Not interDTJBArea > 0 Then
                            interDTJBArea = 0
                        End If
                        ' 方式五 takes the class field polygonWallArea, doubled for both faces, when
                        ' it is positive. Otherwise it falls back to the plain sum of all colFace
                        ' areas. For example, polygonWallArea 12.5 and a top area of 0.6 give 25.6
                        ' before deductions.
                        If cgAreaMethod.mode = "方式五" Then
                            '' 面积不为0的时候按照多边形进行处理
                            If (polygonWallArea > 0) Then
                                ' polygonWallArea is used as it is, without the feet-to-metres
                                ' factor, while the fallback below converts face areas.
                                calcResult.formula = wallSideFlag & "=" & CTDbl(polygonWallArea) & "*2+" & CTDbl(interDTJBArea)
                                calcResult.result = polygonWallArea * 2 + interDTJBArea
                            Else
                                ' The face areas are summed once, without doubling, because
                                ' colFace already holds every face to be counted.
                                Dim wallArea As Double = colFace.Sum(Function(x) x.Area) * 0.3048 * 0.3048
                                calcResult.formula = wallSideFlag & "=" & CTDbl(wallArea) & "+" & CTDbl(interDTJBArea)
                                calcResult.result = wallArea + interDTJBArea
                            End If

                            ' The text lists each deduction under its own label, and the
                            ' subtraction below uses the same members plus addArea. If a category
                            ' is added to one of them, add it to the other as well, or the shown
                            ' formula and the result drift apart.
                            calcResult.formula &= "-柱帽凸台侧面积=" & CTDbl(addArea) &
                                "-异形柱=" & CTDbl(intactArea.interYZZModule) &
                                "-异形梁=" & CTDbl(intactArea.interYZLModule) &
                                "-异形板=" & CTDbl(intactArea.interYZQModule) &
                                "-斜墙面=" & CTDbl(intactArea.interYZNEQModule) &
                                "-变截面=" & CTDbl(intactArea.interYZBModule) &
                                "-扬水坡=" & CTDbl(intactArea.interYZYTBModule) &
                                "-跨坎斜坡=" & CTDbl(intactArea.interYZKTBModule) &
                                "- 楼梯坡=" & CTDbl(intactArea.interYZLTModule) &
                                "- 坡道=" & CTDbl(intactArea.interZDModule) &
                                "-集水井开洞=" & CTDbl(intactArea.interJSJModule) &
                                "-集槽沟开洞=" & CTDbl(intactArea.interJCLModule) &
                                "-设备基础抗洞=" & CTDbl(intactArea.interSBJCModule) &
                                "-填墙开洞=" & CTDbl(intactArea.interTXJCModule) &
                                "-明头井开洞=" & CTDbl(intactArea.interMTJModule) &
                                "-垫层开洞=" & CTDbl(intactArea.interDLJCModule) &
                                "- 止水线=" & CTDbl(intactArea.interZMModule) &
                                "-杆=" & CTDbl(intactArea.interPoleModule) &
                                "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQPoleModule) &
                                "-灰缝带=" & CTDbl(intactArea.interHJDModule) &
                                "-翻墙面=" & CTDbl(intactArea.interTWallModule) &
                                "-梁=" & CTDbl(intactArea.interGirderModule) &
                                "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQGirderModule) &
                                "-板=" & CTDbl(intactArea.interBoardModule) &
                                "-楼梯开洞=" & CTDbl(intactArea.interStairsModule) &
                                "-楼梯平台板开洞=" & CTDbl(intactArea.interStairsLandingModule) &
                                "-柱帽凸台/柱帽过梁开洞=" & CTDbl(intactArea.interMCDModule) &
                                "-异形烟道=" & CTDbl(intactArea.interYXModule) &
                                "-异形垃圾道=" & CTDbl(intactArea.interLJYModule) &
                                "-异形百叶=" & CTDbl(intactArea.interLBModule)
                            ' In this 方式五 branch addArea is subtracted along with the
                            ' TWallModuleInfo deductions.
                            calcResult.result = calcResult.result - (intactArea.interYZZModule + intactArea.interYZLModule + intactArea.interYZQModule + intactArea.interYZNEQModule + intactArea.interYZBModule + intactArea.interYZYTBModule + intactArea.interYZKTBModule + intactArea.interYZLTModule + intactArea.interZDModule + intactArea.interJSJModule + intactArea.interJCLModule + intactArea.interSBJCModule + intactArea.interDLJCModule + intactArea.interMTJModule + intactArea.interTXJCModule + intactArea.interZMModule + intactArea.interPoleModule + intactArea.InterRFQPoleModule + intactArea.interHJDModule + intactArea.interTWallModule + intactArea.interGirderModule + intactArea.InterRFQGirderModule + intactArea.interBoardModule + intactArea.interStairsModule + intactArea.interStairsLandingModule + intactArea.interMCDModule + intactArea.interYXModule + intactArea.interLJYModule + intactArea.interLBModule + addArea)
                        Else
                            ' colFace is a zero-based List, so colFace(1) is the second face. When
                            ' exactly two faces exist, that one face's area is doubled; with any
                            ' other count all the faces are summed once.
                            If colFace.Count = 2 Then
                                ' Example: a face of 20 ft² is about 1.858 m², which doubles to
                                ' about 3.716 m² before the top area is added.
                                Dim dtjbArea2 As Double = colFace(1).Area * 0.3048 * 0.3048
                                calcResult.formula = wallSideFlag & "=" & CTDbl(dtjbArea2) & "*2+" & CTDbl(interDTJBArea)
                                calcResult.result = dtjbArea2 * 2 + interDTJBArea
                            Else
                                Dim dtjbArea1 As Double = colFace.Sum(Function(x) x.Area) * 0.3048 * 0.3048
                                calcResult.formula = wallSideFlag & "=" & CTDbl(dtjbArea1) & "+" & CTDbl(interDTJBArea)
                                calcResult.result = dtjbArea1 + interDTJBArea
                            End If
                            ' Unlike 方式五, this branch neither shows nor subtracts addArea, even
                            ' though it was computed above.
                            calcResult.formula &= "-异形柱=" & CTDbl(intactArea.interYZZModule) &
                                "-异形梁=" & CTDbl(intactArea.interYZLModule) &
                                "-异形板=" & CTDbl(intactArea.interYZQModule) &
                                "-斜墙面=" & CTDbl(intactArea.interYZNEQModule) &
                                "-变截面=" & CTDbl(intactArea.interYZBModule) &
                                "-扬水坡=" & CTDbl(intactArea.interYZYTBModule) &
                                "-跨坎斜坡=" & CTDbl(intactArea.interYZKTBModule) &
                                "- 楼梯坡=" & CTDbl(intactArea.interYZLTModule) &
                                "- 坡道=" & CTDbl(intactArea.interZDModule) &
                                "- 止水线=" & CTDbl(intactArea.interZMModule) &
                                "-杆=" & CTDbl(intactArea.interPoleModule) &
                                "-集水井开洞=" & CTDbl(intactArea.interJSJModule) &
                                "-集槽沟开洞=" & CTDbl(intactArea.interJCLModule) &
                                "-设备基础抗洞=" & CTDbl(intactArea.interSBJCModule) &
                                "-填墙开洞=" & CTDbl(intactArea.interTXJCModule) &
                                "-明头井开洞=" & CTDbl(intactArea.interMTJModule) &
                                "-垫层开洞=" & CTDbl(intactArea.interDLJCModule) &
                                "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQPoleModule) &
                                "-灰缝带=" & CTDbl(intactArea.interHJDModule) &
                                "-翻墙面=" & CTDbl(intactArea.interTWallModule) &
                                "-梁=" & CTDbl(intactArea.interGirderModule) &
                                "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQGirderModule) &
                                "-板=" & CTDbl(intactArea.interBoardModule) &
                                "-楼梯开洞=" & CTDbl(intactArea.interStairsModule) &
                                "-楼梯平台板开洞=" & CTDbl(intactArea.interStairsLandingModule) &
                                "-柱帽凸台/柱帽过梁开洞=" & CTDbl(intactArea.interMCDModule) &
                                "-异形烟道=" & CTDbl(intactArea.interYXModule) &
                                "-异形垃圾道=" & CTDbl(intactArea.interLJYModule) &
                                "-异形百叶=" & CTDbl(intactArea.interLBModule)
                            ' The deduction terms here match the labels in the text above, only in
                            ' a different order, so the sum is the same.
                            calcResult.result = calcResult.result - (intactArea.interYZZModule + intactArea.interYZLModule + intactArea.interYZQModule + intactArea.interYZNEQModule + intactArea.interYZBModule + intactArea.interYZYTBModule + intactArea.interYZKTBModule + intactArea.interYZLTModule + intactArea.interZDModule + intactArea.interZMModule + intactArea.interJSJModule + intactArea.interJCLModule + intactArea.interSBJCModule + intactArea.interDLJCModule + intactArea.interMTJModule + intactArea.interTXJCModule + intactArea.interPoleModule + intactArea.InterRFQPoleModule + intactArea.interHJDModule + intactArea.interTWallModule + intactArea.interGirderModule + intactArea.InterRFQGirderModule + intactArea.interBoardModule + intactArea.interStairsModule + intactArea.interStairsLandingModule + intactArea.interMCDModule + intactArea.interYXModule + intactArea.interLJYModule + intactArea.interLBModule)
                        End If
                    ElseIf isFindInterElem Then
                        ' This is the rectangular wall with at least one found intersection. Here
                        ' the lengths of both sides are multiplied by the net height, and the
                        ' face-based intersection deductions are subtracted.
                        Dim heightSolid As Solid = curSolid
                        '' 有相交的情况下
                        Dim dtjbArea2 As Double = 0
                        ' dtjbArea1 starts as the incoming top-face list and is replaced below by
                        ' the facelets GetNeedDedctionFace1 yields.
                        Dim dtjbArea1 As List(Of Face) = colDtFace
                        Dim dtjbArea5 As Double = 0
                        Dim dtjbArea6 As New List(Of Face)
                        ' Each top face is broken into the pieces GetNeedDedctionFace1 returns
                        ' against heightSolid. The number of pieces, not their area, then drives
                        ' dtLen.
                        For Each curFaceTemp2 As Face In dtjbArea1
                            For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp2, heightSolid)
                                dtjbArea5 += facelet.Area * 0.3048 * 0.3048
                                dtjbArea6.Add(facelet)
                            Next
                        Next
                        ' Swapping the list here means GetTQIntersectArea and the dtLen count both
                        ' see the split facelets instead of the original faces.
                        dtjbArea1 = dtjbArea6
                        '' 扣减交集之后计算墙面积
                        If cgAreaMethod.mode = "方式四" Then
                            Dim plane2 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                            heightSolid = BooleanOperationsUtils.CutWithHalfSpace(heightSolid, plane2)

                            Dim tempFace0 As New List(Of Face)
                            For Each curFaceTemp1 As Face In colFace
                                dtjbArea2 = 0
                                For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp1, heightSolid)
                                    dtjbArea2 += facelet.Area * 0.3048 * 0.3048
                                    tempFace0.Add(facelet)
                                Next
                            Next
                            colFace = tempFace0

                            dtjbArea5 = 0
                            dtjbArea6 = New List(Of Face)
                            For Each curFaceTemp As Face In dtjbArea1
                                For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp, heightSolid)
                                    dtjbArea5 += facelet.Area * 0.3048 * 0.3048
                                    dtjbArea6.Add(facelet)
                                Next
                            Next
                            dtjbArea1 = dtjbArea6
                        End If
                        '' 返回顶部
                        Dim intactArea As TWallModuleInfo = GetTQIntersectArea(heightSolid, isGirderModule, isGirderCGModule, isGirderAndCGModule, isFloorBoardModule, colFace,
                                              isJCLookTable, dtjbArea1, isLBModule,
                                              interElem, check3DWallBoardid, countItem)

                        ' In this branch the template side area is taken from heightSolid, while
                        ' the non-rectangular branch above passes curSolid.
                        Dim addArea As Double = 0
                        If isMCDTemplet Then
                            addArea = GetTWallMCDSideArea(heightSolid, colMCD)
                        End If

                        ' Item(1) and Item(2) are read here without the Count = 2 check used in
                        ' the no-intersection path, so this branch needs wallSideObjs to hold both
                        ' sides.
                        Dim dtDoc As GraphicsBlock = wallSideObjs.Item(1)
                        '' 如果是多段线，那么把类型转化为线段
                        If TypeOf dtDoc Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                            dtDoc = GetIntOutWallObj1(curEle, dtDoc)
                        End If
                        ' The length is rounded with CInt after the polyline conversion, exactly
                        ' as in the no-intersection path.
                        wallOutLen = CInt(dtDoc.CalcLen())

                        Dim dtDoc2 As GraphicsBlock = wallSideObjs.Item(2)
                        '' 如果是多段线，那么把类型转化为线段
                        If TypeOf dtDoc2 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                            dtDoc2 = GetIntOutWallObj1(curEle, dtDoc2)
                        End If
                        wallOutLen2 = CInt(dtDoc2.CalcLen())

                        ' Each top facelet contributes one wall thickness from the class field
                        ' ply. For example, 2 facelets with ply 200 give dtLen 400, which is added
                        ' to the side lengths as extra perimeter.
                        dtLen = dtjbArea1.Count * ply '' 获取顶部的板面积
                        ' The text shows lengths in metres, dividing by 1000, while the result
                        ' below works in mm and divides the product by 1000 twice to get m².
                        calcResult.formula = "墙出头周长1=" & CTDbl(wallOutLen / 1000) &
                            "+墙出头周长2=" & CTDbl(wallOutLen2 / 1000) &
                            "+顶部板面积=" & CTDbl(dtLen / 1000) &
                            "x墙高=" & CTDbl(height / 1000) &
                            "-保温条件=" & CTDbl(AreaCGCondition / 1000) &
                            "+柱帽凸台侧面积=" & CTDbl(addArea) &
                            "-异形柱=" & CTDbl(intactArea.interYZZModule) &
                            "-异形梁=" & CTDbl(intactArea.interYZLModule) &
                            "-异形板=" & CTDbl(intactArea.interYZQModule) &
                            "-斜墙面=" & CTDbl(intactArea.interYZNEQModule) &
                            "-变截面=" & CTDbl(intactArea.interYZBModule) &
                            "-扬水坡=" & CTDbl(intactArea.interYZYTBModule) &
                            "-跨坎斜坡=" & CTDbl(intactArea.interYZKTBModule) &
                            "- 楼梯坡=" & CTDbl(intactArea.interYZLTModule) &
                            "- 坡道=" & CTDbl(intactArea.interZDModule) &
                            "-集水井开洞=" & CTDbl(intactArea.interJSJModule) &
                            "-集槽沟开洞=" & CTDbl(intactArea.interJCLModule) &
                            "-设备基础抗洞=" & CTDbl(intactArea.interSBJCModule) &
                            "-填墙开洞=" & CTDbl(intactArea.interTXJCModule) &
                            "-明头井开洞=" & CTDbl(intactArea.interMTJModule) &
                            "-垫层开洞=" & CTDbl(intactArea.interDLJCModule) &
                            "- 止水线=" & CTDbl(intactArea.interZMModule) &
                            "-杆=" & CTDbl(intactArea.interPoleModule) &
                            "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQPoleModule) &
                            "-灰缝带=" & CTDbl(intactArea.interHJDModule) &
                            "-翻墙面=" & CTDbl(intactArea.interTWallModule) &
                            "-梁=" & CTDbl(intactArea.interGirderModule) &
                            "-" & wallSideFlag & "=" & CTDbl(intactArea.InterRFQGirderModule) &
                            "-板=" & CTDbl(intactArea.interBoardModule) &
                            "-楼梯开洞=" & CTDbl(intactArea.interStairsModule) &
                            "-楼梯平台板开洞=" & CTDbl(intactArea.interStairsLandingModule) &
                            "-柱帽凸台/柱帽过梁开洞=" & CTDbl(intactArea.interMCDModule) &
                            "-异形烟道=" & CTDbl(intactArea.interYXModule) &
                            "-异形百叶=" & CTDbl(intactArea.interLBModule) &
                            "-异形垃圾道=" & CTDbl(intactArea.interLJYModule)
                        ' Worked example: sides 5000 and 5000 plus dtLen 400 give 10400 mm. With
                        ' height 3000 and AreaCGCondition 300 the net height is 2700, so 10400 ×
                        ' 2700 / 1000 / 1000 = 28.08 m². The TWallModuleInfo deductions are then
                        ' subtracted and addArea is added.
                        calcResult.result = (wallOutLen + wallOutLen2 + dtLen) * (height - AreaCGCondition) / 1000 / 1000 - (intactArea.interYZZModule + intactArea.interYZLModule + intactArea.interYZQModule + intactArea.interJSJModule + intactArea.interJCLModule + intactArea.interSBJCModule + intactArea.interDLJCModule + intactArea.interMTJModule + intactArea.interTXJCModule + intactArea.interYZNEQModule + intactArea.interYZBModule + intactArea.interYZYTBModule + intactArea.interYZKTBModule + intactArea.interYZLTModule + intactArea.interZDModule + intactArea.interZMModule + intactArea.interPoleModule + intactArea.InterRFQPoleModule + intactArea.interHJDModule + intactArea.interTWallModule + intactArea.interGirderModule + intactArea.InterRFQGirderModule + intactArea.interBoardModule + intactArea.interStairsModule + intactArea.interStairsLandingModule + intactArea.interMCDModule + intactArea.interYXModule + intactArea.interLJYModule + intactArea.interLBModule) + addArea
                    Else
                        ' This is the rectangular wall with no found intersection. The side passes
                        ' above already filled the accumulators, and the GetTQIntersectArea
                        ' overload below is given zlArea3, poleArea3 and rfqPoleFaceArea2 for the
                        ' parts above the top.
                        Dim heightSolid As Solid = curSolid
                        If cgAreaMethod.mode = "方式四" Then
                            Dim plane2 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                            heightSolid = BooleanOperationsUtils.CutWithHalfSpace(heightSolid, plane2)
                            Dim tempFace As New List(Of Face)
                            For Each curFaceTemp1 As Face In colFace
                                For Each facelet As Face In GetNeedDedctionFace1(curFaceTemp1, heightSolid)
                                    Dim faceArea As Double = facelet.Area
                                    tempFace.Add(facelet)
                                Next
                            Next
                            colFace = tempFace
                        End If
                        '' 扣除顶部以上的所有构件
                        Call GetTQIntersectArea(heightSolid, isGirderModule, isGirderCGModule, isGirderAndCGModule, isFloorBoardModule, colFace, interElem.colInterPole, interElem.listInterRFQPole,
                                        zjcColTWall, wallFloor1, wallFloor2, interElem.listInterRFQGirder, zlArea3,
                                        boardFloor1, boardFloor2, poleArea3, rfqPoleFaceArea2, countItem)
                        ''  增加面
                        '' 查找结果，写入计算结果中
                        If downHeight - PubModule.CGCondition > zcDownHeight Then
                            ' isHaveGirder only swaps the order in which the 顶部墙 and 顶部板 terms
                            ' appear in the text. The values shown are the same in both forms.
                            If isHaveGirder Then
                                calcResult.formula =
                                    "算入保温的" & wallSideFlag & "=" & CTDbl(wallOutLen / 1000 + wallOutLen2 / 1000) &
                                    "+顶部板周长=" & CTDbl(boardHightTop / 1000 + boardHightDown / 1000) &
                                    "+顶部梁=" & CTDbl(girderHightTop / 1000 + girderHightDown / 1000) &
                                    "+顶部墙=" & CTDbl(dtLen / 1000) &
                                    "+顶部板=" & CTDbl(curLengthDT / 1000) &
                                    "-灰缝带=" & CTDbl(pHeight / 1000) &
                                    "+柱=" & CTDbl(doorWindowBottomDisToZc / 1000) &
                                    "-保温条件=" & CTDbl(AreaCGCondition / 1000) &
                                    "-门窗洞口=" & CTDbl(interHoleArea / 1000 / 1000) &
                                    "-飘窗扣减=" & CTDbl(doorWindowHight / 1000 / 1000) &
                                    "-柱面积=" & CTDbl(dtjbArea / 1000 / 1000) &
                                    "-梁=" & CTDbl(girderArea1 / 1000 / 1000) &
                                    "-板=" & CTDbl(doorWindowAreaTop / 1000 / 1000) &
                                    "-杆=" & CTDbl(doorWindowAreaBottom / 1000 / 1000) &
                                    "-C面=" & CTDbl(templetSideArea / 1000 / 1000) &
                                    "-D面=" & CTDbl(girderArea2 / 1000 / 1000) &
                                    "-P面=" & CTDbl(boardArea2 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(poleArea2 / 1000 / 1000) &
                                    "-K=" & CTDbl(colZlSideArea / 1000 / 1000) &
                                    "-G面=" & CTDbl(zlArea2 / 1000 / 1000) &
                                    "-D面=" & CTDbl(rfqPoleFaceArea / 1000 / 1000) &
                                    "-P面=" & CTDbl(girderArea5 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(boardArea3 / 1000 / 1000) &
                                    "-G面=" & CTDbl(poleArea3 / 1000 / 1000) &
                                    "-D面=" & CTDbl(zlArea3 / 1000 / 1000) &
                                    "-P面=" & CTDbl(rfqPoleFaceArea2 / 1000 / 1000) &
                                    "-楼梯平台板开洞=" & CTDbl(rfqPoleFaceArea3 / 1000 / 1000) &
                                    "-异形烟道=" & CTDbl(rfqPoleFaceArea4 / 1000 / 1000) &
                                    "-异形垃圾道=" & CTDbl(rfqPoleFaceArea5 / 1000 / 1000)
                            Else
                                calcResult.formula =
                                    "算入保温的" & wallSideFlag & "=" & CTDbl(wallOutLen / 1000 + wallOutLen2 / 1000) &
                                    "+顶部板周长=" & CTDbl(boardHightTop / 1000 + boardHightDown / 1000) &
                                    "+顶部梁=" & CTDbl(girderHightTop / 1000 + girderHightDown / 1000) &
                                    "+顶部板=" & CTDbl(curLengthDT / 1000) &
                                    "+顶部墙=" & CTDbl(dtLen / 1000) &
                                    "-灰缝带=" & CTDbl(pHeight / 1000) &
                                    "+柱=" & CTDbl(doorWindowBottomDisToZc / 1000) &
                                    "-保温条件=" & CTDbl(AreaCGCondition / 1000) &
                                    "-门窗洞口=" & CTDbl(interHoleArea / 1000 / 1000) &
                                    "-飘窗扣减=" & CTDbl(doorWindowHight / 1000 / 1000) &
                                    "-柱面积=" & CTDbl(dtjbArea / 1000 / 1000) &
                                    "-梁=" & CTDbl(girderArea1 / 1000 / 1000) &
                                    "-板=" & CTDbl(doorWindowAreaTop / 1000 / 1000) &
                                    "-杆=" & CTDbl(doorWindowAreaBottom / 1000 / 1000) &
                                    "-C面=" & CTDbl(templetSideArea / 1000 / 1000) &
                                    "-D面=" & CTDbl(girderArea2 / 1000 / 1000) &
                                    "-P面=" & CTDbl(boardArea2 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(poleArea2 / 1000 / 1000) &
                                    "-K=" & CTDbl(colZlSideArea / 1000 / 1000) &
                                    "-G面=" & CTDbl(zlArea2 / 1000 / 1000) &
                                    "-D面=" & CTDbl(rfqPoleFaceArea / 1000 / 1000) &
                                    "-P面=" & CTDbl(girderArea5 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(boardArea3 / 1000 / 1000) &
                                    "-G面=" & CTDbl(poleArea3 / 1000 / 1000) &
                                    "-D面=" & CTDbl(zlArea3 / 1000 / 1000) &
                                    "-P面=" & CTDbl(rfqPoleFaceArea2 / 1000 / 1000) &
                                    "-楼梯平台板开洞=" & CTDbl(rfqPoleFaceArea3 / 1000 / 1000) &
                                    "-异形烟道=" & CTDbl(rfqPoleFaceArea4 / 1000 / 1000) &
                                    "-异形垃圾道=" & CTDbl(rfqPoleFaceArea5 / 1000 / 1000)
                            End If
                            ' The net perimeter is multiplied by doorWindowBottomDisToZc -
                            ' AreaCGCondition. The hole area is subtracted twice, once for each
                            ' face, and doorWindowHight is added back. Example: 6000 + 6000 =
                            ' 12000 mm times 2700 gives 32,400,000; a hole of 1,800,000 mm²
                            ' removes 3,600,000, and dividing by 1000 twice leaves 28.8 m² before
                            ' the other mm² areas are subtracted.
                            calcResult.result = ((wallOutLen + wallOutLen2 - (boardHightTop + boardHightDown + girderHightTop + girderHightDown) + dtLen - curLengthDT - pHeight * 2) * (doorWindowBottomDisToZc - AreaCGCondition) - interHoleArea * 2 + doorWindowHight) / 1000 / 1000 - dtjbArea / 1000 / 1000 - girderArea1 / 1000 / 1000 -
                                   doorWindowAreaTop / 1000 / 1000 - doorWindowAreaBottom / 1000 / 1000 - templetSideArea / 1000 / 1000 -
                                   girderArea2 / 1000 / 1000 - boardArea2 / 1000 / 1000 - poleArea2 / 1000 / 1000 -
                                   colZlSideArea / 1000 / 1000 - zlArea2 / 1000 / 1000 - rfqPoleFaceArea / 1000 / 1000 -
                                   girderArea5 / 1000 / 1000 - boardArea3 / 1000 / 1000 - poleArea3 / 1000 / 1000 -
                                   zlArea3 / 1000 / 1000 - rfqPoleFaceArea2 / 1000 / 1000 - rfqPoleFaceArea3 / 1000 / 1000 - rfqPoleFaceArea4 / 1000 / 1000 - rfqPoleFaceArea5 / 1000 / 1000
                        Else
                            ' In this arm the text again shows the side lengths, the top terms,
                            ' the height factor under the 柱 label, and each mm² deduction
                            ' converted to m².
                            If isHaveGirder Then
                                calcResult.formula =
                                    "算入保温的" & wallSideFlag & "=" & CTDbl(wallOutLen / 1000 + wallOutLen2 / 1000) &
                                    "+顶部板周长=" & CTDbl(boardHightTop / 1000 + boardHightDown / 1000) &
                                    "+顶部梁=" & CTDbl(girderHightTop / 1000 + girderHightDown / 1000) &
                                    "+顶部墙=" & CTDbl(dtLen / 1000) &
                                    "+顶部板=" & CTDbl(curLengthDT / 1000) &
                                    "-灰缝带=" & CTDbl(pHeight / 1000) &
                                    "+柱=" & CTDbl(doorWindowBottomDisToZc / 1000) &
                                    "-保温条件=" & CTDbl(AreaCGCondition / 1000) &
                                    "-门窗洞口=" & CTDbl(interHoleArea / 1000 / 1000) &
                                    "-飘窗扣减=" & CTDbl(doorWindowHight / 1000 / 1000) &
                                    "-柱面积=" & CTDbl(dtjbArea / 1000 / 1000) &
                                    "-梁=" & CTDbl(girderArea1 / 1000 / 1000) &
                                    "-板=" & CTDbl(doorWindowAreaTop / 1000 / 1000) &
                                    "-杆=" & CTDbl(doorWindowAreaBottom / 1000 / 1000) &
                                    "-C面=" & CTDbl(templetSideArea / 1000 / 1000) &
                                    "-D面=" & CTDbl(girderArea2 / 1000 / 1000) &
                                    "-P面=" & CTDbl(boardArea2 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(poleArea2 / 1000 / 1000) &
                                    "-K=" & CTDbl(colZlSideArea / 1000 / 1000) &
                                    "-G面=" & CTDbl(zlArea2 / 1000 / 1000) &
                                    "-D面=" & CTDbl(rfqPoleFaceArea / 1000 / 1000) &
                                    "-P面=" & CTDbl(girderArea5 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(boardArea3 / 1000 / 1000) &
                                    "-G面=" & CTDbl(poleArea3 / 1000 / 1000) &
                                    "-D面=" & CTDbl(zlArea3 / 1000 / 1000) &
                                    "-P面=" & CTDbl(rfqPoleFaceArea2 / 1000 / 1000) &
                                    "-楼梯平台板开洞=" & CTDbl(rfqPoleFaceArea3 / 1000 / 1000) &
                                    "-异形烟道=" & CTDbl(rfqPoleFaceArea4 / 1000 / 1000) &
                                    "-异形垃圾道=" & CTDbl(rfqPoleFaceArea5 / 1000 / 1000)
                            Else
                                calcResult.formula =
                                    "算入保温的" & wallSideFlag & "=" & CTDbl(wallOutLen / 1000 + wallOutLen2 / 1000) &
                                    "+顶部板周长=" & CTDbl(boardHightTop / 1000 + boardHightDown / 1000) &
                                    "+顶部梁=" & CTDbl(girderHightTop / 1000 + girderHightDown / 1000) &
                                    "+顶部墙=" & CTDbl(dtLen / 1000) &
                                    "+顶部板=" & CTDbl(curLengthDT / 1000) &
                                    "-灰缝带=" & CTDbl(pHeight / 1000) &
                                    "+柱=" & CTDbl(doorWindowBottomDisToZc / 1000) &
                                    "-保温条件=" & CTDbl(AreaCGCondition / 1000) &
                                    "-门窗洞口=" & CTDbl(interHoleArea / 1000 / 1000) &
                                    "-飘窗扣减=" & CTDbl(doorWindowHight / 1000 / 1000) &
                                    "-柱面积=" & CTDbl(dtjbArea / 1000 / 1000) &
                                    "-梁=" & CTDbl(girderArea1 / 1000 / 1000) &
                                    "-板=" & CTDbl(doorWindowAreaTop / 1000 / 1000) &
                                    "-杆=" & CTDbl(doorWindowAreaBottom / 1000 / 1000) &
                                    "-C面=" & CTDbl(templetSideArea / 1000 / 1000) &
                                    "-D面=" & CTDbl(girderArea2 / 1000 / 1000) &
                                    "-P面=" & CTDbl(boardArea2 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(poleArea2 / 1000 / 1000) &
                                    "-K=" & CTDbl(colZlSideArea / 1000 / 1000) &
                                    "-G面=" & CTDbl(zlArea2 / 1000 / 1000) &
                                    "-D面=" & CTDbl(rfqPoleFaceArea / 1000 / 1000) &
                                    "-P面=" & CTDbl(girderArea5 / 1000 / 1000) &
                                    "-Z面=" & CTDbl(boardArea3 / 1000 / 1000) &
                                    "-G面=" & CTDbl(poleArea3 / 1000 / 1000) &
                                    "-D面=" & CTDbl(zlArea3 / 1000 / 1000) &
                                    "-P面=" & CTDbl(rfqPoleFaceArea2 / 1000 / 1000) &
                                    "-楼梯平台板开洞=" & CTDbl(rfqPoleFaceArea3 / 1000 / 1000) &
                                    "-异形烟道=" & CTDbl(rfqPoleFaceArea4 / 1000 / 1000) &
                                    "-异形垃圾道=" & CTDbl(rfqPoleFaceArea5 / 1000 / 1000)
                            End If
                            ' Same expression and units as the other arm of the downHeight test.
                            ' Every mm² term is divided by 1000 twice, so all terms are in m² when
                            ' they are subtracted.
                            calcResult.result =
                                ((wallOutLen + wallOutLen2 - (boardHightTop + boardHightDown + girderHightTop + girderHightDown) + dtLen - curLengthDT - pHeight * 2) * (doorWindowBottomDisToZc - AreaCGCondition) - interHoleArea * 2 +
                                 doorWindowHight) / 1000 / 1000 - dtjbArea / 1000 / 1000 - girderArea1 /
                                1000 / 1000 - doorWindowAreaTop / 1000 / 1000 - doorWindowAreaBottom / 1000 / 1000 -
                                templetSideArea / 1000 / 1000 - girderArea2 / 1000 / 1000 - boardArea2 / 1000 / 1000 -
                                poleArea2 / 1000 / 1000 - colZlSideArea / 1000 / 1000 - zlArea2 / 1000 / 1000 -
                                rfqPoleFaceArea / 1000 / 1000 - girderArea5 / 1000 / 1000 -
                                boardArea3 / 1000 / 1000 -
                                poleArea3 / 1000 / 1000 - zlArea3 / 1000 / 1000 - rfqPoleFaceArea2 / 1000 / 1000 - rfqPoleFaceArea3 / 1000 / 1000 - rfqPoleFaceArea4 / 1000 / 1000 - rfqPoleFaceArea5 / 1000 / 1000
                        End If
                    End If

                    ' The 方式四 split uses cgSplitMethod, not cgAreaMethod, so it can apply on any
                    ' path that reached this point. The formula is wrapped with wallMoreThanFlag
                    ' and wallMulFlag, followed by nodeNum.
                    If cgSplitMethod.mode = "方式四" Then
                        calcResult.formula = wallMoreThanFlag & calcResult.formula & wallMulFlag & nodeNum
                        ' For example, a result of 28.8 with nodeNum 3 becomes 86.4. With
                        ' ZJCCondition not positive, nodeNum is still 0 and the result becomes 0.
                        calcResult.result *= nodeNum
                    End If
                End If
            End If
        End If
    End Sub

End Class
