' Computes a girder's mould area for one counting item and writes the formula text, numeric
' result, remark and characteristic into calcResult. The rule list arrRule first decides which
' neighbouring-element collections are attached, both to a GirderModuleInterElem and to local
' collections. It also decides whether the girder takes a short path through CalcGirderMould.
' Otherwise, when a height, board-thickness and cross-section gate passes, a chain of helpers runs
' in a fixed order, sharing intersection collections (colCurInterElem, colParams, colParams1) and
' colAreaInfo, and each adds deduction lengths or areas. One of four formulas, picked by whether
' the bottom face counts and whether crossing girders apply, combines those totals, and two
' check-content calls finish the record.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports ProjectXmlAndImge
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports CadLib
Imports CommonLib

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "筏板按面积"
    ''' <summary>
    ''' calcResult is the output. Remark is appended to, characteristic is replaced, and formula and
    ''' result are overwritten only on branches whose conditions pass. A girder that passes none of
    ''' them keeps the formula and result it came in with, apart from whatever the two closing
    ''' check-content calls do. width, height, length, curEle, UpHeight and zcDownHeight are class
    ''' members and are read here, not passed in.
    ''' </summary>
    Private Sub CalcKjlGDCGArea( _
    ByVal listSideFace As List(Of Face), ByVal bottom As Face, _
    ByVal girderSides() As CadLib.GraphicsBlock, ByVal dtLines() As CadLib.GraphicsBlock, ByVal xs As Integer, _
    ByVal isAnGirder As Boolean, _
    ByVal zcHeight As Double, ByVal zcHeightCondition As Double, ByVal plyCondition As Double, _
    ByVal crossCondition As Double, ByVal arrRule As ArrayList, ByVal thickestBoardPly As Double, _
    ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection, _
    ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, _
    ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection, _
    ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, _
    ByVal cgSplitMethod As CalcMethod, ByVal cgAddFloorMethod As CalcMethod, ByRef calcResult As CalcResult, _
    ByVal countItem As String, ByVal zccgHeightCondition As Double, ByVal sizeCondition As Boolean, _
    ByVal characteristic As String)

        ' Carries the neighbour collections that the rule checks switch on. The short path hands
        ' it to CalcGirderMould, the polygon step hands it to GetPolygonGirderIntersectMouldArea2,
        ' and CalcModulePoleWallArea receives several of its fields one by one.
        Dim GirderMldInterElem As GirderModuleInterElem = New GirderModuleInterElem
        ' Length returned by CalcHJDLen1. All four result formulas subtract it from length before
        ' multiplying by the section perimeter.
        Dim len As Double
        ' Filled only on the crossing-girder path and subtracted from length in the two
        ' crossing-girder formulas.
        Dim girderLength As Double
        ' Deduction area for the two crossing-girder formulas. The side-sub area from
        ' GetGirderSideSubModule is added to it before use.
        Dim crossGirderArea As Double
        ' Added, not subtracted, and only in the bottom-face crossing-girder formula.
        Dim crossArea As Double
        ' girderSubLen and girderSubBoardLen below are filled on the parallel-girder path and
        ' subtracted from length in the two non-crossing formulas.
        Dim girderSubLen As Double
        Dim girderSubBoardLen As Double
        ' Deduction area for the two non-crossing formulas. Like crossGirderArea, it also receives
        ' the side-sub area.
        Dim garea As Double
        ' Sum of the two values returned by GetGirderSideSubModule, one per girder side. Every
        ' result formula subtracts it.
        Dim sgAreaInfoLineSub As Double
        Dim areaSubTotal As Double
        Dim sideAreaSubTotal As Double
        Dim sideRebateArea As Double
        Dim sgGirderAreaSubTotal As Double
        Dim dblGirderLen As Double
        Dim totalPolyArea As Double
        Dim crossSubArea As Double
        Dim dblGirderEndBoardLen As Double
        Dim endPointLen As Double
        ' One collection shared by every helper below, which all receive it. It is finally handed
        ' to GetDedectionsCheckContent together with listSideFace.
        Dim colAreaInfo As New Collection
        ' Set True when any of several rules finds at least one relevant element. Together with
        ' isAnGirder False, it sends the girder down the short CalcGirderMould path, which exits
        ' early.
        Dim isCalcGirder As Boolean = False

        ' These local collections stay Nothing unless the matching rule is in arrRule, and they
        ' are handed to the helpers in that state.
        Dim colInterPole As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterBoard As Collection = Nothing
        Dim colInterHJD As Collection = Nothing
        Dim colInterTYTG As Collection = Nothing
        Dim colInterYX As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim colInterLJYParam As Collection = Nothing
        Dim colInterYP As Collection = Nothing
        Dim colInterGirder1 As Collection = Nothing
        Dim colInterGirderParam As Collection = Nothing
        Dim colInterStairsLanding As Collection = Nothing

        ' isCrossGirder and isParallelGirder choose which end-deduction helper runs and which
        ' formula family is used. isFacesCondition adds the bottom face (width) to the perimeter.
        Dim isCrossGirder As Boolean = False
        Dim isParallelGirder As Boolean = False
        Dim isFacesCondition As Boolean = False
        Dim isYangUFaceCondiiton As Boolean = False
        ' One flag per wall rule. Several may be True together, and all four are always passed as
        ' a set to CalcGirderMould, CalcModulePoleWallArea and
        ' GetPolygonGirderIntersectMouldArea2.
        Dim isInterTWall25 As Boolean = False
        Dim isInterTWall26 As Boolean = False
        Dim isInterTWall27 As Boolean = False
        Dim isInterTWall28 As Boolean = False

        ' Stays 0 unless rule kj3 is present. While it is 0, any test of it against a positive
        ' plyCondition with ">" fails.
        Dim sgThickestBoardPly As Double = 0

        ' A Nothing or empty rule list leaves every flag False and every collection Nothing. The
        ' gate below can still pass through zcHeight or sizeCondition.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Counts slanted columns among colKQZ. The column collection is attached whenever the
            ' rule is present, but only a count above zero sets isCalcGirder.
            If arrRule.Contains(xRule.kjl25_xbla) Then
                colInterPole = colKQZ
                GirderMldInterElem.colInterPole = colKQZ

                Dim kieCnt As Double = 0
                For Each e As Element In colKQZ
                    If TypeOf e Is FamilyInstance AndAlso CType(e, FamilyInstance).IsSlantedColumn Then
                        kieCnt += 1
                    End If
                Next
                If kieCnt > 0 Then
                    isCalcGirder = True
                End If
            End If

            ' Rules like this one attach only what FilterIntersectElement returns for curEle.
            ' Other rules below attach the whole collection, and isCalcGirder is raised only when
            ' the attached collection has at least one element.
            If arrRule.Contains(xRule.kg4) Then
                GirderMldInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not GirderMldInterElem.colInterZM Is Nothing AndAlso GirderMldInterElem.colInterZM.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.qiaoTi2) Then
                GirderMldInterElem.colInterStairs = colStairs
                If Not GirderMldInterElem.colInterStairs Is Nothing AndAlso GirderMldInterElem.colInterStairs.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            ' All four wall rules point colInterTWall at the same colTwall, so they differ only in
            ' which flag they raise.
            If arrRule.Contains(xRule.sq2) Then '剪力墙
                colInterTWall = colTwall
                GirderMldInterElem.colInterTWall = colTwall
                isInterTWall25 = True
            End If

            If arrRule.Contains(xRule.twall_qx19_zd19) OrElse arrRule.Contains(xRule.dlz1) Then
                colInterTWall = colTwall
                GirderMldInterElem.colInterTWall = colTwall
                isInterTWall26 = True
            End If

            If arrRule.Contains(xRule.twallccqtb2) Then
                colInterTWall = colTwall
                GirderMldInterElem.colInterTWall = colTwall
                isInterTWall27 = True
            End If

            If arrRule.Contains(xRule.twallceng) Then
                colInterTWall = colTwall
                GirderMldInterElem.colInterTWall = colTwall
                isInterTWall28 = True
            End If

            ' Sets only the local girder collection. It raises neither crossing nor parallel mode
            ' and leaves GirderMldInterElem.colInterGirder1 untouched.
            If arrRule.Contains(xRule.kg9) Then 'bGirder
                colInterGirder1 = colGirder
            End If

            ' The only place sgThickestBoardPly takes a value, which feeds every ply comparison
            ' later.
            If arrRule.Contains(xRule.kj3) Then
                colInterBoard = colFloor
                GirderMldInterElem.colInterBoard = colFloor
                sgThickestBoardPly = thickestBoardPly
            End If

            If arrRule.Contains(xRule.tpjj27) Then
                GirderMldInterElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not GirderMldInterElem.colInterMTJ Is Nothing AndAlso GirderMldInterElem.colInterMTJ.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.cdlpj_qtb1) OrElse arrRule.Contains(xRule.cdlpj_xbyp2) Then
                GirderMldInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not GirderMldInterElem.colInterDLJC Is Nothing AndAlso GirderMldInterElem.colInterDLJC.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.cmzj_ty1) Then
                GirderMldInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not GirderMldInterElem.colInterJSJ Is Nothing AndAlso GirderMldInterElem.colInterJSJ.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.jmjc_ty2) Then
                GirderMldInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not GirderMldInterElem.colInterJCL Is Nothing AndAlso GirderMldInterElem.colInterJCL.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.txjc_ty1) OrElse arrRule.Contains(xRule.txjc_xbyp2) Then
                GirderMldInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not GirderMldInterElem.colInterTXJC Is Nothing AndAlso GirderMldInterElem.colInterTXJC.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.sbjckjlqtb2) Then
                GirderMldInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not GirderMldInterElem.colInterSBJC Is Nothing AndAlso GirderMldInterElem.colInterSBJC.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.kg26) Then
                colInterHJD = colHJD
                GirderMldInterElem.colInterHJD = colHJD
            End If

            ' The local collection receives the parameter collection colTYTGParam while the module
            ' object gets the element collection colTYTG. Rule kjlqtb10 follows the same split for
            ' colYXParam and colYX.
            If arrRule.Contains(xRule.kg27) Then
                colInterTYTG = colTYTGParam
                GirderMldInterElem.colInterTYTG = colTYTG
            End If

            If arrRule.Contains(xRule.kjlqtb6) Then
                isFacesCondition = True
            End If

            ' Both this rule and kjl17 set colInterGirder1 to colGirder and colInterGirderParam to
            ' colParallelGirderParam. When both are present, crossing mode wins, because the
            ' parallel block below also requires Not isCrossGirder.
            If arrRule.Contains(xRule.kjlqtb5) Then 'CrossGirder
                colInterGirder1 = colGirder
                colInterGirderParam = colParallelGirderParam
                GirderMldInterElem.colInterGirder1 = colCrossGirder1
                GirderMldInterElem.colInterGirder2 = colCrossGirder2
                isCrossGirder = True
            End If

            If arrRule.Contains(xRule.kjl17) Then 'ParallelGirder
                colInterGirder1 = colGirder
                colInterGirderParam = colParallelGirderParam
                GirderMldInterElem.colInterGirder1 = colCrossGirder1
                isParallelGirder = True
            End If

            If arrRule.Contains(xRule.kjl7) Then
                isYangUFaceCondiiton = True
            End If

            If arrRule.Contains(xRule.kjlqtb2) Then '踏步板
                colInterStairsLanding = colStairsLanding
                GirderMldInterElem.colInterStairsLanding = colStairsLanding
            End If

            If arrRule.Contains(xRule.kjlqtb10) Then
                colInterYX = colYXParam
                GirderMldInterElem.colInterYX = colYX
            End If

            ' Sets both the parameter and element collections, so GetGirderSideSubModule and
            ' GetGirderBottomSubArea each get the kind they are passed.
            If arrRule.Contains(xRule.yixingdong) Then
                colInterLJYParam = colLJYParam
                colInterLJY = colLJY
                GirderMldInterElem.colInterLJY = colLJY
            End If

            If arrRule.Contains(xRule.kjlqtb11) Then 'bYp
                colInterYP = colYP
                GirderMldInterElem.colInterYP = colYP
            End If

            If arrRule.Contains(xRule.kjlqtb12) Then
                GirderMldInterElem.colInterYZZ = colYZZ
            End If

            If arrRule.Contains(xRule.kjlqtb13) Then
                GirderMldInterElem.colInterYZL = colYZL
            End If

            ' This rule and kjlyzneq both copy into the same colInterYZQ target.
            If arrRule.Contains(xRule.kjlqtb14) Then
                CopyCollection(colYZQ, GirderMldInterElem.colInterYZQ)
            End If

            If arrRule.Contains(xRule.kjlyzneq) Then
                CopyCollection(colYZNEQ, GirderMldInterElem.colInterYZQ)
            End If

            If arrRule.Contains(xRule.kjlqtb16) Then
                GirderMldInterElem.colInterYZB = colYZB
            End If

            ' kjlqtb17, kjlqtb18 and lfs each raise isCalcGirder only when their attached
            ' collection is non-empty.
            If arrRule.Contains(xRule.kjlqtb17) Then
                GirderMldInterElem.colInterYZYTB = colYZYTB
                If Not GirderMldInterElem.colInterYZYTB Is Nothing AndAlso GirderMldInterElem.colInterYZYTB.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.kjlqtb18) Then
                GirderMldInterElem.colInterYZKTB = colYZKTB
                If Not GirderMldInterElem.colInterYZKTB Is Nothing AndAlso GirderMldInterElem.colInterYZKTB.Count > 0 Then
                    isCalcGirder = True
                End If
            End If

            If arrRule.Contains(xRule.lfs) Then
                GirderMldInterElem.colInterYZLT = colYZLT
                If Not GirderMldInterElem.colInterYZLT Is Nothing AndAlso GirderMldInterElem.colInterYZLT.Count > 0 Then
                    isCalcGirder = True
                End If
            End If
        End If

        ' These deduction totals start at zero and are raised only by CalcModulePoleWallArea on
        ' the detailed path. Each is subtracted in the result formulas.
        Dim areaYZYTB As Double = 0
        Dim sgTotalRebateAreaDbl1 As Double = 0 '过梁跟柱子,剪力墙的所有交集的扣减面积
        Dim areaBoardRebate As Double = 0
        Dim areaYZB As Double = 0
        Dim areaYZNEQ As Double = 0 '圆柱内柱的单侧内面积
        Dim areaYZK As Double = 0
        Dim totalEW As Double = 0
        ' Count handed to GetAddfloor. If GetAddfloor never runs, it stays 0, and split mode
        ' (m_str39) would multiply the result by 0.
        Dim add As Integer = 0


        ' Example with zcHeight 3000, zccgHeightCondition and zcHeightCondition both 3600, kj3
        ' absent (ply 0) and plyCondition 120: the first two tests fail, and the third passes only
        ' if width*height (300*800 = 240000) exceeds crossCondition. zcHeight equal to
        ' zcHeightCondition fails both middle tests. Every result branch below requires zcHeight >
        ' zccgHeightCondition, which makes this gate True, so those formulas always see totals
        ' computed here.
        If (zcHeight > zccgHeightCondition) OrElse (zcHeight < zcHeightCondition And sgThickestBoardPly > plyCondition) OrElse (zcHeight < zcHeightCondition And sgThickestBoardPly < plyCondition And width * height > crossCondition) OrElse sizeCondition Then

            ' Short path. The girder is measured as a plain prism, and CalcGirderMould handles the
            ' neighbour deductions.
            If isCalcGirder AndAlso Not isAnGirder Then
                ' Unlike the detailed path, this remark is added only when zcHeight also exceeds
                ' PubModule.CGCondition.
                If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                    calcResult.remark = calcResult.remark & m_str74 & CTDbl(zcHeight) & m_str75
                End If
                ' add is filled only when ZJCCondition is positive. The characteristic is then
                ' rebuilt from the passed-in characteristic, not appended.
                If PubModule.ZJCCondition > 0 Then
                    calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, PubModule.CGCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, add) & m_str6
                    calcResult.characteristic = characteristic & m_str16 & CStr(add) & m_str7
                End If
                ' Example: width 300, height 600, length 6000 gives (2*0.6 + 0.3)*6 = 9.0 with the
                ' bottom face, and 2*0.6*6 = 7.2 without it.
                If isFacesCondition Then
                    calcResult.formula = m_str15 & CTDbl(width / 1000) &
                        m_str8 & CTDbl(height / 1000) &
                        m_str9 & CTDbl(length / 1000)
                    calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcResult.formula = m_str10 & CTDbl(height / 1000) & m_str11 & CTDbl(length / 1000)
                    calcResult.result = 2 * (height / 1000) * (length / 1000)
                End If

                ' Runs after the base formula and result are written and receives calcResult, so
                ' the split-mode scaling below applies to whatever it leaves there.
                CalcGirderMould(GirderMldInterElem, isInterTWall25, isInterTWall26, isInterTWall27, isInterTWall28, isFacesCondition, isYangUFaceCondiiton, countItem, calcResult)

                ' Split mode wraps the formula text and multiplies the result by add, e.g. 7.2
                ' with add 3 becomes 21.6.
                If cgSplitMethod.mode = m_str39 Then
                    calcResult.formula = m_str40 & calcResult.formula & m_str41 & CStr(add)
                    calcResult.result = calcResult.result * add
                End If
                ' Leaving here skips the detailed path, all four result formulas and both
                ' check-content calls at the end.
                Exit Sub
            End If

            ' On the detailed path, this remark depends only on isGirderAmountByHeight, not on
            ' CGCondition.
            If isGirderAmountByHeight Then
                calcResult.remark = calcResult.remark & m_str74 & CTDbl(zcHeight) & m_str75
            End If

            Dim girderLines As CadLib.GraphicsBlock() = Nothing
            Dim colCurInterElem As Collection = Nothing
            Dim colParams As Collection = Nothing
            Dim colParams1 As Collection = Nothing
            Dim colHJDInterElem As Collection = Nothing
            ' girderLines starts as Nothing and is then handed to every later helper. colInterHJD
            ' is Nothing unless rule kg26 is present.
            len = CalcHJDLen1(colInterHJD, girderLines, colCurInterElem, colHJDInterElem, colAreaInfo)
            '主梁筏板相交计算筏板宽扣减
            AddParam(colParams, colCurInterElem)
            ' colParams goes with girderSides(0) and colParams1 with girderSides(1). Both receive
            ' the same intersections so each side's deduction takes them into account.
            AddParam(colParams1, colCurInterElem)

            ' Runs before the crossing and parallel steps, so it sees only the intersections
            ' gathered so far. It receives the deduction totals that every result formula
            ' subtracts.
            CalcModulePoleWallArea(curEle, girderSides, isFacesCondition, False, isInterTWall25, isInterTWall26, isInterTWall27, isInterTWall28, _
                                   GirderMldInterElem.colInterYZL, colInterPole, colInterTWall, False, PubModule.CGCondition, zcDownHeight, _
                                   girderLines, sgTotalRebateAreaDbl1, areaYZK, totalEW, _
                                   colCurInterElem, colParams, colParams1, colAreaInfo, areaBoardRebate, _
                                   GirderMldInterElem.colInterYZQ, areaYZNEQ, GirderMldInterElem.colInterYZB, areaYZB, areaYZYTB, GirderMldInterElem.colInterYZZ)

            '主梁之间相交的筏板计算宽度
            '主梁筏板相交计算筏板宽扣减
            Dim colCurInterElem1 As Collection = Nothing
            ' Crossing mode measures the girder length covered by crossing girders (girderLength)
            ' and the related areas.
            If isCrossGirder Then
                Dim dblGirderUpRelative As Boolean = False '主梁上平面比相交筏板上平面高
                GetCrossGirderLengthArea2017_New(curEle, girderSides, isFacesCondition, dblGirderUpRelative, girderLines, _
                                         colParams, colParams1, _
                                         colInterGirder1, girderLength, crossGirderArea, crossSubArea, colCurInterElem1, crossArea, 0, colAreaInfo)
                '主梁与筏板相交的筏板宽扣减
                AddParam(colCurInterElem, colCurInterElem1)
                ' Merges the crossing intersections into all three collections, so the side and
                ' bottom deductions below see them.
                AddParam(colParams, colCurInterElem1)
                AddParam(colParams1, colCurInterElem1)
            End If
            '主梁与主梁端部的筏板计算宽度
            If Not isCrossGirder AndAlso isParallelGirder Then
                ' Parallel mode runs only without crossing mode. It works through
                ' GetCrossGirderLength and then SubEndPointGirder.
                Dim arrCrossInter1 As ElementArray = New ElementArray
                Dim arrBoard1 As ElementArray = New ElementArray
                Dim colInterSuppType As Collection = Nothing
                GetCrossGirderLength(colInterGirder1, girderSides, isFacesCondition, colParams, _
                                 colParams1, girderLines, girderSubLen, girderSubBoardLen, _
                                 arrCrossInter1, arrBoard1, _
                                 colCurInterElem1, dblGirderEndBoardLen, garea, colInterSuppType, colAreaInfo)


                ' Must follow GetCrossGirderLength, since it takes the crossing arrays, support
                ' types and sub-lengths that call was given.
                SubEndPointGirder(curEle, girderLines, arrCrossInter1, arrBoard1, _
                                  girderSubBoardLen, girderSubLen, endPointLen, colCurInterElem1, _
                                  colInterSuppType, colAreaInfo)

                '主梁与筏板相交的筏板宽扣减
                AddParam(colCurInterElem, colCurInterElem1)
                AddParam(colParams, colCurInterElem1)
                AddParam(colParams1, colCurInterElem1)
            End If
            '计算侧面积，筏板圈梁分开算梁的侧面积
            Dim dblSideSubArea As Double = 0
            ' When girderSides is present, it must hold at least two entries, because indices 0
            ' and 1 are both read.
            If Not girderSides Is Nothing Then
                ' Both side calls share the same ByRef accumulators (dblSideSubArea, areaSubTotal,
                ' sideAreaSubTotal and others), so these end up as totals over both sides.
                sgAreaInfoLineSub += GetGirderSideSubModule(curEle, girderSides(0), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterGirderParam, _
                                                            colParams, colInterTYTG, colInterYX, colInterLJYParam, colInterYP, False, dblSideSubArea, areaSubTotal, sideAreaSubTotal, sideRebateArea, sgGirderAreaSubTotal, dblGirderLen, colAreaInfo)
                sgAreaInfoLineSub += GetGirderSideSubModule(curEle, girderSides(1), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterGirderParam, _
                                                            colParams1, colInterTYTG, colInterYX, colInterLJYParam, colInterYP, False, dblSideSubArea, areaSubTotal, sideAreaSubTotal, sideRebateArea, sgGirderAreaSubTotal, dblGirderLen, colAreaInfo)
            End If

            ' The bottom deduction is computed only when the bottom face is part of the area.
            If isFacesCondition Then '判断是否算梁的底面积
                ' Adds to sgGirderAreaSubTotal and is given the running sgAreaInfoLineSub from the
                ' side step.
                sgGirderAreaSubTotal += GetGirderBottomSubArea(colInterLJY, colCurInterElem, colInterBoard, colInterGirderParam, colInterGirderParam, dblSideSubArea, sgAreaInfoLineSub, colAreaInfo)
            End If

            ' The side-sub area is added to both crossing and parallel deductions. Each formula
            ' subtracts only one of crossGirderArea or garea, so it is never deducted twice.
            crossGirderArea += dblSideSubArea
            garea += dblSideSubArea

            ' totalPolyArea is reset and recomputed here, and every result formula adds it.
            If isYangUFaceCondiiton Then
                '计算异型面积
                totalPolyArea = 0

                Dim totalPloyLen As Double = 0
                Dim totalPloyGirderLen As Double = 0
                Dim colPolyGirderParam As Collection = Nothing
                Dim bottomFace As Face = Nothing
                Dim areaPolyGirderLen As Double = 0
                Dim totalPloyGirderWidth As Double = 0
                Dim sideFaces As List(Of Face) = New List(Of Face)
                Dim faceColPolyline As New Collection
                '得到异型凌的总面积，内部异型凌长，总周长，梁边的异型面积长，梁跟异型面相交长度
                GetPolygonGirderMBLength(PubModule.m_app, curEle, totalPloyLen, 0, totalPloyGirderLen, colPolyGirderParam, bottomFace, areaPolyGirderLen, totalPloyGirderWidth, listSideFace, sideFaces)
                ' Uses the bottom face and girder parameters found by GetPolygonGirderMBLength
                ' just above, so the two calls must stay in this order.
                GetPolygonGirderIntersectMouldArea2(curEle, isInterTWall25, isInterTWall26, isInterTWall27, isInterTWall28, isYangUFaceCondiiton, _
                                                    colPolyGirderParam, GirderMldInterElem, isFacesCondition, _
                                                    bottomFace, totalPolyArea, colAreaInfo, countItem, False)
            End If
        End If

        ' Four result branches: with or without bottom face, each with or without crossing
        ' girders. All require Not isAnGirder and zcHeight > zccgHeightCondition.
        If isFacesCondition Then
            If isCrossGirder Then
                ' With crossing mode and bottom face: when these tests fail, this block does
                ' nothing, and the other branches are not tried.
                If Not isAnGirder AndAlso zcHeight > zccgHeightCondition Then
                    calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, add) & m_str6
                    calcResult.characteristic = characteristic & m_str16 & CStr(add) & m_str7
                    ' A second test similar to the gate, but with ">" throughout and without its
                    ' combined clauses. If it fails, only the remark and characteristic are
                    ' updated.
                    If zcHeight > zcHeightCondition OrElse sgThickestBoardPly > plyCondition OrElse width * height > crossCondition OrElse sizeCondition Then
                        calcResult.formula = m_str76 & CTDbl(width / 1000) &
                            m_str77 & CTDbl(height / 1000) &
                            m_str78 & CTDbl(length / 1000) &
                            m_str79 & CTDbl(girderLength / 1000) &
                            m_str80 & CTDbl(len / 1000) &
                            m_str81 & CTDbl(crossGirderArea / 1000 / 1000) &
                            m_str82 & CTDbl(areaYZYTB / 1000 / 1000) &
                            m_str83 & CTDbl(sgTotalRebateAreaDbl1 / 1000 / 1000) &
                            m_str84 & CTDbl(areaBoardRebate / 1000 / 1000) &
                            m_str85 & CTDbl(areaYZB / 1000 / 1000) &
                            m_str86 & CTDbl(areaYZNEQ / 1000 / 1000) &
                            m_str87 & CTDbl(areaYZK / 1000 / 1000) &
                            m_str88 & CTDbl(totalEW / 1000 / 1000) &
                            m_str89 & CTDbl(sgAreaInfoLineSub / 1000 / 1000) &
                            m_str90 & CTDbl(areaSubTotal / 1000 / 1000) &
                            m_str91 & CTDbl(sideAreaSubTotal / 1000 / 1000) &
                            m_str92 & CTDbl(sgGirderAreaSubTotal / 1000 / 1000) &
                            m_str93 & CTDbl(sideRebateArea / 1000 / 1000) &
                            m_str94 & CTDbl(dblGirderLen / 1000 / 1000) &
                            m_str95 & CTDbl(crossArea / 1000 / 1000) &
                            m_str96 & CTDbl(totalPolyArea / 1000 / 1000)
                        ' Each area total is divided by 1000 twice, matching the length scale.
                        ' Example: width 300, height 600, length 6000, girderLength 400, len 0 and
                        ' no deductions gives 1500*5600 = 8,400,000, so 8.4.
                        calcResult.result = ((width + 2 * height) * (length - girderLength - len) + crossArea + totalPolyArea - areaYZYTB - sgTotalRebateAreaDbl1 - areaBoardRebate - areaYZB - areaYZNEQ - crossGirderArea - areaYZK - totalEW - sgAreaInfoLineSub - areaSubTotal - sideAreaSubTotal - sgGirderAreaSubTotal - sideRebateArea - dblGirderLen) / 1000 / 1000
                        If cgSplitMethod.mode = m_str39 Then
                            calcResult.formula = m_str40 & calcResult.formula & m_str41 & CStr(add)
                            calcResult.result = calcResult.result * add
                        End If
                    End If
                End If
            ElseIf Not isAnGirder AndAlso zcHeight > zccgHeightCondition Then
                calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, add) & m_str6
                calcResult.characteristic = characteristic & m_str16 & CStr(add) & m_str7
                If zcHeight > zcHeightCondition OrElse sgThickestBoardPly > plyCondition OrElse width * height > crossCondition OrElse sizeCondition Then
                    calcResult.formula = m_str76 & CTDbl(width / 1000) &
                        m_str77 & CTDbl(height / 1000) &
                        m_str78 & CTDbl(length / 1000) &
                        m_str97 & CTDbl(girderSubLen / 1000) &
                        m_str98 & CTDbl(girderSubBoardLen / 1000) &
                        m_str80 & CTDbl(len / 1000) &
                        m_str99 & CTDbl(areaYZYTB / 1000 / 1000) &
                        m_str83 & CTDbl(sgTotalRebateAreaDbl1 / 1000 / 1000) &
                        m_str84 & CTDbl(areaBoardRebate / 1000 / 1000) &
                        m_str85 & CTDbl(areaYZB / 1000 / 1000) &
                        m_str86 & CTDbl(areaYZNEQ / 1000 / 1000) &
                        m_str87 & CTDbl(areaYZK / 1000 / 1000) &
                        m_str88 & CTDbl(totalEW / 1000 / 1000) &
                        m_str100 & CTDbl(garea / 1000 / 1000) &
                        m_str89 & CTDbl(sgAreaInfoLineSub / 1000 / 1000) &
                        m_str90 & CTDbl(areaSubTotal / 1000 / 1000) &
                        m_str91 & CTDbl(sideAreaSubTotal / 1000 / 1000) &
                        m_str92 & CTDbl(sgGirderAreaSubTotal / 1000 / 1000) &
                        m_str93 & CTDbl(sideRebateArea / 1000 / 1000) &
                        m_str94 & CTDbl(dblGirderLen / 1000 / 1000) &
                        m_str96 & CTDbl(totalPolyArea / 1000 / 1000)
                    ' Example: width 300, height 600, length 6000, girderSubLen 200,
                    ' girderSubBoardLen 300 and no deductions gives 1500*5500 = 8,250,000, so
                    ' 8.25.
                    calcResult.result = ((width + 2 * height) * (length - girderSubLen - girderSubBoardLen - len) + totalPolyArea - areaYZYTB - sgTotalRebateAreaDbl1 - areaBoardRebate - areaYZB - areaYZNEQ - areaYZK - totalEW - garea - sgAreaInfoLineSub - areaSubTotal - sideAreaSubTotal - sgGirderAreaSubTotal - sideRebateArea - dblGirderLen) / 1000 / 1000
                    If cgSplitMethod.mode = m_str39 Then
                        calcResult.formula = m_str40 & calcResult.formula & m_str41 & CStr(add)
                        calcResult.result = calcResult.result * add
                    End If
                End If
            End If
        ElseIf isCrossGirder Then
            If Not isAnGirder AndAlso zcHeight > zccgHeightCondition Then
                calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, add) & m_str6
                calcResult.characteristic = characteristic & m_str16 & CStr(add) & m_str7
                If zcHeight > zcHeightCondition OrElse sgThickestBoardPly > plyCondition OrElse width * height > crossCondition OrElse sizeCondition Then
                    calcResult.formula = m_str101 & CTDbl(height / 1000) &
                        m_str102 & CTDbl(length / 1000) &
                        m_str80 & CTDbl(len / 1000) &
                        m_str79 & CTDbl(girderLength / 1000) &
                        m_str81 & CTDbl(crossGirderArea / 1000 / 1000) &
                        m_str82 & CTDbl(areaYZYTB / 1000 / 1000) &
                        m_str83 & CTDbl(sgTotalRebateAreaDbl1 / 1000 / 1000) &
                        m_str84 & CTDbl(areaBoardRebate / 1000 / 1000) &
                        m_str85 & CTDbl(areaYZB / 1000 / 1000) &
                        m_str86 & CTDbl(areaYZNEQ / 1000 / 1000) &
                        m_str87 & CTDbl(areaYZK / 1000 / 1000) &
                        m_str88 & CTDbl(totalEW / 1000 / 1000) &
                        m_str89 & CTDbl(sgAreaInfoLineSub / 1000 / 1000) &
                        m_str90 & CTDbl(areaSubTotal / 1000 / 1000) &
                        m_str91 & CTDbl(sideAreaSubTotal / 1000 / 1000) &
                        m_str92 & CTDbl(sgGirderAreaSubTotal / 1000 / 1000) &
                        m_str93 & CTDbl(sideRebateArea / 1000 / 1000) &
                        m_str94 & CTDbl(dblGirderLen / 1000 / 1000) &
                        m_str96 & CTDbl(totalPolyArea / 1000 / 1000)
                    ' Example: height 600, length 6000, girderLength 400 gives 2*600*5600 =
                    ' 6,720,000, so 6.72.
                    calcResult.result = (2 * height * (length - girderLength - len) + totalPolyArea - areaYZYTB - sgTotalRebateAreaDbl1 - areaBoardRebate - areaYZB - areaYZNEQ - crossGirderArea - areaYZK - totalEW - sgAreaInfoLineSub - areaSubTotal - sideAreaSubTotal - sgGirderAreaSubTotal - sideRebateArea - dblGirderLen) / 1000 / 1000
                    If cgSplitMethod.mode = m_str39 Then
                        calcResult.formula = m_str40 & calcResult.formula & m_str41 & CStr(add)
                        calcResult.result = calcResult.result * add
                    End If
                End If
            End If
        ElseIf Not isAnGirder AndAlso zcHeight > zccgHeightCondition Then
            calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, zccgHeightCondition, PubModule.ZJCCondition, cgAddFloorMethod.mode, add) & m_str6
            calcResult.characteristic = characteristic & m_str16 & CStr(add) & m_str7
            ' This branch tests UpHeight - zcDownHeight - sgThickestBoardPly instead of zcHeight.
            ' For example, 4500 - 500 - 200 = 3800 passes against a zcHeightCondition of 3600.
            If UpHeight - zcDownHeight - sgThickestBoardPly > zcHeightCondition OrElse sgThickestBoardPly > plyCondition OrElse width * height > crossCondition OrElse sizeCondition Then
                calcResult.formula = m_str101 & CTDbl(height / 1000) &
                    m_str102 & CTDbl(length / 1000) &
                    m_str80 & CTDbl(len / 1000) &
                    m_str97 & CTDbl(girderSubLen / 1000) &
                    m_str98 & CTDbl(girderSubBoardLen / 1000) &
                    m_str99 & CTDbl(areaYZYTB / 1000 / 1000) &
                    m_str83 & CTDbl(sgTotalRebateAreaDbl1 / 1000 / 1000) &
                    m_str84 & CTDbl(areaBoardRebate / 1000 / 1000) &
                    m_str85 & CTDbl(areaYZB / 1000 / 1000) &
                    m_str86 & CTDbl(areaYZNEQ / 1000 / 1000) &
                    m_str87 & CTDbl(areaYZK / 1000 / 1000) &
                    m_str88 & CTDbl(totalEW / 1000 / 1000) &
                    m_str100 & CTDbl(garea / 1000 / 1000) &
                    m_str89 & CTDbl(sgAreaInfoLineSub / 1000 / 1000) &
                    m_str90 & CTDbl(areaSubTotal / 1000 / 1000) &
                    m_str91 & CTDbl(sideAreaSubTotal / 1000 / 1000) &
                    m_str92 & CTDbl(sgGirderAreaSubTotal / 1000 / 1000) &
                    m_str93 & CTDbl(sideRebateArea / 1000 / 1000) &
                    m_str94 & CTDbl(dblGirderLen / 1000 / 1000) &
                    m_str96 & CTDbl(totalPolyArea / 1000 / 1000)
                ' Same length deductions as the bottom-face parallel formula, but with 2*height as
                ' the perimeter.
                calcResult.result = (2 * height * (length - girderSubLen - girderSubBoardLen - len) + totalPolyArea - areaYZYTB - sgTotalRebateAreaDbl1 - areaBoardRebate - areaYZB - areaYZNEQ - areaYZK - totalEW - garea - sgAreaInfoLineSub - areaSubTotal - sideAreaSubTotal - sgGirderAreaSubTotal - sideRebateArea - dblGirderLen) / 1000 / 1000
                If cgSplitMethod.mode = m_str39 Then
                    calcResult.formula = m_str40 & calcResult.formula & m_str41 & CStr(add)
                    calcResult.result = calcResult.result * add
                End If
            End If
        End If

        ' Reached on every path except the short CalcGirderMould path. It gets the deductions
        ' gathered in colAreaInfo, or an empty collection when the gate failed.
        Call GetDedectionsCheckContent(listSideFace, colAreaInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' Given the face flags and the bottom face, so it can check the face choice behind the
        ' formula written above.
        Call GetSideFaceCheckContent(isFacesCondition, isYangUFaceCondiiton, bottom, calcResult)

    End Sub
#End Region

End Class
