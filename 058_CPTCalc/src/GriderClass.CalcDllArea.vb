' Works out the formwork area of one girder and writes it into calcRst as a result plus a formula
' string. The rule keys in arrRule decide which neighbouring element collections are deducted.
' Each choice goes both into a local and into ginfo. If a rule finds a partly subtracted neighbour
' and isAnGirder is False, a gross area is set and CalcGirderMould takes over. Otherwise, when the
' height, section and size conditions allow, helper calls collect the deduction lengths and areas
' that the final expression subtracts. Every path that does not exit early ends by attaching the
' deduction and side-face check content to calcRst.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports CPTCalc.PubModule

Partial Public Class GriderClass
    Inherits BaseGraphy

    '梁高
    '梁宽

    ''除现浇板、圈梁板外与梁相交的混凝土构件。

    ''集水井

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcDllArea(ByVal listSideFace As List(Of Face),
                            ByVal bottom As Face, ByVal girderSides() As GraphicsBlock, ByVal dtLines() As GraphicsBlock,
                   ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal zcHeight As Double, _
                        ByVal arrRule As ArrayList, ByVal thickestBoardPly As Double,
                        ByVal colParallelGirder As Collection, colParallelGirderParam As Collection, colCrossGirder1 As Collection, _
                        ByVal colCrossGirder2 As Collection, ByVal endCrossGirder As Collection,
                        ByVal colEndCrossWall As Collection, ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection,
                        ByRef calcRst As CalcResult, countItem As String, ByVal plyCondition As Double, crossCondition As Double, ByVal zcHeightCondition As Double, ByVal sizeCondition As Boolean)

        ' Holds the collections chosen by the rules. It goes whole to CalcGirderMould and
        ' GetPolygonGirderIntersectMouldArea2, and CalcModulePoleWallArea receives several of its
        ' members.
        Dim ginfo As New GirderModuleInterElem ''梁相关的模板的交集计算内容
        ' One collection is shared by every deduction helper below and is then handed to
        ' GetDedectionsCheckContent. Whatever those helpers put in it reaches the check content.
        Dim exceptBoardParam As New Collection '因特殊扣减垫板的数据描述
        ' Becomes True when an enabled rule meets a non-empty neighbour set, or when any slanted
        ' column exists. It then sends the call down the early-exit branch.
        Dim isPartSubtract As Boolean = False '部分扣减构件

        ' Takes colYP in the rule at 186, not colKQZ. colKQZ goes to colInterPole instead. This
        ' local is later passed to both GetGirderSideSubModule calls.
        Dim colInterKQZ As Collection = Nothing
        Dim colInterPole As Collection = Nothing '重叠的柱
        Dim colInterGirder As Collection = Nothing  '重叠的梁
        Dim colInterParallelGirder As Collection = Nothing
        Dim colInterBoard As Collection = Nothing '重叠的板
        Dim colInterTWall As Collection = Nothing  'T型墙
        Dim colInterHJHD As Collection = Nothing '混凝土基础垫层
        Dim colInterTYTG As Collection = Nothing '套压铁管
        Dim colInterYxx As Collection = Nothing
        Dim colInterLJY As Collection = Nothing
        Dim colInterStairsLanding As Collection = Nothing
        '是否扣重叠梁长度
        Dim isSubCrossGirderLen As Boolean = False
        ' Read only inside the Not isSubCrossGirderLen branch. Its rule therefore has an effect
        ' only when the rule that sets isSubCrossGirderLen is absent.
        Dim isModuleParallelGirder As Boolean = False

        Dim isGirderSide As Boolean = True
        Dim isPolygonGirder As Boolean = False '异形梁类型

        Dim bIsenvelopcolLjyqk As Boolean = True
        Dim bZztACgodstill As Boolean = True
        Dim bZztACTogodstill As Boolean = True
        Dim bIsDLJC As Boolean = True

        ' With arrRule Nothing or empty, every colInter local and ginfo member stays unset,
        ' isPartSubtract stays False, and the flags keep their initial values.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' colInterPole gets the whole colKQZ whether or not any column is slanted. The count
            ' below decides only the partial-subtraction switch.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                colInterPole = colKQZ
                ginfo.colInterPole = colKQZ
                Dim slantedColCount As Double = 0
                ' Elements that are not FamilyInstance are skipped. One slanted column, for
                ' example a count of 1, is enough to set isPartSubtract.
                For Each ele As Element In colKQZ
                    If TypeOf ele Is FamilyInstance AndAlso DirectCast(ele, FamilyInstance).IsSlantedColumn Then
                        slantedColCount += 1
                    End If
                Next
                If slantedColCount > 0 Then isPartSubtract = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                ' These branches store the result of FilterIntersectElement, not the whole field
                ' collection. So only a non-empty filtered result turns on partial subtraction.
                ginfo.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not ginfo.colInterZM Is Nothing AndAlso ginfo.colInterZM.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12908)) Then
                ' Stairs are taken unfiltered, so any element in colStairs triggers partial
                ' subtraction.
                ginfo.colInterStairs = colStairs
                If Not ginfo.colInterStairs Is Nothing AndAlso ginfo.colInterStairs.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12756)) Then
                ' Four rule branches (here, 119, 125 and 130) assign the same colTwall. When
                ' several match, the assignment just repeats, and each branch sets its own flag.
                colInterTWall = colTwall
                ginfo.colInterTWall = colTwall
                bIsenvelopcolLjyqk = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                ginfo.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not ginfo.colInterMTJ Is Nothing AndAlso ginfo.colInterMTJ.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            ' Either of the two keys enables the same filtered lookup.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                ginfo.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not ginfo.colInterDLJC Is Nothing AndAlso ginfo.colInterDLJC.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                ginfo.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not ginfo.colInterJSJ Is Nothing AndAlso ginfo.colInterJSJ.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                ginfo.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not ginfo.colInterJCL Is Nothing AndAlso ginfo.colInterJCL.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                ginfo.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not ginfo.colInterTXJC Is Nothing AndAlso ginfo.colInterTXJC.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                ginfo.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not ginfo.colInterSBJC Is Nothing AndAlso ginfo.colInterSBJC.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) _
                OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12776)) Then
                colInterTWall = colTwall
                ginfo.colInterTWall = colTwall
                bZztACgodstill = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12918)) Then
                colInterTWall = colTwall
                ginfo.colInterTWall = colTwall
                bZztACTogodstill = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12806)) Then
                colInterTWall = colTwall
                ginfo.colInterTWall = colTwall
                bIsDLJC = True
            End If
            ' The rules here, at 155 and at 163 overlap on colInterGirder. Only 155 also sets
            ' isSubCrossGirderLen, which later picks the final formula. Rule 163 fills
            ' colInterGirder1 but not colInterGirder2.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                ginfo.colInterGirder1 = colCrossGirder1
                ginfo.colInterGirder2 = colCrossGirder2
                colInterGirder = colGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                colInterBoard = colFloor
                ginfo.colInterBoard = colFloor
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316)) Then '混凝土基础垫层
                colInterHJHD = colHJD
                ginfo.colInterHJD = colHJD
            End If
            ' The local receives the colTYTGParam argument, and ginfo receives the colTYTG field.
            ' The local is what the side-face calls use.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then  '套压铁管
                colInterTYTG = colTYTGParam
                ginfo.colInterTYTG = colTYTG
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4740)) Then
                isGirderSide = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12956)) Then
                ginfo.colInterGirder1 = colCrossGirder1
                ginfo.colInterGirder2 = colCrossGirder2
                colInterGirder = colGirder
                colInterParallelGirder = colParallelGirderParam
                ' Makes the 2017 cross-girder routine run and picks the result expression that
                ' subtracts ljyLenPnl and adds JCDKlenPnl.
                isSubCrossGirderLen = True
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12968)) Then
                ginfo.colInterGirder1 = colCrossGirder1
                colInterGirder = colGirder
                colInterParallelGirder = colParallelGirderParam
                isModuleParallelGirder = True
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12980)) Then
                isPolygonGirder = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                colInterStairsLanding = colStairsLanding
                ginfo.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then
                ginfo.colInterYX = colYX
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                ' colInterYxx gets the parameter collection and goes to the side-face calls.
                ' colInterLJY gets the field collection and goes to the bottom-area step.
                colInterYxx = colLJYParam
                colInterLJY = colLJY
                ginfo.colInterLJY = colLJY
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then
                colInterKQZ = colYP
                ginfo.colInterYP = colYP
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                ginfo.colInterYZZ = colYZZ
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                ginfo.colInterYZL = colYZL
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                ' Both this key and the one at 201 write into ginfo.colInterYZQ through
                ' CopyCollection. They are the only rule branches that do not assign a reference
                ' directly.
                CopyCollection(colYZQ, ginfo.colInterYZQ)
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, ginfo.colInterYZQ)
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                ginfo.colInterYZB = colYZB
            End If

            ' Like the filtered branches, these last three rules turn on partial subtraction only
            ' when their collection holds elements.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                ginfo.colInterYZYTB = colYZYTB
                If Not ginfo.colInterYZYTB Is Nothing AndAlso ginfo.colInterYZYTB.Count > 0 Then
                    isPartSubtract = True
                End If
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                ginfo.colInterYZKTB = colYZKTB
                If Not ginfo.colInterYZKTB Is Nothing AndAlso ginfo.colInterYZKTB.Count > 0 Then
                    isPartSubtract = True
                End If
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                ginfo.colInterYZLT = colYZLT
                If Not ginfo.colInterYZLT Is Nothing AndAlso ginfo.colInterYZLT.Count > 0 Then
                    isPartSubtract = True
                End If
            End If
        End If

        ' The totals from here to 250 are all used in the final expression. JCDKlenPnl and ysArea
        ' are added, the lengths shorten the girder length, and the rest are subtracted. Outside
        ' the helper calls they are never assigned, so each stays 0 unless a helper fills it.
        Dim shtArea As Double = 0.0
        Dim dlArea As Double = 0.0
        Dim pnlArea As Double = 0.0
        Dim wdmdArea As Double = 0.0
        Dim wkdArea As Double = 0.0
        Dim muldAreaPnl As Double = 0.0
        Dim jcldkArea As Double = 0.0

        Dim topPnlLen As Double '梁顶面模板长度
        Dim hjhdLenPnl As Double
        Dim ljyLenPnl As Double
        Dim ysAreaPnl As Double
        Dim JCDKlenPnl As Double
        Dim hbjcLength As Double
        Dim ysBetwLength As Double
        Dim ysArea As Double
        Dim channelPnlArea As Double
        Dim fceShassTotalArea As Double
        Dim girderSidesArea As Double
        Dim shasssCustomPnlLen As Double

        ' All three conditions must hold for any area to be set by this method. With width 300 and
        ' height 600, the section value 180000 is compared with crossCondition. When the gate
        ' fails, calcRst keeps its incoming formula and result.
        If zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then

            ' The early path applies only when a partial-subtraction neighbour exists and
            ' isAnGirder is False. It sets a gross area and returns, so the check-content calls at
            ' the end are skipped.
            If isPartSubtract AndAlso Not isAnGirder Then
                If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                    ' Adds the height note to remark when isGirderAmountByHeight is on and
                    ' zcHeight exceeds CGCondition. The other branch at 269 does the same, so the
                    ' note is added once per call whichever way it goes.
                    calcRst.remark += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
                End If
                If isGirderSide Then
                    calcRst.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14322) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14336) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14350) & CTDbl(length / 1000)
                    ' Bottom plus two sides. For example, width 0.3, height 0.6 and length 6 give
                    ' (2 × 0.6 + 0.3) × 6 = 9.0.
                    calcRst.result = (2 * (height / 1000) + width / 1000) * (length / 1000)
                Else
                    calcRst.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14374) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14386) & CTDbl(length / 1000)
                    ' Two sides only. For example, 2 × 0.6 × 6 = 7.2.
                    calcRst.result = 2 * (height / 1000) * (length / 1000)
                End If

                ' Receives the gross result already in calcRst, together with ginfo and the flags
                ' chosen by the rules.
                CalcGirderMould(ginfo, bIsenvelopcolLjyqk, bZztACgodstill, bZztACTogodstill, bIsDLJC, isGirderSide, isPolygonGirder, countItem, calcRst)
                Exit Sub
            Else
                If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                    calcRst.remark += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
                End If
            End If

            ' These collections start as Nothing and are filled by the helpers below.
            ' colInterHorWall goes to the first side call and colInterShassHorWall to the second.
            Dim hjdLines As GraphicsBlock() = Nothing
            Dim colInterHorizontalWall As Collection = Nothing
            Dim colInterHorWall As Collection = Nothing
            Dim colInterShassHorWall As Collection = Nothing
            Dim colTempHJDWallParam As Collection = Nothing

            Dim crossGirderArea As Double
            Dim crossGirderArea2017 As Double
            Dim ZMLen As Double
            Dim endGirderLen As Double

            '计算混凝土基础垫层与梁重叠的模板
            hjhdLenPnl = CalcHJDLen1(colInterHJHD, hjdLines, colInterHorizontalWall, colTempHJDWallParam, exceptBoardParam)
            ' The horizontal-wall results from CalcHJDLen1 are merged into both per-side
            ' collections, so each side's call sees them.
            AddParam(colInterHorWall, colInterHorizontalWall)
            AddParam(colInterShassHorWall, colInterHorizontalWall)
            ' The only call that receives dlArea, muldAreaPnl, jcldkArea, pnlArea, wkdArea,
            ' wdmdArea and shtArea. Those deductions come from here alone.
            CalcModulePoleWallArea(curEle, girderSides, isGirderSide, False, bIsenvelopcolLjyqk, bZztACgodstill, bZztACTogodstill, bIsDLJC, ginfo.colInterYZL, colInterPole, _
                                     colInterTWall, False, CGCondition, zcDownHeight, hjdLines, dlArea, muldAreaPnl, jcldkArea, _
                                     colInterHorizontalWall, colInterHorWall, colInterShassHorWall, exceptBoardParam, _
                                     pnlArea, ginfo.colInterYZQ, wkdArea, ginfo.colInterYZB, wdmdArea, shtArea, _
                                     ginfo.colInterYZZ)

            ' From here on, the cross-girder calls and the bottom-area step at 326 all see
            ' isGirderSide as True, whatever the rules set.
            isGirderSide = True

            Dim colInterCrossGirder As Collection = Nothing
            If isSubCrossGirderLen Then
                Dim isEndGirder As Boolean = False
                ' Supplies ljyLenPnl, ysAreaPnl, crossGirderArea2017 and JCDKlenPnl for the first
                ' result expression. The intersected girders it returns are then merged into all
                ' three wall collections, so the side and bottom steps account for them.
                GetCrossGirderLengthArea2017_New(curEle, girderSides, isGirderSide, isEndGirder, hjdLines, colInterHorWall, colInterShassHorWall, colInterGirder, ljyLenPnl, ysAreaPnl, crossGirderArea2017, colInterCrossGirder, JCDKlenPnl, 0, exceptBoardParam)
                AddParam(colInterHorizontalWall, colInterCrossGirder)
                AddParam(colInterHorWall, colInterCrossGirder)
                AddParam(colInterShassHorWall, colInterCrossGirder)
            End If

            If Not isSubCrossGirderLen Then
                If isModuleParallelGirder Then
                    Dim arrOriginPartitionLine As New ElementArray
                    Dim arrTempFloorPartitionLine As New ElementArray
                    Dim colTempFloorLoop As Collection = Nothing
                    ' The partition lines and floor loop returned here are inputs to
                    ' SubEndPointGirder. The call order must stay the same.
                    GetCrossGirderLength(colInterGirder, girderSides, isGirderSide, colInterHorWall, colInterShassHorWall, _
                                hjdLines, hbjcLength, ysBetwLength, arrOriginPartitionLine, arrTempFloorPartitionLine, colInterCrossGirder, ZMLen, crossGirderArea, colTempFloorLoop, exceptBoardParam)
                    SubEndPointGirder(curEle, hjdLines, arrOriginPartitionLine, arrTempFloorPartitionLine, ysBetwLength, hbjcLength, endGirderLen, colInterCrossGirder, colTempFloorLoop, exceptBoardParam)
                    AddParam(colInterHorizontalWall, colInterCrossGirder)
                    AddParam(colInterHorWall, colInterCrossGirder)
                    AddParam(colInterShassHorWall, colInterCrossGirder)
                End If
            End If

            Dim girderSideSubArea As Double = 0
            If Not girderSides Is Nothing Then
                ' The two entries of girderSides are treated as the two faces, so the array needs
                ' at least two items. Both calls share the same accumulators, and each returns a
                ' length that is summed into topPnlLen.
                topPnlLen += GetGirderSideSubModule(curEle, girderSides(0), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterParallelGirder, colInterHorWall, colInterTYTG, Nothing, colInterYxx, colInterKQZ, False, girderSideSubArea, channelPnlArea, fceShassTotalArea, 0, girderSidesArea, shasssCustomPnlLen, exceptBoardParam)
                topPnlLen += GetGirderSideSubModule(curEle, girderSides(1), xs, colInterBoard, colInterStairsLanding, colParallelGirder, colInterParallelGirder, colInterShassHorWall, colInterTYTG, Nothing, colInterYxx, colInterKQZ, False, girderSideSubArea, channelPnlArea, fceShassTotalArea, 0, girderSidesArea, shasssCustomPnlLen, exceptBoardParam)
            End If

            If isGirderSide Then
                ' colInterParallelGirder is passed in both parallel-girder positions. The sum
                ' collected by the side calls is also passed here through girderSideSubArea.
                girderSidesArea += GetGirderBottomSubArea(colInterLJY, colInterHorizontalWall, colInterBoard, colInterParallelGirder, colInterParallelGirder, girderSideSubArea, topPnlLen, exceptBoardParam)
            End If

            ' girderSideSubArea is folded into ysAreaPnl, which the first result expression
            ' subtracts, and into crossGirderArea.
            ysAreaPnl += girderSideSubArea
            crossGirderArea += girderSideSubArea
            If isPolygonGirder Then
                ' ysArea is reset before the polygon routine fills it. For girders that are not
                ' polygon-shaped it stays 0 in both expressions.
                ysArea = 0.0
                Dim yjhntArea As Double = 0.0
                Dim yjtBottomLen As Double = 0.0 '压金桶底部长
                Dim colInterJGZ As Collection = Nothing
                Dim templateFace As Face = Nothing '组成异形梁的面
                Dim withAngleArea As Double = 0.0
                Dim sideLen As Double = 0.0
                Dim listAllFace As New List(Of Face)
                Dim listCollection As New Collection
                ' Supplies the face and the collection that the intersection call on the next
                ' lines needs, so these two calls must stay in this order.
                GetPolygonGirderMBLength(m_app, curEle, yjhntArea, 0, yjtBottomLen, colInterJGZ, templateFace, withAngleArea, sideLen, listSideFace, listAllFace)
                Dim isLandingModule As Boolean = False
                GetPolygonGirderIntersectMouldArea2(curEle, bIsenvelopcolLjyqk, bZztACgodstill, bZztACTogodstill, bIsDLJC, isPolygonGirder, colInterJGZ, ginfo, isGirderSide, templateFace, ysArea, exceptBoardParam, countItem, isLandingModule)
            End If
        End If

        ' Both branches repeat the gate from 252 and also require isAnGirder False. If that gate
        ' failed, or isAnGirder is True, neither branch sets a result.
        If isSubCrossGirderLen Then
            If Not isAnGirder AndAlso zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then
                ' The text joins lookup strings with scaled values. Lengths are divided by 1000
                ' once, and areas are divided by 1000 twice, matching how each term is scaled in
                ' the result.
                calcRst.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5714) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5492) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23450) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(hjhdLenPnl / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14524) & CTDbl(ljyLenPnl / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14582) & CTDbl(ysArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14600) & CTDbl(ysAreaPnl / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23148) & CTDbl(shtArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(dlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pnlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(wdmdArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(wkdArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(muldAreaPnl / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(topPnlLen / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(jcldkArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(channelPnlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(fceShassTotalArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(shasssCustomPnlLen / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(girderSidesArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14542) & CTDbl(JCDKlenPnl / 1000 / 1000)

                ' Perimeter of bottom plus two sides, times the net length, plus the added terms,
                ' minus every deduction, then divided by 1000 × 1000. With dimensions in
                ' millimetres the result is in square metres. For example, width 300, height 600,
                ' length 6000, ljyLenPnl 500 and all else 0 give 1500 × 5500 = 8250000, which
                ' becomes 8.25.
                calcRst.result = ((width + height * 2) * (length - ljyLenPnl - hjhdLenPnl) + JCDKlenPnl + ysArea - shtArea - dlArea - pnlArea - wdmdArea - wkdArea - topPnlLen - ysAreaPnl - muldAreaPnl - jcldkArea - channelPnlArea - fceShassTotalArea - shasssCustomPnlLen - girderSidesArea) / 1000 / 1000
            End If
        Else
            If Not isAnGirder AndAlso zcHeight <= zcHeightCondition AndAlso width * height <= crossCondition AndAlso Not sizeCondition Then
                calcRst.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5714) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5492) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23450) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14506) & CTDbl(hjhdLenPnl / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14254) & CTDbl(hbjcLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5548) & CTDbl(ysBetwLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) & CTDbl(shtArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(dlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(pnlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(wdmdArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(wkdArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(topPnlLen / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(muldAreaPnl / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(jcldkArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(channelPnlArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(fceShassTotalArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14452) & CTDbl(shasssCustomPnlLen / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13778) & CTDbl(girderSidesArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14422) & CTDbl(ysArea / 1000 / 1000)

                ' This version shortens the length by hbjcLength and ysBetwLength and has no
                ' JCDKlenPnl term. For example, width 300, height 600, length 6000, hbjcLength 400
                ' and ysBetwLength 200 give 1500 × 5400 = 8100000, which becomes 8.1.
                calcRst.result = ((width + height * 2) * (length - hbjcLength - ysBetwLength - hjhdLenPnl) + ysArea - shtArea - dlArea - pnlArea - topPnlLen - wdmdArea - wkdArea - muldAreaPnl - jcldkArea - channelPnlArea - fceShassTotalArea - shasssCustomPnlLen - girderSidesArea) / 1000 / 1000

            End If
        End If

        ''扣除面积图元信息
        GetDedectionsCheckContent(listSideFace, exceptBoardParam, ElevationLib.MemoryProperDataClass.CurType, countItem, calcRst)

        ''表面的图元信息
        Dim isAddNoSideFaceArea As Boolean = False
        ' Both check-content calls run on every path except the early exit, even when no result
        ' was set. The side-face call always receives False and Nothing for its first and third
        ' arguments.
        Dim isPolygon As Boolean = isPolygonGirder
        Dim templateContent As Face = Nothing '模板面积图元信息
        GetSideFaceCheckContent(isAddNoSideFaceArea, isPolygon, templateContent, calcRst)

    End Sub

End Class
