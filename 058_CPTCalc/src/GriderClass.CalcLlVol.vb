' Works out the net volume of the current girder element for one quantity item and writes a
' readable formula and the numeric result into calcResult. The rule names in arrRule decide which
' neighbouring element collections are attached to a GirderVolInterElem and whether the wall flags
' T1 to T3 are raised; these collections, such as colKQZ, colXG or colTwall, are class-level
' state. When certain attached categories actually meet the girder, or a slanted column is
' present, all deductions come from polygon intersection volumes. Otherwise parallel and end
' girder lengths are cut from the length, and wall, board and other overlaps are subtracted
' separately. Both paths end by passing colNoIntersectWall, handed to every helper along the way,
' to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports LockClass.Math
Imports CPTCalc.BasePointAndFilterClass
Imports CptLib
Imports CommonLib
Imports CommonLib.BaseCommon
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' calcResult is ByRef, and both its formula and result are overwritten in either branch, not
    ''' appended to. colEndCrossWall is only used on the non-intersection path.
    ''' </summary>
    Private Sub CalcLlVol(ByVal girderAreaGraphy As GraphicsBlock, ByVal xs As Double, ByVal arrRule As ArrayList,
              ByVal calcgirderTJ As Double, ByVal colCrossGirder1 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection,
                         ByVal colEndCrossWall As Collection, ByVal colParallelGirderParam As Collection, ByVal colTYTGParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' This one instance is passed to every intersect-volume helper below, so what the rules
        ' attach here decides which categories those helpers see.
        Dim girderVolInterElem As New GirderVolInterELem
        ' The board collections start empty rather than Nothing, so the helpers get an empty
        ' collection when the board rule is absent; that rule swaps in colFloor1 and colFloor2.
        Dim colGirderBoard As New Microsoft.VisualBasic.Collection
        Dim colGirderBoardParam As New Microsoft.VisualBasic.Collection
        ' Picks the branch. It is set only by a non-empty filtered collection, a non-empty YZYTB,
        ' YZKTB or YZLT collection, or a slanted column; the wall, girder, board, HJD, TYTG, YZZ,
        ' YZL, YZQ and YZB rules never set it.
        Dim hIntersect As Boolean = False
        ' These stay Nothing unless their rules are present, and are passed on as Nothing to the
        ' length and board helpers.
        Dim colGirderParam As Collection = Nothing
        Dim colGirderParallelParam As Collection = Nothing
        Dim colTYTGParam1 As Collection = Nothing
        Dim subTYTG As Boolean = False
        ' The same collection goes to every helper and finally to GetDedectionsCheckContent, so
        ' anything the helpers put in it reaches that check.
        Dim colNoIntersectWall As New Collection
        ' Each of the three wall rule groups raises its own flag, while all of them assign the
        ' same colTwall.
        Dim T1 As Boolean = False
        Dim T2 As Boolean = False
        Dim T3 As Boolean = False

        ' If arrRule is Nothing or empty, nothing is attached and hIntersect stays False, so the
        ' else branch runs on the gross size and the helpers' own results.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Every column in colKQZ is attached, but only slanted ones switch to the intersection
            ' path. For example, three columns with one slanted give subZD = 1 and hIntersect =
            ' True.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(364)) Then
                girderVolInterElem.colInterPole = colKQZ
                Dim subZD As Double = 0.0
                For Each ele As Element In colKQZ
                    If TypeOf (ele) Is FamilyInstance AndAlso DirectCast(ele, FamilyInstance).IsSlantedColumn Then
                        subZD += 1
                    End If
                Next
                If subZD > 0 Then
                    hIntersect = True
                End If
            End If
            ' FilterIntersectElement narrows a class-level collection against curEle, and only a
            ' non-empty result forces the intersection path. The same pattern repeats for the
            ' categories that follow.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1884)) Then
                girderVolInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If girderVolInterElem.colInterXG IsNot Nothing AndAlso girderVolInterElem.colInterXG.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1874)) Then
                girderVolInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If girderVolInterElem.colInterZM IsNot Nothing AndAlso girderVolInterElem.colInterZM.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1242)) Then
                girderVolInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If girderVolInterElem.colInterMTJ IsNot Nothing AndAlso girderVolInterElem.colInterMTJ.Count > 0 Then
                    hIntersect = True
                End If
            End If
            ' Either of two rule names selects this category, and the assignment happens once even
            ' if both are present.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1246)) OrElse arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1252)) Then
                girderVolInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If girderVolInterElem.colInterDLJC IsNot Nothing AndAlso girderVolInterElem.colInterDLJC.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1266)) Then
                girderVolInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If girderVolInterElem.colInterJSJ IsNot Nothing AndAlso girderVolInterElem.colInterJSJ.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1278)) Then
                girderVolInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If girderVolInterElem.colInterJCL IsNot Nothing AndAlso girderVolInterElem.colInterJCL.Count > 0 Then
                    hIntersect = True
                End If
            End If
            ' Same two-name selection as above, here for the TXJC collection.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1232)) OrElse
                arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1236)) Then
                girderVolInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If girderVolInterElem.colInterTXJC IsNot Nothing AndAlso girderVolInterElem.colInterTXJC.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1862)) Then
                girderVolInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If girderVolInterElem.colInterSBJC IsNot Nothing AndAlso girderVolInterElem.colInterSBJC.Count > 0 Then
                    hIntersect = True
                End If
            End If
            ' All three wall rules assign the same colTwall, so combining them changes only which
            ' flags are True.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4224)) Then
                girderVolInterElem.colInterTWall = colTwall
                T1 = True
            End If
            ' The rule name that enables the column check above also raises T2 here.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(364)) OrElse arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4240)) Then
                girderVolInterElem.colInterTWall = colTwall
                T2 = True
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4262)) Then
                girderVolInterElem.colInterTWall = colTwall
                T3 = True
            End If
            ' colGirderParam is what GetCrossGirderLength receives in the else branch; without
            ' this rule it gets Nothing.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1382)) Then
                colGirderParam = colGirder
                colGirderParallelParam = colParallelGirderParam
                girderVolInterElem.colInterGirder = colCrossGirder1
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1318)) Then
                girderVolInterElem.colInterBoard = colFloor
                colGirderBoard = colFloor1
                colGirderBoardParam = colFloor2
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(1990)) Then
                girderVolInterElem.colInterHJD = colHJD
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4268)) Then
                girderVolInterElem.colInterTYTG = colTYTG
            End If
            ' colTYTGParam1 is only read by the board volume helper in the else branch.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4272)) Then
                subTYTG = True
                colTYTGParam1 = colTYTGParam
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4318)) Then
                girderVolInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4320)) Then
                girderVolInterElem.colInterYZL = colYZL
            End If
            ' This rule and the next both pass colInterYZQ as the CopyCollection target, with
            ' colYZQ and colYZNEQ as the respective sources.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4322)) Then
                CopyCollection(colYZQ, girderVolInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4324)) Then
                CopyCollection(colYZNEQ, girderVolInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4326)) Then
                girderVolInterElem.colInterYZB = colYZB
            End If
            ' Unlike the other YZ collections before them, this one and the next two force the
            ' intersection path when non-empty.
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4328)) Then
                girderVolInterElem.colInterYZYTB = colYZYTB
                If girderVolInterElem.colInterYZYTB IsNot Nothing AndAlso girderVolInterElem.colInterYZYTB.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4330)) Then
                girderVolInterElem.colInterYZKTB = colYZKTB
                If girderVolInterElem.colInterYZKTB IsNot Nothing AndAlso girderVolInterElem.colInterYZKTB.Count > 0 Then
                    hIntersect = True
                End If
            End If
            If arrRule.Contains(ProjectXmlAndImge.ImgeMethod.GetName(4332)) Then
                girderVolInterElem.colInterYZLT = colYZLT
                If girderVolInterElem.colInterYZLT IsNot Nothing AndAlso girderVolInterElem.colInterYZLT.Count > 0 Then
                    hIntersect = True
                End If
            End If
        End If

        ' On this path all deductions come from GirderVolInfo; girder lengths are not trimmed.
        If hIntersect Then
            Dim hJT As Boolean = False
            ' hJT is checked after the call. When it is True, the first result is replaced by
            ' GetPolygonGirderIntersectVol2 computed from the same inputs.
            Dim girderIntersectVol As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, T1, T2, T3, girderVolInterElem, colNoIntersectWall, countItem, hJT)
            If hJT Then
                girderIntersectVol = GetPolygonGirderIntersectVol2(curEle, T1, T2, T3, girderVolInterElem, colNoIntersectWall, countItem)
            End If

            ' Each dimension is scaled by 1/1000 for display. For example, 300, 600 and 5000 give
            ' 0.3*0.6*5.
            calcResult.formula = "宽度*深度*长度=" & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) &
                    "*" & CTDbl(length / 1000)
            ' Continuing the example: 0.3*0.6*5 = 0.9, in the same cubic scale the deductions are
            ' brought to below.
            calcResult.result = width / 1000 * (height / 1000) * (length / 1000)
            ' Every deduction term is printed, including zeros, with each volume scaled by 1/1000
            ' three times to match the gross figure.
            calcResult.formula &= "-扣槽钢高强托板=" & CTDbl(girderIntersectVol.interYZZVol / 1000 / 1000 / 1000) &
                "-扣槽钢高强拉条=" & CTDbl(girderIntersectVol.interYZLVol / 1000 / 1000 / 1000) &
                "-扣槽钢高强T头=" & CTDbl(girderIntersectVol.interYZQVol / 1000 / 1000 / 1000) &
                "-扣槽钢高强压E=" & CTDbl(girderIntersectVol.InterYZNEQVol / 1000 / 1000 / 1000) &
                "-扣喷蜡搭接=" & CTDbl(girderIntersectVol.interYZBVol / 1000 / 1000 / 1000) &
                "-扣喷蜡主预留槽=" & CTDbl(girderIntersectVol.interYZYTBVol / 1000 / 1000 / 1000) &
                "-扣喷蜡开天板=" & CTDbl(girderIntersectVol.interYZKTBVol / 1000 / 1000 / 1000) &
                "-扣喷蜡拉条=" & CTDbl(girderIntersectVol.interYZLTVol / 1000 / 1000 / 1000) &
                "-扣小构件=" & CTDbl(girderIntersectVol.interXGVol / 1000 / 1000 / 1000) &
                 "-扣闸门=" & CTDbl(girderIntersectVol.interZMVol / 1000 / 1000 / 1000) &
                    "-扣屈折柱=" & CTDbl(girderIntersectVol.interPoleVol / 1000 / 1000 / 1000) &
                   "-扣电缆井=" & CTDbl(girderIntersectVol.interDLJCVol / 1000 / 1000 / 1000) &
                       "-扣接头盒基础=" & CTDbl(girderIntersectVol.interJSJVol / 1000 / 1000 / 1000) &
                       "-扣通用缆沟=" & CTDbl(girderIntersectVol.interMTJVol / 1000 / 1000 / 1000) &
                    "-扣交叉互联井=" & CTDbl(girderIntersectVol.interJCLVol / 1000 / 1000 / 1000) &
                           "-扣通信井=" & CTDbl(girderIntersectVol.interTXJCVol / 1000 / 1000 / 1000) &
                           "-扣设备基础=" & CTDbl(girderIntersectVol.interSBJCVol / 1000 / 1000 / 1000) &
                   "-扣混凝土构件=" & CTDbl(girderIntersectVol.interHJDVol / 1000 / 1000 / 1000) &
                   "-扣混凝土结构=" & CTDbl(girderIntersectVol.interGirderVol / 1000 / 1000 / 1000) &
                        "-扣砖墙=" & CTDbl(girderIntersectVol.interTWallVol / 1000 / 1000 / 1000) &
                        "-扣混凝土底板=" & CTDbl(girderIntersectVol.interBoardVol / 1000 / 1000 / 1000) &
            "-扣体育铁钢筋=" & CTDbl(girderIntersectVol.interTYTGVol / 1000 / 1000 / 1000)

            ' All deduction volumes are summed, then scaled once. For example, a total of
            ' 18,000,000 removes 0.018, leaving 0.882 from 0.9.
            calcResult.result -=
                (girderIntersectVol.interYZZVol + girderIntersectVol.interYZLVol + girderIntersectVol.interYZQVol + girderIntersectVol.InterYZNEQVol + girderIntersectVol.interYZBVol + girderIntersectVol.interYZYTBVol + girderIntersectVol.interYZKTBVol + girderIntersectVol.interYZLTVol + girderIntersectVol.interXGVol +
           girderIntersectVol.interZMVol + girderIntersectVol.interPoleVol + girderIntersectVol.interHJDVol +
           girderIntersectVol.interDLJCVol + girderIntersectVol.interJSJVol + girderIntersectVol.interMTJVol +
           girderIntersectVol.interJCLVol + girderIntersectVol.interTWallVol + girderIntersectVol.interGirderVol +
           girderIntersectVol.interBoardVol + girderIntersectVol.interTYTGVol + girderIntersectVol.interTXJCVol +
           girderIntersectVol.interSBJCVol) / 1000 / 1000 / 1000
        Else
            ' These start at zero and are handed to SubstractTWallVol before being subtracted, so
            ' any value it leaves untouched subtracts nothing.
            Dim tVolZM = 0.0
            Dim tVolXG = 0.0
            Dim tVolMTJ = 0.0
            Dim tVolDLJc = 0.0
            Dim tVolJSJ = 0.0
            Dim tVolPole = 0.0
            Dim tVolHJD = 0.0
            ' A Double defaults to 0, so the later += onto tVolWall starts from zero if
            ' SubstractTWallVol leaves it unchanged.
            Dim tVolWall As Double
            ' Both start as Nothing and are handed from SubstractTWallVol on to the girder-length,
            ' end-girder and board helpers.
            Dim tInterElems As GraphicsBlock() = Nothing
            Dim colInterALLElem As Collection = Nothing
            ' This runs first because its outputs tInterElems and colInterALLElem feed every
            ' helper after it.
            SubstractTWallVol(T1, T2, T3, girderVolInterElem.colInterYZL, girderVolInterElem.colInterPole,
                      girderVolInterElem.colInterHJD, girderVolInterElem.colInterTWall, tVolXG, tVolPole, tVolHJD, tVolWall,
                               tInterElems, colInterALLElem, colEndCrossWall, colNoIntersectWall, tVolMTJ,
                      girderVolInterElem.colInterYZQ, tVolJSJ, girderVolInterElem.colInterYZB, tVolDLJc, tVolZM, girderVolInterElem.colInterYZZ)

            ' The cross (parallel) and end girder lengths shorten the girder length in the final
            ' product rather than being subtracted as volumes.
            Dim arrCrossGirder As New ElementArray, arrEndGirder As New ElementArray, calcgirderCrossTJ As Double, calcgirderEndTJ As Double, colCrossGirderParam As Collection = Nothing
            Dim colAllGirderParam As Collection = Nothing, girderTJ As Double, endGirderTJ As Double, endGirder As Double
            ' colGirderParam is Nothing here unless the girder rule was present.
            GetCrossGirderLength(colGirderParam, False, tInterElems, calcgirderCrossTJ, calcgirderEndTJ, arrCrossGirder, arrEndGirder, colInterALLElem, colCrossGirderParam, girderTJ,
                                 endGirderTJ, colAllGirderParam, colNoIntersectWall)
            ' This takes the arrays and lengths just produced, so it must follow
            ' GetCrossGirderLength.
            SubEndPointGirder(curEle, tInterElems, arrCrossGirder, arrEndGirder, calcgirderEndTJ, calcgirderCrossTJ, endGirder,
                              colCrossGirderParam, colAllGirderParam, colNoIntersectWall)
            ' AddParam receives colInterALLElem and colCrossGirderParam here, before
            ' GetGirderVolumeBoardAreaByEntity reads colInterALLElem.
            AddParam(colInterALLElem, colCrossGirderParam)
            Dim typQ As Boolean = False
            ' Only the wall volume from this result is used on this path; it is added to the wall
            ' volume from SubstractTWallVol.
            Dim girderIntersectVol As GirderVolInfo = GetPolygonGirderIntersectVol2(curEle, T1, T2, T3, girderVolInterElem, colNoIntersectWall, countItem, typQ)
            tVolWall += girderIntersectVol.interTWallVol
            Dim boardPoleVol As Double, boardXGVol As Double
            ' girderAreaGraphy and xs reach only this helper. girderTJ is passed in here and later
            ' subtracted from the total as a volume.
            Dim volGirder = GetGirderVolumeBoardAreaByEntity(curEle, girderAreaGraphy, xs, colGirderBoard, colGirderParallelParam, colTYTGParam1, colInterALLElem, boardPoleVol,
                                                             girderTJ, boardXGVol, colNoIntersectWall)
            ' Further intersection volume is added into the same total and deducted once as
            ' volGirder.
            volGirder += GetGirderIntersectVol(curEle, girderVolInterElem, colGirderBoard, colGirderBoardParam, colNoIntersectWall, countItem)
            ' The formula labels mirror the subtraction below. The cross and end lengths are shown
            ' scaled by 1/1000 as lengths, and the rest are shown as volumes.
            calcResult.formula = "宽度*深度*长度=" & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(length / 1000) &
                "-平行梁=" & CTDbl(calcgirderCrossTJ / 1000) & "-封头梁=" & CTDbl(calcgirderEndTJ / 1000) &
                "-扣屈折柱=" & CTDbl(girderTJ / 1000 / 1000 / 1000) &
                "-扣闸门=" & CTDbl(tVolZM / 1000 / 1000 / 1000) & "-扣小构件=" & CTDbl(tVolXG / 1000 / 1000 / 1000) &
                    "-扣缆沟=" & CTDbl(tVolMTJ / 1000 / 1000 / 1000) &
                    "-扣电缆井=" & CTDbl(tVolDLJc / 1000 / 1000 / 1000) & "-扣接头盒基础=" & CTDbl(tVolJSJ / 1000 / 1000 / 1000) &
                    "-扣屈折柱=" & CTDbl(tVolPole / 1000 / 1000 / 1000) & "-扣混凝土构件=" & CTDbl(tVolHJD / 1000 / 1000 / 1000) &
                    "-扣砖墙=" & CTDbl(tVolWall / 1000 / 1000 / 1000) &
                    "-扣混凝土底板=" & CTDbl(volGirder / 1000 / 1000 / 1000) & "-扣钢筋笼=" & CTDbl(boardXGVol / 1000 / 1000 / 1000)
            ' The girder lengths come off the length before multiplying. For example,
            ' 300*600*(5000-400-0) = 828,000,000, which is 0.828 before the volume deductions and
            ' the 1/1000³ scaling.
            calcResult.result = (width * height * (length - calcgirderCrossTJ - calcgirderEndTJ) -
                                 tVolZM - tVolXG - tVolMTJ - tVolDLJc - tVolJSJ - tVolPole - tVolHJD - tVolWall -
                                 volGirder - boardXGVol - girderTJ) /
                1000 / 1000 / 1000
        End If

        ' This runs after either branch, so the check sees colNoIntersectWall and calcResult as
        ' finally set, along with MemoryProperDataClass.CurType.
        GetDedectionsCheckContent(curEle, colNoIntersectWall, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
