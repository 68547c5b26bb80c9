' Computes the concrete volume of one slab element for quantity takeoff and writes both a readable
' formula and a numeric result into calcResult. The rule list arrRule decides which class-level
' element collections are attached to a BoardInterElem and which hole parameters apply. When the
' calculation is standard, xs is 1 and no solid-tested collection is non-empty, deductions come
' from area and volume helpers; otherwise GetBoardSubVol measures intersections against curSolid.
' Arithmetic runs in millimetres, so results are divided by 1,000,000,000 to give cubic metres.
' Every path ends by passing curBoardCutList to GetDedectionsCheckContent.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    '交叉板

    '次肋梁
    '环基础

    '次肋梁
    '环梁
    '圈梁

    '砌体墙

#Region "板"
    ''' <summary>
    ''' 计算详细板的工程量
    ''' </summary>
    ''' <param name="curSolid">计算的实体</param>
    ''' <param name="holeSolid">板自身的洞口的实体</param>
    ''' <param name="area">面积</param>
    ''' <param name="tempAreaStr">面积的内容</param>
    ''' <param name="volume">整体体积</param>
    ''' <param name="isStander">是否为标准立方计算</param>
    ''' <param name="xs"></param>
    ''' <param name="IsMultiDraw">是否为整体绘制</param>
    ''' <param name="arrRule">扣减的规则</param>
    ''' <param name="colEndCrossGirder">圈梁、框架梁预留的预算工程量</param>
    ''' <param name="colJSJParam">积水槽的体积</param>
    ''' <param name="colJSJHoleParam">积水槽到板上洞口的体积</param>
    ''' <param name="colDGParam">吊沟的体积</param>
    ''' <param name="volPoleCondition">到柱上开洞条件</param>
    ''' <param name="holeCondition">洞口的扣减条件</param>
    ''' <param name="CGAddFloorMethod">柱帽与板的混凝土处理方式</param>
    ''' <param name="CGSplitMethod">柱帽与板的分折方式</param>
    ''' <param name="calcResult">计算的工程量的值</param>
    ''' <remarks></remarks>
    Public Sub CalcBjyCGVol(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, _
                            ByVal tempAreaStr As String, ByVal volume As Double, ByVal isStander As Boolean, _
                            ByVal xs As Double, ByVal IsMultiDraw As Boolean, ByVal arrRule As ArrayList, _
                            ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection, _
                            ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, _
                            ByVal volPoleCondition As Double, ByVal holeCondition As Double, _
                            ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, _
                           ByRef calcResult As CalcResult, ByVal countItem As String)
        '与板相交的内容
        Dim boardInter As New BoardInterElem
        ' Becomes True when any collection that needs solid-based measurement turns out non-empty.
        ' That forces the GetBoardSubVol branch even for a standard slab with xs of 1.
        Dim bIsInterEle As Boolean = False

        '板上洞口的相交集合
        Dim colHoleCG As Collection = Nothing
        ' These hold the rule-selected column and girder sets until they are merged into
        ' boardInter.colInterPole and colInterGirder. Each one stays Nothing when its rule is
        ' absent.
        Dim colHoleQPole As Collection = Nothing
        Dim colHoleLGirder As Collection = Nothing
        Dim colHoleCGirder As Collection = Nothing
        Dim colHoleKGirder As Collection = Nothing
        Dim colHoleDGirder As Collection = Nothing

        ' Set only by the JSJ cut rule. When it is set, ba_JSJ stays a separate volume deduction
        ' instead of being folded into the hole area.
        Dim bHasHolePoleOrJSJ As Boolean = False

        '获取开洞扣减的相交的集合
        Dim curBoardCutList As Collection = New Collection
        ' Starts as the JSJ-to-hole parameters and is replaced by colJSJParam when the JSJ cut
        ' rule is active. It is consumed by CalcGirderAndTWallVol.
        Dim tempuseBJSJHoleParam As Collection = colJSJHoleParam
        ' Stays Nothing unless the DG cut rule supplies colDGParam.
        Dim curBoardHolQPoleColParam As Collection = Nothing
        ' Set by the hole rule. It gates both the hole-area lookup and whether any hole area is
        ' deducted.
        Dim hasHoleGrid As Boolean = False
        ' True when any of the four girder rules is active.
        Dim bHasGirder As Boolean = False

        ' With a null or empty rule list, no collections are attached and bIsInterEle stays False.
        ' A standard slab with xs of 1 then takes the area path with hole area zero.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains(g_str_HoleDeductRuleKPole) Then
                colHoleCG = colKPole
            End If
            If arrRule.Contains(g_str_HoleDeductRuleQPole) Then
                colHoleQPole = colQPole
            End If

            '与集水坑求交
            If arrRule.Contains(g_str_BDeductRuleJingSJK) Then
                ' FilterIntersectElement narrows the class collection against curEle. A non-empty
                ' result marks the slab for solid-based deduction, and the blocks below repeat
                ' this pattern for other element kinds.
                boardInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not boardInter.colInterZD Is Nothing AndAlso boardInter.colInterZD.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '与门套求交
            If arrRule.Contains(g_str_BDeductRuleMaleDoorJacket) Then
                boardInter.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not boardInter.colInterMTJ Is Nothing AndAlso boardInter.colInterMTJ.Count > 0 Then
                    bIsInterEle = True
                End If
            End If
            '与剪力槽求交
            If arrRule.Contains(g_str_BDeductRuleJianLC) Then
                boardInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not boardInter.colInterJCL Is Nothing AndAlso boardInter.colInterJCL.Count > 0 Then
                    bIsInterEle = True
                End If
            End If
            '与砌体墙构造柱求交
            If arrRule.Contains(g_str_BDeductRuleQOuter) _
                OrElse arrRule.Contains(g_str_BDeductRuleQInner) Then
                ' Either the outer or the inner wall rule attaches the same filtered collection.
                boardInter.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not boardInter.colInterTXJC Is Nothing AndAlso boardInter.colInterTXJC.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '与梭包加筋求交
            If arrRule.Contains(g_str_BDeductRuleSBJC) Then
                boardInter.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not boardInter.colInterSBJC Is Nothing AndAlso boardInter.colInterSBJC.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '与垫梁加筋求交
            If arrRule.Contains(g_str_BDeductRuleZMCCouldRebar) _
                OrElse arrRule.Contains(g_str_BDeductRuleLGCouldRebar) Then
                ' Either rebar rule attaches the same filtered collection.
                boardInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not boardInter.colInterDLJC Is Nothing AndAlso boardInter.colInterDLJC.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '与直墙求交
            If arrRule.Contains(g_str_BDeductRuleWallM) Then
                boardInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not boardInter.colInterZM Is Nothing AndAlso boardInter.colInterZM.Count > 0 Then
                    bIsInterEle = True
                End If
            End If
            '与构造柱求交
            If arrRule.Contains(g_str_BDeductRuleWallX) Then
                boardInter.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If Not boardInter.colInterXG Is Nothing AndAlso boardInter.colInterXG.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '环形基础
            If arrRule.Contains(g_str_BDeductRuleRoundFoot) Then
                ' Ring foundations, shear walls and the pole and girder sets are attached
                ' unfiltered and never set bIsInterEle. They are deducted on the standard path
                ' through CalcGirderAndTWallVol.
                boardInter.colInterHJD = colHJD
            End If

            If arrRule.Contains(g_str_BDeductRuleDupSlab1) Then
                ' Only colFloor decides bIsInterEle here; the two cross-board collections are
                ' attached alongside it.
                boardInter.colInterBoard = colFloor
                boardInter.colInterBoard1 = colCrossBoard1
                boardInter.colInterBoard2 = colCrossBoard2
                If Not boardInter.colInterBoard Is Nothing AndAlso boardInter.colInterBoard.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            '板上开洞
            If arrRule.Contains(g_str_BDeductRuleHole) Then
                hasHoleGrid = True
                ' The slab's own hole solid is handed to boardInter for the GetBoardSubVol branch.
                boardInter.holeSolid = holeSolid
            End If

            '与与剪力墙求交
            If arrRule.Contains(g_str_BDeductRuleWallQ) Then
                boardInter.colInterTWall = colTwall
            End If


            ' Each girder rule fills one slot and sets bHasGirder. The pairing follows the code as
            ' written, for example the HuanGirder rule selects colKGirder.
            If arrRule.Contains(g_str_BDeductRuleLGirder) Then
                colHoleLGirder = colLGirder
                bHasGirder = True
            End If

            If arrRule.Contains(g_str_BDeductRuleKGirder) Then
                colHoleCGirder = colCGirder
                bHasGirder = True
            End If

            If arrRule.Contains(g_str_BDeductRuleHuanGirder) Then
                colHoleKGirder = colKGirder
                bHasGirder = True
            End If
            If arrRule.Contains(g_str_BDeductRuleJuanGirder) Then
                colHoleDGirder = colDGirder
                bHasGirder = True
            End If
            If arrRule.Contains(g_str_BoardCutJSJ) Then
                bHasHolePoleOrJSJ = True '积水槽作为板上洞口

                tempuseBJSJHoleParam = colJSJParam '板上洞口中按积水槽求得的值来计算，
                boardInter.colInterJsj = colJSJ
            End If

            If arrRule.Contains(g_str_BoardCutDG) Then
                curBoardHolQPoleColParam = colDGParam
                boardInter.colInterDG = colDG
            End If

            ' Both girder pairs are merged into the same boardInter.colInterGirder, after the
            ' column pair is merged into colInterPole.
            AddTwoCollection(colHoleCG, colHoleQPole, boardInter.colInterPole)
            AddTwoCollection(colHoleLGirder, colHoleCGirder, boardInter.colInterGirder)
            AddTwoCollection(colHoleKGirder, colHoleDGirder, boardInter.colInterGirder)

            If arrRule.Contains(g_str_BoardPlusYzz) Then
                boardInter.colInterYZZ = colYZZ
            End If

            If arrRule.Contains(g_str_BoardPlusYzl) Then
                boardInter.colInterYZL = colYZL
            End If

            If arrRule.Contains(g_str_BoardPlusYzq) Then
                ' The Yzq and Nyeq rules both copy into boardInter.colInterYZQ.
                CopyCollection(colYZQ, boardInter.colInterYZQ)
            End If

            If arrRule.Contains(g_str_BoardPlusNyeq) Then
                CopyCollection(colYZNEQ, boardInter.colInterYZQ)
            End If

            If arrRule.Contains(g_str_BoardPlusYzb) Then
                boardInter.colInterYZB = colYZB
            End If

            If arrRule.Contains(g_str_BoardPlusYytb) Then
                boardInter.colInterYZYTB = colYZYTB
                ' These three added-element rules also set bIsInterEle, so they push the slab onto
                ' the solid path.
                If Not boardInter.colInterYZYTB Is Nothing AndAlso boardInter.colInterYZYTB.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            If arrRule.Contains(g_str_BoardPlusKtb) Then
                boardInter.colInterYZKTB = colYZKTB
                If Not boardInter.colInterYZKTB Is Nothing AndAlso boardInter.colInterYZKTB.Count > 0 Then
                    bIsInterEle = True
                End If
            End If

            If arrRule.Contains(g_str_BoardPlusLt) Then
                boardInter.colInterYZLT = colYZLT
                If Not boardInter.colInterYZLT Is Nothing AndAlso boardInter.colInterYZLT.Count > 0 Then
                    bIsInterEle = True
                End If
            End If
        End If
        ' The tolerance treats xs within 0.00001 of 1 as exactly 1. For example, 1.000005
        ' qualifies and 1.0001 does not.
        If isStander AndAlso Not bIsInterEle AndAlso Math.Abs(xs - 1) < 0.00001 Then
            '获取洞口的面积
            Dim boardHoleCol As Collection = Nothing
            Dim ba_CG, ba_QPole As Double
            Dim colHoleBoard As Collection = Nothing
            ' These receive deductions from CalcGirderAndTWallVol in cubic millimetres. They are
            ' divided by 1,000,000,000 for the formula and the result.
            Dim ba_YZZ, ba_YZL, ba_YZQ, ba_YZNEQ, ba_YZB, ba_Pole, ba_HJD, ba_Girder, ba_TWALL, ba_JSJ, ba_DG As Double
            ba_YZZ = 0
            ba_YZL = 0
            ba_YZQ = 0
            ba_YZNEQ = 0
            ba_YZB = 0
            ba_Pole = 0
            ba_HJD = 0
            Dim boardHoleVolume As Double
            If hasHoleGrid Then
                ' The returned value is a hole area in square millimetres, as its later division
                ' by 1,000,000 shows. boardHoleCol receives the hole elements for the overlap
                ' step.
                boardHoleVolume = GetBoardHoleArea(m_doc, m_app, curEle, holeCondition, CurGraphy, boardHoleCol)
            End If

            ' volPoleCondition is scaled by 1,000,000 in the same way as holeCondition below, so
            ' 0.5 becomes 500,000. Outputs come back through the ba_ arguments, colHoleBoard and
            ' curBoardCutList.
            CalcGirderAndTWallVol(boardInter.colInterYZL, boardInter.colInterPole, boardInter.colInterHJD, _
                                  boardInter.colInterGirder, boardInter.colInterTWall, Nothing, _
                                  tempuseBJSJHoleParam, curBoardHolQPoleColParam, bHasGirder, boardHoleCol, xs, colEndCrossGirder, _
                                  volPoleCondition * 1000 * 1000, _
                                  ba_YZL, ba_Pole, ba_HJD, ba_Girder, ba_TWALL, 0, ba_JSJ, ba_DG, colHoleBoard, _
                                  curBoardCutList, ba_YZQ, boardInter.colInterYZQ, ba_YZB, boardInter.colInterYZB, _
                                  ba_YZNEQ, ba_YZZ, boardInter.colInterYZZ)
            If bHasGirder Then
                Dim girderCount As Integer = boardInter.colInterGirder.Count
                '获取圈梁底预留长度的梁的个数

            End If
            '获取板与板开洞的上的相交的集合
            Dim firstColHole As Collection = Nothing
            ' Hole elements from the slab and from CalcGirderAndTWallVol are combined so the
            ' overlap calculation can skip them.
            AddTwoCollection(boardHoleCol, colHoleBoard, firstColHole)

            If Not bHasHolePoleOrJSJ Then
                ' Without the JSJ cut rule, the JSJ volume is turned into hole area by dividing by
                ' the thickness Ply. For example, 12,000,000 mm³ at Ply 120 adds 100,000 mm².
                ' ba_JSJ is then zeroed so it is not deducted twice.
                boardHoleVolume += IIf(Ply = 0, 0, ba_JSJ / Ply)
                ba_JSJ = 0
            End If
            ' Filled by GetBoardOverVolByEntity with the volume shared with the slabs in
            ' colInterBoard, excluding firstColHole. It is subtracted last.
            Dim boardOver As Double = 0
            '减去板与板上的洞的交集
            Call GetBoardOverVolByEntity(curEle, CurGraphy, boardInter.colInterBoard, firstColHole, False, 0, boardOver, curBoardCutList)
            '板与板的扣减

            If Not TypeOf curEle Is Floor OrElse IsMultiDraw Then '非多重绘制的楼层加1次

                ' Reached for non-Floor elements or multi-draw. Revit's computed volume in cubic
                ' feet is converted with 0.3048³, so 1 ft³ gives about 0.0283 m³. The deductions
                ' gathered above are not applied to this value.
                Dim boardVolume As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048


                calcResult.formula = "V" & CePianShuYong & "=" & CTDbl(boardVolume)
                calcResult.result = boardVolume

                ' Records the deduction list and returns early, skipping the area formula below.
                Call GetDedectionsCheckContent(curEle, curBoardCutList, MemoryProperDataClass.CurType, countItem, calcResult)
                Return
            End If

            '过滤面积！不需要扣减 20150519
            If Not hasHoleGrid OrElse boardHoleVolume < (holeCondition * 1000 * 1000) Then
                ' Hole area only counts when the hole rule is on and the area reaches
                ' holeCondition × 1,000,000 mm². With holeCondition 0.3, a 200,000 mm² hole is
                ' ignored.
                boardHoleVolume = 0
            End If

            If Math.Abs(xs - 1) < 0.00001 Then
                ' Builds the text in square and cubic metres in the same order as the result
                ' expression below, with the thickness shown in metres.
                calcResult.formula = "V" & g_str_Result_Space & "=" & tempAreaStr & _
              g_str_Space & "-" & g_str_Space & CTDbl(boardHoleVolume / 1000 / 1000) & _
              "-(" & CTDbl(ba_CG / 1000 / 1000) & _
              g_str_Add & CTDbl(ba_QPole / 1000 / 1000) & _
              ")×" & CTDbl(Ply / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_YZZ / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_YZL / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_YZQ / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_YZNEQ / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_YZB / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_Pole / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_HJD / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_TWALL / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_Girder / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_JSJ / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(ba_DG / 1000 / 1000 / 1000) & "" & _
              g_str_Subtract & CTDbl(boardOver / 1000 / 1000 / 1000) & ""
            Else
                calcResult.formula = "V" & g_str_Result_Space & "=(" & tempAreaStr & _
                    g_str_Space & "-" & g_str_Space & CTDbl(boardHoleVolume / 1000 / 1000) & _
                    "-(" & CTDbl(ba_CG / 1000 / 1000) & _
                    g_str_Add & CTDbl(ba_QPole / 1000 / 1000) & _
                    ")×" & CTDbl(Ply / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_YZZ / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_YZL / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_YZQ / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_YZNEQ / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_YZB / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_Pole / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_HJD / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_TWALL / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_Girder / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_JSJ / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(ba_DG / 1000 / 1000 / 1000) & "" & _
                    g_str_Subtract & CTDbl(boardOver / 1000 / 1000 / 1000) & _
                    ")" & g_str_Multiply & CTDbl(xs)
            End If


            ' Area minus holes is multiplied by Ply, then every volume deduction is subtracted.
            ' For example, area 10,000,000 mm², Ply 120 and no deductions give 1,200,000,000 /
            ' 1,000,000,000 = 1.2 m³.
            calcResult.result = ((area - boardHoleVolume - ba_CG - ba_QPole) * Ply - _
                ba_YZZ - ba_YZL - ba_YZQ - ba_YZNEQ - ba_YZB - ba_Pole - ba_HJD - ba_TWALL - ba_Girder - _
                ba_JSJ - ba_DG - boardOver) * xs / 1000 / 1000 / 1000

        Else
            '板上穿破的计算
            Dim board_AreaInfo As BoardVolInfo = GetBoardSubVol(curSolid, boardInter, curBoardCutList, countItem)
            ' board_AreaInfo holds the intersection volumes in cubic millimetres measured by
            ' GetBoardSubVol, which also appends to curBoardCutList. Standard slabs start from
            ' area × Ply × xs.
            If isStander Then
                If Math.Abs(xs - 1) < 0.00001 Then
                    calcResult.formula = "V" & g_str_Result_Space & "=" & tempAreaStr & _
                    g_str_Multiply & CTDbl(Ply / 1000)
                Else
                    calcResult.formula = "V" & g_str_Result_Space & "=" & tempAreaStr & _
                    g_str_Multiply & CTDbl(Ply / 1000) & _
                    g_str_Multiply & CTDbl(xs)
                End If

                ' For example, area 8,000,000 mm², Ply 150 and xs 1.05 give 1.26 m³ before
                ' deductions.
                calcResult.result = (area * Ply) * xs / 1000 / 1000 / 1000
            Else
                ' Non-standard slabs start from the supplied volume as it stands, without xs.
                calcResult.formula = "V" & CePianShuYong & "=" & CTDbl(volume)
                calcResult.result = volume
            End If

            ' The formula lists every deduction in cubic metres, including ones that are zero.
            calcResult.formula += g_str_Subtract & CTDbl(board_AreaInfo.interXGVol / 1000 / 1000 / 1000) & _
                g_str_Subtract & CTDbl(board_AreaInfo.interZMVol / 1000 / 1000 / 1000) & _
            g_str_Subtract & CTDbl(board_AreaInfo.interPoleVol / 1000 / 1000 / 1000) & _
            g_str_Subtract & CTDbl(board_AreaInfo.interMTJVol / 1000 / 1000 / 1000) & _
            g_str_Subtract & CTDbl(board_AreaInfo.interDLJCVol / 1000 / 1000 / 1000) & _
            g_str_Subtract & CTDbl(board_AreaInfo.interZDVol / 1000 / 1000 / 1000) & _
             g_str_Subtract & CTDbl(board_AreaInfo.interJCLVol / 1000 / 1000 / 1000) & _
            g_str_Subtract & CTDbl(board_AreaInfo.interTXJCVol / 1000 / 1000 / 1000) & g_str_Subtract & CTDbl(board_AreaInfo.interSBJCVol / 1000 / 1000 / 1000) & "" & _
            g_str_Subtract & CTDbl(board_AreaInfo.interHJDVol / 1000 / 1000 / 1000) & _
        g_str_Subtract & CTDbl(board_AreaInfo.interTWallVol / 1000 / 1000 / 1000) & _
        g_str_Subtract & CTDbl(board_AreaInfo.interGirderVol / 1000 / 1000 / 1000) & _
         g_str_Subtract & CTDbl(board_AreaInfo.interBoardVol / 1000 / 1000 / 1000) & _
         g_str_Subtract & CTDbl(board_AreaInfo.interJSJVol / 1000 / 1000 / 1000) & _
         g_str_Subtract & CTDbl(board_AreaInfo.interDGVol / 1000 / 1000 / 1000) & _
         g_str_Subtract & CTDbl(board_AreaInfo.interHoleVol / 1000 / 1000 / 1000)


            ' The same sixteen volumes are summed and converted together, so the formula and the
            ' result stay consistent.
            calcResult.result -= (board_AreaInfo.interXGVol + _
            board_AreaInfo.interSBJCVol + board_AreaInfo.interTXJCVol + _
            board_AreaInfo.interJCLVol + board_AreaInfo.interZDVol + _
            board_AreaInfo.interDLJCVol + board_AreaInfo.interMTJVol + _
            board_AreaInfo.interZMVol + board_AreaInfo.interPoleVol + _
             board_AreaInfo.interTWallVol + _
            board_AreaInfo.interHJDVol + board_AreaInfo.interGirderVol + _
        board_AreaInfo.interBoardVol + board_AreaInfo.interJSJVol + _
        board_AreaInfo.interDGVol + board_AreaInfo.interHoleVol) / 1000 / 1000 / 1000

        End If
        ' Both the standard non-returning path and the solid path record their deductions here.
        Call GetDedectionsCheckContent(curEle, curBoardCutList, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region

End Class
