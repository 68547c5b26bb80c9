' Computes the net volume of one wall and builds a matching text formula in calcResult. It first
' reads the rule list to choose which neighbouring element sets take part. Those sets come from
' class-level collections and the passed-in ones. existInter records whether any of the filtered
' sets really touches curEle. A rectangular wall with no such contact gets an itemised deduction:
' length × height × thickness less openings, poles, YZ parts, girders, boards, landings and other
' pieces from helper methods. Rectangular walls with contact, and all non-rectangular walls,
' instead subtract the volumes from GetQQIntersectVolume from a gross volume. Most deduction
' helpers share one overTopElements collection, which is finally passed with the result to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB

Imports CADLib
Imports Autodesk.Revit.UI
Imports ReportCommonLib
Imports ElevationLib.PressSurface
Imports CADLib.Core
Imports ComponentCommonLib.EntityInter
Imports ComponentCommonLib
Imports ComponentCommonLib.CheckCalc
Imports ReportCommonLib.RebarCalc
Imports ElevationLib
Imports CPTCalc.MODELLERException
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the net wall volume in cubic metres and also leaves it, with its formula text, in
    ''' calcResult. It reads class state that is not passed in: curEle, height, isRectWall,
    ''' CurGraphy and the class-level element collections. In the itemised branch, wallLen, height
    ''' and ZPly are divided by 1000 for display and volumes by 1000 three times. The code therefore
    ''' treats these lengths as millimetres and the volumes as cubic millimetres.
    ''' </summary>
    Private Function CalcQWallVol(curSolid As Solid, wallLen As Double, ZPly As Double, arrRule As ArrayList, _
                          colQWall1 As Collection, _
                          colGirder1 As Collection, colGirder2 As Collection, _
                          colFloor1 As Collection, colFloor2 As Collection, colCT1 As Collection, colCT2 As Collection, _
                          volHoleCondition As Double, isQdOrDe As Boolean, ByRef calcResult As CptLib.CalcResult, countItem As String) As Double
        ' Shared accumulator passed to every deduction helper below and finally to
        ' GetDedectionsCheckContent, so all helpers add to the same set.
        Dim overTopElements As New Collection
        ' Holds every interaction set chosen by the rules; the whole object is later passed to the
        ' GetQQIntersectVolume overload that returns a WallVolInfo.
        Dim InterElems1 As WallInterElem = New WallInterElem
        ' Becomes True only when one of the filtered sets checked below (MTJ, DLJC, JSJ, JCL,
        ' TXJC, ZD, SBJC, ZM, YZYTB, YZKTB, YZLT) is non-empty. A True value sends a rectangular
        ' wall to the whole-solid branch instead of the itemised one.
        Dim existInter As Boolean = False

        Dim colInterYKPole As Collection = Nothing
        Dim colInterYQPole As Collection = Nothing
        Dim colInterPoleAll As Collection = Nothing
        Dim colInterPoleG As Collection = Nothing
        Dim colInterTwallAndQWall As Collection = Nothing
        Dim colInterQL As Collection = Nothing
        Dim colInterFl As Collection = Nothing
        Dim colInterGl As Collection = Nothing
        Dim colInterQFGC As Collection = Nothing
        Dim colInterQlAndFl As Collection = Nothing
        Dim colInterQlAndFlAndGL As Collection = Nothing
        Dim colTmpGirder As Collection = Nothing
        Dim colTmpGirder2 As Collection = Nothing
        Dim colTmpBoard1 As Collection = Nothing
        Dim colTmpBoard As Collection = Nothing
        ' Set only by its own rule key and passed to GetWallOverGirderBoardPlyByEntity and
        ' CalcSubLTJ1.
        Dim IsQ3JinduHasBoard As Boolean = False
        Dim hotLevelDeduct As Double = 0.0
        Dim overBoard_formula As String = ""
        Dim removedPingtaiBanFromVol As Double = 0  '需要去除平台板体积
        Dim interBoard As Collection = Nothing
        ' Passed to GetWallOverGirderBoardPlyByEntity along with the girder and board sets.
        Dim hasQF = False

        ' With no rules, every interaction set stays Nothing and existInter stays False. A
        ' rectangular wall then takes the itemised branch with empty deductions from the
        ' rule-driven sets.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Each check tests whether the rule list holds a key from the shared string lookup.
            ' Sets that count towards existInter are first narrowed to the elements that intersect
            ' curEle.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                InterElems1.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not InterElems1.colInterMTJ Is Nothing Then
                    If InterElems1.colInterMTJ.Count > 0 Then existInter = True
                End If
            End If
            ' Either of two rule keys enables the DLJC set.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                InterElems1.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not InterElems1.colInterDLJC Is Nothing Then
                    If InterElems1.colInterDLJC.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                InterElems1.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not InterElems1.colInterJSJ Is Nothing Then
                    If InterElems1.colInterJSJ.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                InterElems1.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not InterElems1.colInterJCL Is Nothing Then
                    If InterElems1.colInterJCL.Count > 0 Then existInter = True
                End If
            End If
            ' Either of two rule keys enables the TXJC set.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                InterElems1.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not InterElems1.colInterTXJC Is Nothing Then
                    If InterElems1.colInterTXJC.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                InterElems1.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not InterElems1.colInterZD Is Nothing Then
                    If InterElems1.colInterZD.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                InterElems1.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not InterElems1.colInterSBJC Is Nothing Then
                    If InterElems1.colInterSBJC.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                InterElems1.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not InterElems1.colInterZM Is Nothing Then
                    If InterElems1.colInterZM.Count > 0 Then existInter = True
                End If
            End If

            ' The pole sets are taken whole, without intersection filtering, and do not affect
            ' existInter.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7570)) Then colInterYKPole = colKPole
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7582)) Then colInterYQPole = colQPole
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14850)) Then colInterPoleG = colGPole
            ' Merged in two steps, so InterElems1.colInterPole ends up holding whichever of the K,
            ' Q and G pole sets their rules enabled.
            AddTwoCollection(colInterYKPole, colInterYQPole, colInterPoleAll)
            AddTwoCollection(colInterPoleAll, colInterPoleG, InterElems1.colInterPole)

            ' colInterTwallAndQWall holds the merged T and Q wall sets. The later helpers instead
            ' use the two sets separately through InterElems1.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then InterElems1.colInterTWall = colTwall
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4710)) Then InterElems1.colInterQWall = colQWall1
            AddTwoCollection(InterElems1.colInterTWall, InterElems1.colInterQWall, colInterTwallAndQWall)
            ' Without this rule, colTmpGirder and colTmpGirder2 stay Nothing. Every helper that
            ' takes them then gets no girders.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                InterElems1.colInterGirder = colGirder
                InterElems1.listInterRFQGirder = colRFQGirder
                colTmpGirder = colGirder1
                colTmpGirder2 = colGirder2
            End If
            ' Without this rule, colTmpBoard1 and colTmpBoard stay Nothing for the board-related
            ' helpers below.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                InterElems1.colInterBoard = colFloor
                colTmpBoard1 = colFloor1
                colTmpBoard = colFloor2
            End If

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34232)) Then IsQ3JinduHasBoard = True

            ' colQL, colFL, colGL and colCT are merged pairwise into InterElems1.colInterQFGC. The
            ' local colInterQFGC keeps only colCT and is what GetQQIntersectVolume receives in the
            ' itemised branch.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29280)) Then colInterQL = colQL
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15868)) Then colInterFl = colFL
            AddTwoCollection(colInterQL, colInterFl, colInterQlAndFl)

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15640)) Then colInterGl = colGL
            AddTwoCollection(colInterQlAndFl, colInterGl, colInterQlAndFlAndGL)

            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15630)) Then colInterQFGC = colCT
            AddTwoCollection(colInterQlAndFlAndGL, colInterQFGC, InterElems1.colInterQFGC)


            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then InterElems1.colInterMCD = colMCD
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then InterElems1.colInterStairsLanding = colStairsLanding
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then InterElems1.colInterLJY = colLJY
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then InterElems1.colInterYX = colYX
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11140)) Then InterElems1.colInterBJY = colBJY
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then InterElems1.colInterYZZ = colYZZ
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then InterElems1.colInterYZL = colYZL
            ' Both the YZQ and the YZNEQ sets end up copied into InterElems1.colInterYZQ. Only the
            ' YZNEQ set is first filtered to elements that intersect curEle.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then CopyCollection(colYZQ, InterElems1.colInterYZQ)
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                Dim colInterYZNEQ As Collection = FilterIntersectElement(curEle, colYZNEQ, True)
                CopyCollection(colInterYZNEQ, InterElems1.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then InterElems1.colInterYZB = colYZB
            ' From here on, each YZ set enabled by its rule is taken whole. Any non-empty one sets
            ' existInter.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                InterElems1.colInterYZYTB = colYZYTB
                If Not InterElems1.colInterYZYTB Is Nothing Then
                    If InterElems1.colInterYZYTB.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                InterElems1.colInterYZKTB = colYZKTB
                If Not InterElems1.colInterYZKTB Is Nothing Then
                    If InterElems1.colInterYZKTB.Count > 0 Then existInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                InterElems1.colInterYZLT = colYZLT
                If Not InterElems1.colInterYZLT Is Nothing Then
                    If InterElems1.colInterYZLT.Count > 0 Then existInter = True
                End If
            End If
        End If

        ' Three paths: a rectangular wall with no contact gets the itemised formula, a rectangular
        ' wall with contact gets gross box volume less intersections, and any other wall gets
        ' solid volume less intersections.
        If isRectWall Then
            If Not existInter Then
                Dim colDedectionSubHoleTemp As New Collection
                Dim yzzVol As Double = 0
                Dim yzlVol As Double
                Dim yzqVol As Double = 0
                Dim yzneqVol As Double = 0
                Dim yzbVol As Double = 0
                Dim subPoleVol As Double = 0
                Dim subGraphys() As GraphicsBlock = Nothing
                Dim colTmpQlYAndFlY As Collection = Nothing
                Dim colTmpQFGC As New Collection
                Dim subQlen As Double = 0
                ' Cleared for this wall before the pole and YZ helper runs, so nothing from an
                ' earlier wall carries over.
                colSubVolPole = New Collection
                ' Fills, by reference, the YZL, YZQ, YZB, YZNEQ and YZZ volumes, the pole volume,
                ' subGraphys and the QL/FL and QFGC temp sets. Later steps read those outputs.
                GetQWallSubPoleAndYZVol(InterElems1.colInterYZL, InterElems1.colInterPole, ZPly, False, subGraphys, yzlVol, subPoleVol, colDedectionSubHoleTemp, colTmpQlYAndFlY, colTmpQFGC, overTopElements, yzqVol, InterElems1.colInterYZQ, yzbVol, InterElems1.colInterYZB, yzneqVol, yzzVol, InterElems1.colInterYZZ)
                Dim subLenVol As Double = 0
                Dim subGraphys2() As GraphicsBlock = Nothing
                ' Length deducted for T walls; it also fills subGraphys2 and subLenVol. The Q wall
                ' length is added later in a second call.
                Dim minus_hedao_length As Double = CalcSubLen(InterElems1.colInterTWall, CurGraphy, ZPly, False, isQdOrDe, subGraphys, colDedectionSubHoleTemp, subGraphys2, subLenVol, overTopElements)
                ' Appends each block from subGraphys2 to subGraphys, growing the array by one slot
                ' each time. The first slot is created when subGraphys is still Nothing, so later
                ' helpers see both sets of blocks.
                If Not subGraphys2 Is Nothing Then
                    For Each subGraphy As GraphicsBlock In subGraphys2
                        If subGraphys Is Nothing Then
                            ReDim subGraphys(0)
                        Else
                            ReDim Preserve subGraphys(subGraphys.Length)
                        End If
                        subGraphys(subGraphys.Length - 1) = subGraphy
                    Next
                End If
                Dim GzzMyc_Vol As Double = 0
                ' Returns the height taken off the wall over girders and boards, and fills
                ' overBoard_formula, which is spliced into the text right after the height.
                hotLevelDeduct = GetWallOverGirderBoardPlyByEntity(curEle, ZPly, IsQ3JinduHasBoard, False, 1.0, hasQF, colTmpGirder, colTmpBoard1, subGraphys, colDedectionSubHoleTemp, interBoard, overTopElements, overBoard_formula)
                ' Returns the landing volume to remove, and also writes an initial GzzMyc_Vol that
                ' the next line adds to rather than replaces.
                removedPingtaiBanFromVol = GetWallOverStairsLanding1(curEle, ZPly, False, InterElems1.colInterStairsLanding, InterElems1.colInterMCD, colTmpQFGC, subGraphys, colDedectionSubHoleTemp, interBoard, GzzMyc_Vol, overTopElements)
                GzzMyc_Vol += CalcGZZMYCVol(curSolid, colTmpQlYAndFlY, False, colTmpBoard1, colTmpGirder, InterElems1.colInterMCD, overTopElements)
                Dim qqSolid As Solid = curSolid
                Dim qqGirderVol As Double = 0
                Dim qqBoardVol As Double = 0
                Dim qqLJYVol As Double = 0
                Dim qqBJYVol As Double = 0
                Dim qqIntersectVol As Double = 0
                ' Fills the girder, board, LJY and BJY volumes and qqIntersectVol from qqSolid.
                ' All five are subtracted in the result below.
                GetQQIntersectVolume(qqSolid, InterElems1.colInterPole, InterElems1.colInterTWall, colTmpGirder, colTmpBoard1, colTmpGirder2, colTmpBoard, InterElems1.colInterLJY, InterElems1.colInterBJY, colInterQFGC, qqGirderVol, qqBoardVol, qqLJYVol, qqBJYVol, qqIntersectVol, overTopElements, countItem)

                Dim slist1, slist2, slist3, slist4 As List(Of QFGParam)
                slist1 = New List(Of QFGParam)
                slist2 = New List(Of QFGParam)
                slist3 = New List(Of QFGParam)
                slist4 = New List(Of QFGParam)

                Dim isReadAllData1 As Boolean = True
                ' Splits the QFGC pieces into four lists and sets isReadAllData1. That flag later
                ' decides whether these lists or a single interQFGCVol are subtracted.
                CalcSubLTJ1(IsQ3JinduHasBoard, ZPly, InterElems1.colInterQFGC, InterElems1.colInterMCD, colTmpGirder, colTmpQFGC,
                        slist1, slist2, slist3, slist4, colDedectionSubHoleTemp, isReadAllData1, overTopElements, False)

                ' The Q wall length adds to the T wall length from the first call. No extra blocks
                ' are collected here.
                minus_hedao_length += CalcSubLen(InterElems1.colInterQWall, CurGraphy, ZPly, False, isQdOrDe, subGraphys, colDedectionSubHoleTemp, Nothing, subLenVol, overTopElements)

                Dim dblSubQFGC1 As Double = 0.0
                Dim dblSubQFGC2 As Double = 0.0
                Dim dblSubQFGC3 As Double = 0.0
                Dim dblSubQFGC4 As Double = 0.0

                ' The mapping is crossed: slist2 feeds dblSubQFGC1 and slist1 feeds dblSubQFGC2.
                ' The text below lists formula2 first, then formula1, 3 and 4, each followed by
                ' its own subtraction.
                Dim subQFGC_formula1 As String = ReturnSubQFGCtFormula(slist2, dblSubQFGC1)
                Dim subQFGC_formula2 As String = ReturnSubQFGCtFormula(slist1, dblSubQFGC2)
                Dim subQFGC_formula3 As String = ReturnSubQFGCtFormula(slist3, dblSubQFGC3)
                Dim subQFGC_formula4 As String = ReturnSubQFGCtFormula(slist4, dblSubQFGC4)


                Dim door_formula As String = "" '门洞描述公式部分
                Dim door_formula2 As String = "" '门洞描述公式部分
                Dim window_formula As String = "" '窗户描述部分
                Dim hole_formula As String = "" '扣减的洞口描述公式部分
                Dim fanhedao_formula As String = ""
                Dim subMcdVol As Double
                ' Filled by CalcDoorWidthHeight. vect1/vect2/hei3 and vect3/vect4/hei4 make two
                ' door descriptions; hei1 with hei2 and hei5 feed the hole deduction.
                Dim vect1, vect2, vect3, vect4, hei1, hei2, hei3, hei4, hei5 As Double()
                vect1 = Nothing
                vect2 = Nothing
                vect3 = Nothing
                vect4 = Nothing
                hei1 = Nothing
                hei2 = Nothing
                hei3 = Nothing
                hei4 = Nothing
                hei5 = Nothing
                ' Also sets subMcdVol, fanhedao_formula and window_formula by reference. subMcdVol
                ' is used as an area, since it is later multiplied by ZPly.
                CalcDoorWidthHeight(InterElems1.colInterMCD, curEle, vect1, vect2, vect3, vect4, hei1, hei2, subMcdVol, fanhedao_formula, hei3, hei4, hei5, overTopElements, Nothing, Nothing, Nothing, 0, 0, window_formula)
                If Not vect1 Is Nothing OrElse Not hei3 Is Nothing Then
                    ' The last character the helper appends is dropped before the text is spliced
                    ' in.
                    door_formula = ReturnDoorWindowFormula(vect1, vect2, hei3)
                    door_formula = door_formula.Substring(0, door_formula.Length - 1)
                Else
                    door_formula = ""
                End If
                If Not vect3 Is Nothing OrElse Not hei4 Is Nothing Then
                    door_formula2 = ReturnDoorWindowFormula(vect3, vect4, hei4)
                    door_formula2 = door_formula2.Substring(0, door_formula2.Length - 1)
                Else
                    door_formula2 = ""
                End If

                ' Each opening adds to subMcdVol only when its area is above volHoleCondition ×
                ' 1000 × 1000. For example, a threshold of 0.3 gives 300000: a 600 × 400 opening
                ' (240000) stays in the wall, while 800 × 2100 (1680000) is removed.
                If Not hei1 Is Nothing OrElse Not hei5 Is Nothing Then
                    If Not hei1 Is Nothing Then
                        For hi = 0 To hei1.Length - 1
                            ' hei1 and hei2 are read with the same index, so hei2 must have at
                            ' least as many entries as hei1.
                            If hei1(hi) * hei2(hi) > volHoleCondition * 1000 * 1000 Then
                                subMcdVol = subMcdVol + hei1(hi) * hei2(hi)
                            End If
                        Next
                    End If
                    If Not hei5 Is Nothing Then
                        For hi = 0 To hei5.Length - 1
                            ' hei5 entries are already areas and are compared against the
                            ' threshold directly.
                            If hei5(hi) > volHoleCondition * 1000 * 1000 Then
                                subMcdVol = subMcdVol + hei5(hi)
                            End If
                        Next
                    End If
                    ' Gets the same threshold so the text lists the same openings that were
                    ' deducted above. The trailing character is removed only when text came back.
                    hole_formula = ReturnHoleFormula(hei1, hei2, hei5, volHoleCondition * 1000 * 1000)
                    If hole_formula IsNot Nothing AndAlso hole_formula.Length > 0 Then hole_formula = hole_formula.Substring(0, hole_formula.Length - 1)
                Else
                    hole_formula = ""
                End If

                ' Both fields are reset, so nothing from an earlier call survives; the result is
                ' then built with += below.
                calcResult.formula = ""
                calcResult.result = 0
                ' Each lookup label is followed by its figure: lengths divided by 1000, volumes
                ' divided by 1000 three times. The terms appear in the same order as the
                ' deductions in the result line.
                calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33198) & CTDbl(wallLen / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4762) & CTDbl(subQlen / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25452) & CTDbl(minus_hedao_length / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25468) & CTDbl(height / 1000) & overBoard_formula &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34244) & door_formula &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34264) & fanhedao_formula &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33232) & hole_formula &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) & window_formula &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(16478) & door_formula2 &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33264) & CTDbl(ZPly / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23640) & CTDbl(yzzVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) & CTDbl(yzlVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) & CTDbl(yzqVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) & CTDbl(yzneqVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) & CTDbl(yzbVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) & CTDbl(subPoleVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28882) & CTDbl(GzzMyc_Vol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(25512) & CTDbl(subLenVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14166) & CTDbl(qqGirderVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14200) & CTDbl(qqBoardVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34284) & CTDbl(qqBJYVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34304) & CTDbl(qqLJYVol / 1000 / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34324) & CTDbl(removedPingtaiBanFromVol / 1000 / 1000 / 1000)


                ' Example: wallLen 6000, length deduction 400, height 3000, hotLevelDeduct 120,
                ' subMcdVol 1680000, ZPly 200. That gives ((5600 × 2880 − 1680000) × 200) =
                ' 2889600000 before the other deductions, i.e. 2.8896 after the /1000 steps.
                calcResult.result += (((wallLen - subQlen - minus_hedao_length) * (height - hotLevelDeduct) - subMcdVol) * ZPly - _
                    yzzVol - yzlVol - yzqVol - yzneqVol - yzbVol - subPoleVol - _
                     GzzMyc_Vol - subLenVol - qqGirderVol - qqBoardVol - qqLJYVol - qqBJYVol _
                     - removedPingtaiBanFromVol - qqIntersectVol) / 1000 / 1000 / 1000

                ' This overload takes all of InterElems1; its interQFGCVol and interYXVol are used
                ' next.
                Dim wallInterDlQdQFGcJcVolInfoCopy As WallVolInfo = CType(GetQQIntersectVolume(qqSolid, InterElems1, overTopElements, isQdOrDe, countItem), WallVolInfo)

                ' When CalcSubLTJ1 read all data, the four itemised QFGC amounts are subtracted.
                ' Otherwise the single intersection volume is subtracted, so the same pieces are
                ' never taken off twice.
                If isReadAllData1 Then
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34346) & subQFGC_formula2 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
                    calcResult.result -= dblSubQFGC2
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34370) & subQFGC_formula1 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
                    calcResult.result -= dblSubQFGC1
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34388) & subQFGC_formula3 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
                    calcResult.result -= dblSubQFGC3
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34406) & subQFGC_formula4 & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34364)
                    calcResult.result -= dblSubQFGC4
                Else
                    calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34424) & CTDbl(wallInterDlQdQFGcJcVolInfoCopy.interQFGCVol / 1000 / 1000 / 1000)
                    calcResult.result -= wallInterDlQdQFGcJcVolInfoCopy.interQFGCVol / 1000 / 1000 / 1000
                End If

                ' The YX intersection is subtracted in both cases above.
                calcResult.formula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(wallInterDlQdQFGcJcVolInfoCopy.interYXVol / 1000 / 1000 / 1000)
                calcResult.result -= wallInterDlQdQFGcJcVolInfoCopy.interYXVol / 1000 / 1000 / 1000

            Else
                ' Contact with a filtered set means the itemised helpers are skipped. The whole
                ' solid is intersected with every set in InterElems1 instead.
                Dim wallInterElemVolInfo As WallVolInfo = CType(GetQQIntersectVolume(curSolid, InterElems1, overTopElements, isQdOrDe, countItem), WallVolInfo)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33432) & CTDbl(wallLen / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33330) & CTDbl(height / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33444) & CTDbl(ZPly / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23640) & CTDbl(wallInterElemVolInfo.interYZZVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) & CTDbl(wallInterElemVolInfo.interYZLVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) & CTDbl(wallInterElemVolInfo.interYZQVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) & CTDbl(wallInterElemVolInfo.interYZNEQVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) & CTDbl(wallInterElemVolInfo.interYZBVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33344) & CTDbl(wallInterElemVolInfo.interYZYTBVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33368) & CTDbl(wallInterElemVolInfo.interYZKTBVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33392) & CTDbl(wallInterElemVolInfo.interYZLTVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33414) & CTDbl(wallInterElemVolInfo.interZDVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14112) & CTDbl(wallInterElemVolInfo.interZMVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13984) & CTDbl(wallInterElemVolInfo.interMTJVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14028) & CTDbl(wallInterElemVolInfo.interJSJVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14048) & CTDbl(wallInterElemVolInfo.interJCLVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14090) & CTDbl(wallInterElemVolInfo.interSBJCVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14068) & CTDbl(wallInterElemVolInfo.interTXJCVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14006) & CTDbl(wallInterElemVolInfo.interDLJCVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) & CTDbl(wallInterElemVolInfo.interPoleVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33286) & CTDbl(wallInterElemVolInfo.InterRFQPoleVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) & CTDbl(wallInterElemVolInfo.interTWallVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14166) & CTDbl(wallInterElemVolInfo.interGirderVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33308) & CTDbl(wallInterElemVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14200) & CTDbl(wallInterElemVolInfo.interBoardVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34424) & CTDbl(wallInterElemVolInfo.interQFGCVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) & CTDbl(wallInterElemVolInfo.interMCDVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34448) & CTDbl(wallInterElemVolInfo.interQWallVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34324) & CTDbl(wallInterElemVolInfo.interStairsLanding / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(wallInterElemVolInfo.interYXVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34304) & CTDbl(wallInterElemVolInfo.interLJYVol / 1000 / 1000 / 1000) _
                        & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34284) & CTDbl(wallInterElemVolInfo.interBJYVol / 1000 / 1000 / 1000)
                ' Gross box volume wallLen × height × ZPly, less the sum of the WallVolInfo
                ' intersection volumes, scaled down by 1000 three times.
                calcResult.result = ((wallLen * height) * ZPly - (wallInterElemVolInfo.interYZZVol + wallInterElemVolInfo.interYZLVol + wallInterElemVolInfo.interYZQVol + wallInterElemVolInfo.interYZNEQVol + wallInterElemVolInfo.interYZBVol _
                                            + wallInterElemVolInfo.interYZYTBVol + wallInterElemVolInfo.interYZKTBVol + wallInterElemVolInfo.interYZLTVol + wallInterElemVolInfo.interYXVol + wallInterElemVolInfo.interZDVol _
                             + wallInterElemVolInfo.interZMVol + wallInterElemVolInfo.interPoleVol + wallInterElemVolInfo.InterRFQPoleVol + wallInterElemVolInfo.interTWallVol + wallInterElemVolInfo.interGirderVol + wallInterElemVolInfo.InterRFQGirderVol _
                             + wallInterElemVolInfo.interBoardVol + wallInterElemVolInfo.interQFGCVol + wallInterElemVolInfo.interMCDVol + wallInterElemVolInfo.interQWallVol + wallInterElemVolInfo.interStairsLanding + wallInterElemVolInfo.interLJYVol + wallInterElemVolInfo.interBJYVol _
                             + wallInterElemVolInfo.interMTJVol + wallInterElemVolInfo.interJSJVol + wallInterElemVolInfo.interJCLVol + wallInterElemVolInfo.interSBJCVol + wallInterElemVolInfo.interTXJCVol + wallInterElemVolInfo.interDLJCVol _
                                                              )) / 1000 / 1000 / 1000
            End If
        Else
            ' Revit reports Solid.Volume in cubic feet, so multiplying by 0.3048 three times gives
            ' cubic metres. For example, 100 ft³ becomes about 2.8317.
            Dim wallVol As Double = curSolid.Volume * 0.3048 * 0.3048 * 0.3048
            ' Same intersection call as the rectangular contact branch. Only the gross volume
            ' differs.
            Dim wallInterElemVolInfo As WallVolInfo = CType(GetQQIntersectVolume(curSolid, InterElems1, overTopElements, isQdOrDe, countItem), WallVolInfo)
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) & CTDbl(wallVol) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23640) & CTDbl(wallInterElemVolInfo.interYZZVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23026) & CTDbl(wallInterElemVolInfo.interYZLVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23046) & CTDbl(wallInterElemVolInfo.interYZQVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23066) & CTDbl(wallInterElemVolInfo.interYZNEQVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23090) & CTDbl(wallInterElemVolInfo.interYZBVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33344) & CTDbl(wallInterElemVolInfo.interYZYTBVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33368) & CTDbl(wallInterElemVolInfo.interYZKTBVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33392) & CTDbl(wallInterElemVolInfo.interYZLTVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33414) & CTDbl(wallInterElemVolInfo.interZDVol / 1000 / 1000 / 1000) & _
             btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14112) & CTDbl(wallInterElemVolInfo.interZMVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13984) & CTDbl(wallInterElemVolInfo.interMTJVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14028) & CTDbl(wallInterElemVolInfo.interJSJVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14048) & CTDbl(wallInterElemVolInfo.interJCLVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14090) & CTDbl(wallInterElemVolInfo.interSBJCVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14068) & CTDbl(wallInterElemVolInfo.interTXJCVol / 1000 / 1000 / 1000) & _
               btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14006) & CTDbl(wallInterElemVolInfo.interDLJCVol / 1000 / 1000 / 1000) & _
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) & CTDbl(wallInterElemVolInfo.interPoleVol / 1000 / 1000 / 1000) & _
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33286) & CTDbl(wallInterElemVolInfo.InterRFQPoleVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) & CTDbl(wallInterElemVolInfo.interTWallVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14166) & CTDbl(wallInterElemVolInfo.interGirderVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(33308) & CTDbl(wallInterElemVolInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14200) & CTDbl(wallInterElemVolInfo.interBoardVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34424) & CTDbl(wallInterElemVolInfo.interQFGCVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) & CTDbl(wallInterElemVolInfo.interMCDVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34448) & CTDbl(wallInterElemVolInfo.interQWallVol / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34324) & CTDbl(wallInterElemVolInfo.interStairsLanding / 1000 / 1000 / 1000) & _
              btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14466) & CTDbl(wallInterElemVolInfo.interYXVol / 1000 / 1000 / 1000) & _
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34304) & CTDbl(wallInterElemVolInfo.interLJYVol / 1000 / 1000 / 1000) & _
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(34284) & CTDbl(wallInterElemVolInfo.interBJYVol / 1000 / 1000 / 1000)
            ' Subtracts the same WallVolInfo terms as the rectangular contact branch. They are
            ' scaled by 1000 three times to match wallVol in cubic metres.
            calcResult.result = wallVol - (wallInterElemVolInfo.interYZZVol + wallInterElemVolInfo.interYZLVol + wallInterElemVolInfo.interYZQVol + wallInterElemVolInfo.interYZNEQVol + wallInterElemVolInfo.interYZBVol + _
              wallInterElemVolInfo.interYZYTBVol + wallInterElemVolInfo.interYZKTBVol + wallInterElemVolInfo.interYZLTVol + wallInterElemVolInfo.interZDVol + wallInterElemVolInfo.interZMVol + wallInterElemVolInfo.interPoleVol + wallInterElemVolInfo.InterRFQPoleVol + wallInterElemVolInfo.interTWallVol + wallInterElemVolInfo.interGirderVol + _
               wallInterElemVolInfo.InterRFQGirderVol + wallInterElemVolInfo.interMTJVol + wallInterElemVolInfo.interJSJVol + wallInterElemVolInfo.interJCLVol + wallInterElemVolInfo.interSBJCVol + wallInterElemVolInfo.interTXJCVol + wallInterElemVolInfo.interBoardVol + wallInterElemVolInfo.interQFGCVol + wallInterElemVolInfo.interMCDVol + wallInterElemVolInfo.interDLJCVol + _
               wallInterElemVolInfo.interQWallVol + wallInterElemVolInfo.interBJYVol + wallInterElemVolInfo.interYXVol + wallInterElemVolInfo.interStairsLanding + wallInterElemVolInfo.interLJYVol) / 1000 / 1000 / 1000
        End If
        ' Taken before the check call, so the value returned does not depend on anything
        ' GetDedectionsCheckContent does to calcResult.
        Dim resultVol As Double = calcResult.result
        ' Receives the shared overTopElements collection and calcResult by reference once the
        ' volume is final.
        GetDedectionsCheckContent(curEle, overTopElements, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        Return resultVol
    End Function

End Class
