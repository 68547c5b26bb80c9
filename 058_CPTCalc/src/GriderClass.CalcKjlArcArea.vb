' Computes an area result for one girder and writes both a readable formula and its number into
' calcResult. The rule list arrRule decides which neighbouring element collections take part: each
' matching entry puts a collection into a local list or into the GirderModuleInterElem record, and
' sets flags. If a matched element marks slanted intersection and isAnGirder is False, a simple
' width, height and length area is written and CalcGirderMould is called before returning.
' Otherwise a chain of helpers measures deductions in a fixed order, sharing parameter collections
' and colAllInter from one call to the next. The final value is the side-plus-bottom area over the
' net length, plus corner areas, minus every deduction, divided by 1,000,000; two check routines
' then add details to the same calcResult.
Imports System.Collections.ObjectModel
Imports adWindows
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports System.Math
Imports Autodesk.Revit

Partial Public Class GriderClass
    Inherits BaseGraphy

    '定义梁的参数变量；方便以后操作

    '定义梁上的一些构件的集合，偶后续计算使用，而不用再次读取

    '该函数用于计算异形梁
    Private Sub CalcKjlArcArea(ByVal listSideFace As List(Of Face), ByVal bottom As Face, _
                               ByVal girderSides() As GraphicsBlock, ByVal dtLines() As GraphicsBlock, _
                               ByVal xs As Integer, _
                               ByVal isArcgirder As Boolean, ByVal isAnGirder As Boolean, _
                               ByVal arrRule As ArrayList, _
                               ByVal thickestBoardPly As Double, ByVal colParallelGirder As Collection, _
                               ByVal colParallelGirderParam As Collection, _
                               ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, _
                               ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection, _
                               ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, _
                               ByVal colLJYParam As Collection, _
                               ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)

        '柱墙梁板登记，用于显示构件距离
        Dim interElem As New GirderModuleInterElem
        ' Shared intersection record for the whole calculation; it is passed to most helpers below
        ' and finally to GetDedectionsCheckContent, so it is created once here and handed along
        ' rather than rebuilt per call.
        Dim colAllInter As New Collection

        '判断是否有处在斜柱的交点
        Dim bSlantedInter As Boolean = False

        ' Each of these stays Nothing unless a matching rule below assigns it, so later calls see
        ' Nothing for the kinds the rules leave out.
        Dim colYPInter As Collection = Nothing 'ypd
        Dim colKQZinter As Collection = Nothing 'kqz
        Dim colGirderinter As Collection = Nothing 'gir
        Dim colNWAinter As Collection = Nothing 'nea
        Dim colFloorinter As Collection = Nothing 'tdb
        Dim colTwallInter As Collection = Nothing 'twall
        Dim colHoleInter As Collection = Nothing 'hjd
        Dim colTYTGInter As Collection = Nothing 'tytg
        Dim colYXInter As Collection = Nothing 'yx
        Dim colLJYInter As Collection = Nothing 'ljy
        Dim colLJYEleInter As Collection = Nothing 'ljy
        Dim colStairsLandingInter As Collection = Nothing 'sdb

        ' Flags set by the rule checks below. They choose the calculation path: bNoHoleIntersect
        ' counts the bottom, bNoTWallIntersect or bSingleSideMould picks the neighbour-girder
        ' method, and bNoSBIntersect enables the corner area. They are also forwarded to the
        ' helpers.
        Dim bNoTWallIntersect As Boolean = False
        Dim bSingleSideMould As Boolean = False
        Dim bNoHoleIntersect As Boolean = False
        Dim bNoSBIntersect As Boolean = False
        Dim bTWallIntersect As Boolean = False
        Dim bHoleIntersect As Boolean = False
        Dim bSBIntersect As Boolean = False
        Dim bWallSideIntersect As Boolean = False

        ' With arrRule Nothing or empty, no collection is gathered and every flag stays False, so
        ' bSlantedInter is False and the method takes the non-slanted path.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Slanted state comes from counting members of colKQZ that are FamilyInstance with
            ' IsSlantedColumn True; one such column is enough to set bSlantedInter.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                colKQZinter = colKQZ
                interElem.colInterPole = colKQZ
                Dim fCount As Double = 0
                For Each ele As Element In colKQZ
                    'if can cast
                    If TypeOf (ele) Is FamilyInstance Then
                        ' TypeOf guards the DirectCast, so elements that are not FamilyInstance
                        ' are skipped instead of raising InvalidCastException.
                        If DirectCast(ele, FamilyInstance).IsSlantedColumn Then
                            fCount += 1
                        End If
                    End If
                Next
                If fCount > 0 Then
                    bSlantedInter = True
                End If

            End If
            ' From here, several rules run FilterIntersectElement on curEle and a collection not
            ' declared in this method. A non-empty result also sets bSlantedInter, which sends the
            ' girder to the simple branch even without a slanted column.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not interElem.colInterZM Is Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            ' Unlike the filtered kinds, the stairs collection is taken whole, so any non-empty
            ' colStairs sets bSlantedInter.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12908)) Then
                interElem.colInterStairs = colStairs
                If Not interElem.colInterStairs Is Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            ' Either of two rule entries enables this group; the TXJC check below uses the same
            ' OrElse pairing.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not interElem.colInterJSJ Is Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            ' Four rule entries, this one and the next three, all assign colTwall but each raises
            ' a different flag. CalcModulePoleWallArea, CalcGirderMould and
            ' GetPolygonGirderIntersectMouldArea2 all receive the four flags, so the one
            ' collection is measured under whichever modes are on.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12756)) Then
                colTwallInter = colTwall
                interElem.colInterTWall = colTwall
                bTWallIntersect = True

            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12776)) Then
                colTwallInter = colTwall
                interElem.colInterTWall = colTwall
                bHoleIntersect = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12918)) Then
                colTwallInter = colTwall
                interElem.colInterTWall = colTwall
                bSBIntersect = True
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12806)) Then
                colTwallInter = colTwall
                interElem.colInterTWall = colTwall
                bWallSideIntersect = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                colGirderinter = colGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                colFloorinter = colFloor
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then
                colHoleInter = colHJD
                interElem.colInterHJD = colHJD
            End If
            ' The parameter collection goes to the local list used by GetGirderSideSubModule,
            ' while the element collection goes into interElem. The YX and LJY checks below split
            ' the same way.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then
                colTYTGInter = colTYTGParam
                interElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4740)) Then
                bNoHoleIntersect = True
            End If
            ' Two rules gather neighbouring girders. This one takes both cross collections and
            ' sets bNoTWallIntersect; the next takes only colCrossGirder1 and sets
            ' bSingleSideMould. If both match, the bNoTWallIntersect path is used, because the
            ' single-side path requires that flag to be False.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12956)) Then
                colGirderinter = colGirder
                colNWAinter = colParallelGirderParam
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
                bNoTWallIntersect = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12968)) Then
                colGirderinter = colGirder
                colNWAinter = colParallelGirderParam
                interElem.colInterGirder1 = colCrossGirder1
                bSingleSideMould = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12980)) Then
                bNoSBIntersect = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                colStairsLandingInter = colStairsLanding
                interElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then
                colYXInter = colYXParam
                interElem.colInterYX = colYX
            End If
            ' colLJY is also kept in colLJYEleInter, because GetGirderBottomSubArea takes the
            ' element collection while the side calls take the parameter one.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                colLJYInter = colLJYParam
                colLJYEleInter = colLJY
                interElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then
                colYPInter = colYP
                interElem.colInterYP = colYP
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                interElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                ' This rule and the next both hand their collection to CopyCollection with the
                ' same target, interElem.colInterYZQ, so both can feed one list.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                interElem.colInterYZB = colYZB
            End If
            ' The last three checks assign the collection unfiltered and mark slanted state
            ' whenever it is non-empty.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                interElem.colInterYZYTB = colYZYTB
                If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                interElem.colInterYZKTB = colYZKTB
                If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                interElem.colInterYZLT = colYZLT
                If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    bSlantedInter = True
                End If
            End If
        End If

        '和斜柱相交，则
        If bSlantedInter AndAlso Not isAnGirder Then

            ' bNoHoleIntersect decides whether the bottom width joins the two sides. Example:
            ' width 300, height 600 and length 6000 give (2*0.6+0.3)*6 = 9 with the flag set, and
            ' 2*0.6*6 = 7.2 without it.
            If bNoHoleIntersect Then
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14322) + _
                    CTDbl(width / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14336) + _
                    CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14350) + _
                    CTDbl(length / 1000)
                calcResult.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
            Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14374) + _
                             CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14386) + _
                                            CTDbl(length / 1000)
                calcResult.result = 2 * (height / 1000) * (length / 1000)
            End If

            ' calcResult already holds this gross formula and result when CalcGirderMould receives
            ' it, together with interElem and the flags.
            CalcGirderMould(interElem, bTWallIntersect, bHoleIntersect, bSBIntersect, bWallSideIntersect, bNoHoleIntersect, bNoSBIntersect, countItem, calcResult)
            ' Leaving here skips the whole deduction chain and both check routines at the end of
            ' the method.
            Exit Sub
        End If

        ' These start as Nothing and are shared by the helpers below in a fixed sequence, starting
        ' with CalcHJDLen1, so keep the call order when adding steps.
        Dim girderSidesCut() As GraphicsBlock = Nothing
        Dim colHJDCutParamBottomSide As Collection = Nothing
        Dim colBottomParamAll As Collection = Nothing
        Dim thjdCutParam As Collection = Nothing

        Dim colHJDParamCut As Collection = Nothing
        ' hjdLength is subtracted from the girder length in both final formulas; colHoleInter is
        ' Nothing unless its rule matched.
        Dim hjdLength As Double = CalcHJDLen1(colHoleInter, girderSidesCut, colHJDCutParamBottomSide, colHJDParamCut, colAllInter)
        ' The bottom-side parameters go into both accumulators: colBottomParamAll is later passed
        ' with girderSides(0), and thjdCutParam with girderSides(1).
        AddParam(colBottomParamAll, colHJDCutParamBottomSide)
        AddParam(thjdCutParam, colHJDCutParamBottomSide)


        ' Each total starts at 0, so any total left untouched subtracts nothing from the final
        ' result.
        Dim totalKQZArea As Double = 0
        Dim totalHJDArea As Double = 0
        Dim totalLsjArea As Double = 0
        Dim totalHolePoleWallArea As Double = 0
        Dim totalSlantPoleArea As Double = 0
        Dim totalGusstea As Double = 0
        Dim totalGusstea2 As Double = 0
        ' PubModule.CGCondition and zcDownHeight are forwarded as given. Every total named in this
        ' call appears as a subtracted term in both final formulas.
        CalcModulePoleWallArea(curEle, girderSides, bNoHoleIntersect, False, bTWallIntersect, _
                      bHoleIntersect, bSBIntersect, bWallSideIntersect, _
                      interElem.colInterYZL, colKQZinter, colTwallInter, False, _
                      PubModule.CGCondition, zcDownHeight, girderSidesCut, totalSlantPoleArea, totalHJDArea, _
                      totalHolePoleWallArea, colHJDCutParamBottomSide, colBottomParamAll, thjdCutParam, colAllInter, totalGusstea, _
                      interElem.colInterYZQ, totalLsjArea, interElem.colInterYZB, totalGusstea2, totalKQZArea, _
                      interElem.colInterYZZ)
        ' Doubles declared without a value start at 0 in VB, so the neighbour-girder terms of the
        ' branch not taken stay 0 in the formula.
        Dim nearGirderParam As Collection = Nothing
        Dim nearGirderLen As Double
        Dim nearGirderArea As Double
        Dim nearGirderGusstea As Double
        Dim nearGirderCornerArea As Double
        Dim nearGirderLength1 As Double
        Dim nearGirderLength2 As Double
        Dim nearGirderMouldArea As Double
        If bNoTWallIntersect Then
            Dim bIsSlanted As Boolean = False
            ' bIsSlanted is False at the call and the 0 argument is fixed. The neighbour length,
            ' area and corner area named here are the ones the first final formula uses.
            GetCrossGirderLengthArea2017_New(curEle, girderSides, bNoHoleIntersect, bIsSlanted, _
                                             girderSidesCut, colBottomParamAll, thjdCutParam, colGirderinter, _
                                             nearGirderLen, nearGirderArea, nearGirderGusstea, nearGirderParam, nearGirderCornerArea, _
                                             0, colAllInter)

            ' The neighbour parameters are appended to all three accumulators, so the side and
            ' bottom calls below work with the same cut points.
            AddParam(colHJDCutParamBottomSide, nearGirderParam)
            AddParam(colBottomParamAll, nearGirderParam)
            AddParam(thjdCutParam, nearGirderParam)
        End If

        ' Single-side path, run only when bNoTWallIntersect is False. GetCrossGirderLength is
        ' given nearGirderLength1, nearGirderLength2 and nearGirderMouldArea for the second final
        ' formula; SubEndPointGirder then works on the same pointsLine, blockList and girLines.
        If Not bNoTWallIntersect AndAlso bSingleSideMould Then
            ' New ElementArray objects for this girder, shared between the two calls that follow.
            Dim pointsLine As ElementArray = New ElementArray
            Dim blockList As ElementArray = New ElementArray
            Dim girLines As Collection = Nothing
            Dim nearGirderLength As Double
            GetCrossGirderLength(colGirderinter, girderSides, bNoHoleIntersect, colBottomParamAll, thjdCutParam, girderSidesCut, nearGirderLength1, nearGirderLength2, pointsLine, blockList, nearGirderParam, nearGirderLength, nearGirderMouldArea, girLines, colAllInter)

            Dim nearGirderMouldLength As Double
            SubEndPointGirder(curEle, girderSidesCut, pointsLine, blockList, _
                              nearGirderLength2, nearGirderLength1, nearGirderMouldLength, _
                              nearGirderParam, girLines, colAllInter)
            AddParam(colHJDCutParamBottomSide, nearGirderParam)
            AddParam(colBottomParamAll, nearGirderParam)
            AddParam(thjdCutParam, nearGirderParam)
        End If
        ' girderArea is passed to both side calls and to the bottom call, then added to both
        ' neighbour totals below.
        Dim girderArea As Double = 0
        Dim totalMJArea As Double = 0
        Dim totalSideArea1 As Double
        Dim totalSideArea2 As Double
        Dim totalSideArea3 As Double
        Dim totalBottomArea As Double
        Dim totalSideArea4 As Double
        Dim corArea As Double
        ' Indexing needs at least two entries in girderSides. The two calls differ in the side
        ' they take and in the parameter accumulator they receive.
        If Not girderSides Is Nothing Then
            ' The returned values add up in totalMJArea, and the same side and bottom totals are
            ' handed to both calls.
            totalMJArea += GetGirderSideSubModule(curEle, _
                                girderSides(0), xs, _
                                colFloorinter, _
                                colStairsLandingInter, _
                                colParallelGirder, _
                                colNWAinter, _
                                colBottomParamAll, _
                                colTYTGInter, _
                                colYXInter, _
                                colLJYInter, _
                                colYPInter, False, girderArea, _
                                totalSideArea1, totalSideArea2, totalSideArea3, totalBottomArea, totalSideArea4, _
                                colAllInter)
            totalMJArea += GetGirderSideSubModule(curEle, _
                                girderSides(1), xs, _
                                colFloorinter, _
                                colStairsLandingInter, _
                                colParallelGirder, _
                                colNWAinter, _
                                thjdCutParam, _
                                colTYTGInter, _
                                colYXInter, _
                                colLJYInter, _
                                colYPInter, False, girderArea, _
                                totalSideArea1, totalSideArea2, totalSideArea3, totalBottomArea, totalSideArea4, _
                                colAllInter)

        End If
        ' Runs only when the bottom is counted. colNWAinter is passed for two parameters, and the
        ' result adds to totalBottomArea, which is subtracted later.
        If bNoHoleIntersect Then
            totalBottomArea += GetGirderBottomSubArea(colLJYEleInter, colHJDCutParamBottomSide, colFloorinter, _
                                               colNWAinter, colNWAinter, girderArea, _
                                                totalMJArea, colAllInter)
        End If

        ' girderArea is added to both neighbour totals because the first final formula subtracts
        ' nearGirderArea and the second subtracts nearGirderMouldArea, so each branch removes it
        ' once.
        nearGirderArea += girderArea

        nearGirderMouldArea += girderArea
        '计算梁角部的展开面积
        If bNoSBIntersect Then
            ' corArea is an added term in both formulas; when this block does not run it keeps its
            ' default of 0.
            corArea = 0
            Dim girderPerRight As Double = 0
            Dim girerPerWidth As Double = 0
            Dim colCornerParam As Collection = Nothing
            Dim cornerFace As Face = Nothing
            Dim cornerLength1 As Double = 0
            Dim cornerLength2 As Double = 0
            Dim listCornerFace As New List(Of Face)
            Dim bIsIntersectCorner As Boolean = False
            ' GetPolygonGirderMBLength works on listSideFace and is given colCornerParam and
            ' cornerFace, which the next call takes, so the two must run in this order.
            GetPolygonGirderMBLength(PubModule.m_app, curEle, girderPerRight, _
                                     0, girerPerWidth, colCornerParam, cornerFace, cornerLength1, cornerLength2, _
                                     listSideFace, listCornerFace)

            GetPolygonGirderIntersectMouldArea2(curEle, bTWallIntersect, _
                                                bHoleIntersect, bSBIntersect, bWallSideIntersect, _
                                                bNoSBIntersect, colCornerParam, interElem, bNoHoleIntersect, _
                                                cornerFace, corArea, colAllInter, countItem, bIsIntersectCorner)
        End If
        ' A result is written only when isAnGirder is False and isArcgirder is True. In other
        ' cases calcResult keeps what it held on entry, but the checks at the end still run.
        If bNoTWallIntersect Then
            If Not isAnGirder Then
                If isArcgirder Then '现在用这个来区分异形梁
                    ' Text fragments alternate with each value. Lengths are divided by 1000 and
                    ' areas by 1000 twice, in the same order as the terms of the result below.
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5714) + _
                                CTDbl(width / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5492) + _
                                        CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23342) + _
                                        CTDbl(length / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) + _
                                        CTDbl(hjdLength / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14524) + _
                                        CTDbl(nearGirderLen / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5564) + _
                                        CTDbl(nearGirderArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23148) + _
                                        CTDbl(totalKQZArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) + _
                                        CTDbl(totalSlantPoleArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) + _
                                        CTDbl(totalGusstea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) + _
                                        CTDbl(totalGusstea2 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) + _
                                        CTDbl(totalLsjArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) + _
                                        CTDbl(totalHJDArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) + _
                                        CTDbl(totalHolePoleWallArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) + _
                                        CTDbl(totalMJArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) + _
                                        CTDbl(totalSideArea1 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) + _
                                        CTDbl(totalSideArea2 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) + _
                                        CTDbl(totalBottomArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) + _
                                        CTDbl(totalSideArea3 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) + _
                                        CTDbl(totalSideArea4 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14542) + _
                                        CTDbl(nearGirderCornerArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) + _
                                        CTDbl(corArea / 1000 / 1000)
                    ' Side-plus-bottom area over the net length, plus corner areas, minus every
                    ' deduction, divided by 1,000,000. Example: width 300, height 600, length
                    ' 6000, nearGirderLen 300 and hjdLength 0 give 1500*5700 = 8,550,000; with
                    ' 150,000 of deductions the result is 8.4.
                    calcResult.result = ((width + height * 2) * (length - nearGirderLen - hjdLength) + _
                                          nearGirderCornerArea + corArea - _
                                          totalKQZArea - _
                                          totalSlantPoleArea - _
                                          totalGusstea - _
                                          totalGusstea2 - _
                                          totalLsjArea - _
                                          nearGirderArea - _
                                          totalHJDArea - _
                                          totalHolePoleWallArea - _
                                          totalMJArea - _
                                          totalSideArea1 - _
                                          totalSideArea2 - _
                                          totalBottomArea - _
                                          totalSideArea3 - _
                                          totalSideArea4) / 1000 / 1000
                End If
            End If
        Else
            ' Same gating as the other branch; used when neighbours came from the single-side path
            ' or none were gathered.
            If Not isAnGirder Then
                If isArcgirder Then '现在用这个来区分异形梁

                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5714) + _
                                CTDbl(width / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5492) + _
                                        CTDbl(height / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23342) + _
                                        CTDbl(length / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) + _
                                        CTDbl(hjdLength / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14254) + _
                                        CTDbl(nearGirderLength1 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5548) + _
                                        CTDbl(nearGirderLength2 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) + _
                                        CTDbl(totalKQZArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) + _
                                        CTDbl(totalSlantPoleArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) + _
                                        CTDbl(totalGusstea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) + _
                                        CTDbl(totalGusstea2 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) + _
                                        CTDbl(totalLsjArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) + _
                                        CTDbl(totalHJDArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) + _
                                        CTDbl(totalHolePoleWallArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) + _
                                        CTDbl(nearGirderMouldArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) + _
                                        CTDbl(totalMJArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) + _
                                        CTDbl(totalSideArea1 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) + _
                                        CTDbl(totalSideArea2 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) + _
                                        CTDbl(totalBottomArea / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) + _
                                        CTDbl(totalSideArea3 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) + _
                                        CTDbl(totalSideArea4 / 1000 / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) + _
                                        CTDbl(corArea / 1000 / 1000)
                    ' Both neighbour lengths come off the length and nearGirderMouldArea is
                    ' deducted; there is no nearGirderCornerArea term here. Example: width 300,
                    ' height 600, length 6000 and lengths 200 and 300 give 1500*5500 = 8,250,000,
                    ' which is 8.25 before deductions.
                    calcResult.result = ((width + height * 2) * (length - nearGirderLength1 - nearGirderLength2 - hjdLength) + _
                                          corArea - _
                                          totalKQZArea - _
                                          totalSlantPoleArea - _
                                          totalGusstea - _
                                          totalGusstea2 - _
                                          totalLsjArea - _
                                          totalHJDArea - _
                                          totalHolePoleWallArea - _
                                          nearGirderMouldArea - _
                                          totalMJArea - _
                                          totalSideArea1 - _
                                          totalSideArea2 - _
                                          totalBottomArea - _
                                          totalSideArea3 - _
                                          totalSideArea4) / 1000 / 1000
                End If
            End If
        End If
        ' Both check routines run only on the non-slanted path, and colAllInter holds what the
        ' helpers above were given.
        GetDedectionsCheckContent(listSideFace, colAllInter, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' The bottom face and the two flags are passed so the side-face check follows the mode
        ' used in the calculation.
        GetSideFaceCheckContent(bNoHoleIntersect, bNoSBIntersect, bottom, calcResult)

    End Sub

End Class
