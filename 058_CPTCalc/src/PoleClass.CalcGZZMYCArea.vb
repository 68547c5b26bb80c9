' Computes the formwork area of a column and its attached face pieces for one element, and writes
' both a readable formula string and a numeric result in square metres into calcResult.
' CalcGZZMYCArea first turns the rule names in arrRule into the deduction collections held by a
' PoleAreaInterElem. It then takes one of three exclusive paths, checked in order: measuring faces
' of the actual solid, summing per-level overlaps when wkAddStr asks for column-form calculation,
' or building a rectangular ring from the x/y sizes and a width. Every path collects deduction
' details in listPoleSubRebar and ends by passing them to GetDedectionsCheckContent. CalcGZZMYCJSJ
' is a smaller variant that uses only the wall, girder and board rules against the solid.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports ElevationLib.ElevationElemSelection
Imports ElevationLib.ModelingORComponent
Imports ElevationLib.AreaCalc
Imports ElevationLib.LevelingBase
Imports ElevationLib.AreaCalc_Pole
Imports ElevationLib.LengthCalc
Imports ElevationLib.GraphicsProcess
Imports CptLib.CptProcess_Pole
Imports CptLib.CptProcess_Town
Imports CptLib.TownElementRecognise
Imports CptLib.DrawProcess
Imports CptLib.RebarAreaCalc


Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "柱墙面积"
    '柱墙面积

    Private Sub CalcGZZMYCArea(ByVal elem As Element, ByVal GZZSolid As Solid, ByVal xVal As Double, ByVal yVal As Double,
                               ByVal mycWidth As Double, ByVal poleArea As Double,
                               ByVal colGZZMYCParam As Microsoft.VisualBasic.Collection, ByVal zcHeight As Double,
                               ByVal arrRule As ArrayList, ByVal wkAddStr As String, ByVal isReal As Boolean,
                               ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds one collection per deduction rule; the calculation helpers below read these fields
        ' to decide what to subtract.
        Dim elemSelect As New PoleAreaInterElem
        '是否需要分别计算大于某个高度的面积
        Dim isNeedHeightArea As Boolean = False
        ' Stays Nothing unless AddTwoCollection fills it from the girder and foundation-beam
        ' collections.
        Dim colInterModulePartial As Collection = Nothing

        '柱脚节点处理
        Dim isJJD As Boolean = False
        ' isJJD and isYTMJJD decide later whether the side and corner pile-cap areas returned by
        ' the helpers are kept or reset to zero.
        Dim isYTMJJD As Boolean = False

        ' Receives the deduction records from every helper call, and is handed to
        ' GetDedectionsCheckContent at the end of whichever path runs.
        Dim listPoleSubRebar As New Collection
        ' With arrRule Nothing or empty, every elemSelect collection keeps its default, and
        ' isNeedHeightArea stays False. The solid-face path then runs only when isReal is set.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then                  '选择墙
            If arrRule.Contains("桩脸") Then       '桩脸
                ' Filtering uses the class-level curEle, not the elem parameter. A non-empty
                ' result switches the calculation to the solid-face path.
                elemSelect.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not elemSelect.colInterZM Is Nothing AndAlso elemSelect.colInterZM.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If

            ' Same pattern as above: keep only pile-bottom elements that intersect curEle, and
            ' force the solid-face path when any are found.
            If arrRule.Contains("桩底") Then       '桩底
                elemSelect.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not elemSelect.colInterZD Is Nothing AndAlso elemSelect.colInterZD.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If

            ' Earthwork above the pit-bottom level also forces the solid-face path when it
            ' intersects the element.
            If arrRule.Contains("坑底标高以上土方体积") Then       '坑底标高以上土方体积
                elemSelect.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not elemSelect.colInterMTJ Is Nothing AndAlso elemSelect.colInterMTJ.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If

            ' Either of the two cushion-top formwork rules fills the same collection, so listing
            ' both costs no extra work.
            If arrRule.Contains("垫层顶标高以上模板") OrElse arrRule.Contains("垫层顶标高以上模板扣筏坑") Then       '垫层顶标高以上模板
                elemSelect.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not elemSelect.colInterDLJC Is Nothing AndAlso elemSelect.colInterDLJC.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If

            ' Equipment foundations that intersect the element also force the solid-face path.
            If arrRule.Contains("设备基础") Then       '设备基础
                elemSelect.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not elemSelect.colInterSBJC Is Nothing AndAlso elemSelect.colInterSBJC.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If


            ' This filtered result only affects isNeedHeightArea, because the later check of the
            ' same rule replaces colInterJCL with the unfiltered colJCL.
            If arrRule.Contains("基础梁") Then       '基础梁
                elemSelect.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not elemSelect.colInterJCL Is Nothing AndAlso elemSelect.colInterJCL.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If


            ' Sump pits that intersect the element also force the solid-face path.
            If arrRule.Contains("集水井") Then       '集水井
                elemSelect.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not elemSelect.colInterJSJ Is Nothing AndAlso elemSelect.colInterJSJ.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If

            ' Either pile-head rule fills colInterTXJC, and any intersecting element forces the
            ' solid-face path.
            If arrRule.Contains("桩头低于或高于独立基础") OrElse arrRule.Contains("桩头低于或高于桩承台") Then       '桩头低于或高于独立基础
                elemSelect.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not elemSelect.colInterTXJC Is Nothing AndAlso elemSelect.colInterTXJC.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If


            ' The rules from here to the collection copies assign whole collections without
            ' intersection filtering, and none of them set isNeedHeightArea.
            If arrRule.Contains("基坑立墙") Then       '基坑立墙
                elemSelect.colinterQwall = colQwall
            End If
            If arrRule.Contains("土方扣地下室底板") Then       '土方扣地下室底板
                elemSelect.colInterTWall = colTwall
            End If
            ' One rule fills two fields: the ordinary girders and the separate raft-pit girder
            ' list used by the girder/board helper.
            If arrRule.Contains("土方扣连续地梁") Then       '土方扣连续地梁
                elemSelect.colInterGirder = colGirder
                elemSelect.listInterRFQGirder = colRFQGirder
            End If

            ' Overwrites the filtered set from the earlier check of the same rule with the full
            ' colJCL, so later deductions see every foundation beam.
            If arrRule.Contains("基础梁") Then       '基础梁
                elemSelect.colInterJCL = colJCL
            End If

            ' Merges girders and foundation beams into colInterModulePartial for the girder/board
            ' helpers. The parentheses make colInterJCL an expression, so even a ByRef parameter
            ' cannot reassign that field.
            AddTwoCollection(elemSelect.colInterGirder, (elemSelect.colInterJCL), colInterModulePartial)

            ' One rule feeds both the floor-board collection and, in the next check, the
            ' stair-landing collection.
            If arrRule.Contains("土方扣集水坑") Then       '土方扣坑内构件
                elemSelect.colInterBoard = colFloor
            End If


            If arrRule.Contains("土方扣集水坑") Then       '土方扣坑内构件
                elemSelect.colInterStairsLanding = colStairsLanding
            End If

            ' Both pile-cap rules point colInterMCD at the same colMCD; only the flag set
            ' alongside tells the two apart.
            If arrRule.Contains("基础钢筋等长") Then       '基础钢筋等长
                isJJD = True
                elemSelect.colInterMCD = colMCD
            End If

            If arrRule.Contains("基础钢筋加密") Then       '基础钢筋加密
                isYTMJJD = True
                elemSelect.colInterMCD = colMCD
            End If


            If arrRule.Contains("柱面主筋的连接板，连接板为一般做法") Then       '连接板为一般做法
                elemSelect.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("柱面连接板伸出柱面小于等于200的一般做法") Then       '连接板伸出大于200的一般做法
                elemSelect.colInterYZL = colYZL
            End If
            If arrRule.Contains("柱面连接板伸出柱面小于等于200的圆角做法") Then       '连接板伸出小于200的圆角做法
                ' The rounded and the over-200 connection-plate rules both copy into colInterYZQ,
                ' so either rule, or both, feeds the same deduction set.
                CopyCollection(colYZQ, elemSelect.colInterYZQ)
            End If
            If arrRule.Contains("柱面连接板伸出柱面大于200的普通做法和圆角做法") Then       '连接板伸出大于200的普通做法和圆角做法
                CopyCollection(colYZNEQ, elemSelect.colInterYZQ)
            End If
            If arrRule.Contains("柱面壁柱面主筋连接板为一般做法") Then       '壁柱面连接板为一般做法
                elemSelect.colInterYZB = colYZB
            End If
            ' The three template rules below take the whole collection unfiltered, but still force
            ' the solid-face path when that collection is non-empty.
            If arrRule.Contains("柱面柱腰筒B两侧模板增加面积圆头模板") Then       '圆头模板
                elemSelect.colInterYZYTB = colYZYTB
                If Not elemSelect.colInterYZYTB Is Nothing AndAlso elemSelect.colInterYZYTB.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If
            If arrRule.Contains("柱面扣B两侧模板方头模板") Then       '方头模板
                elemSelect.colInterYZKTB = colYZKTB
                If Not elemSelect.colInterYZKTB Is Nothing AndAlso elemSelect.colInterYZKTB.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If
            If arrRule.Contains("柱面柱腰筒B两侧模板增加面积梁托模板") Then         '两侧梁托模板
                elemSelect.colInterYZLT = colYZLT
                If Not elemSelect.colInterYZLT Is Nothing AndAlso elemSelect.colInterYZLT.Count > 0 Then
                    isNeedHeightArea = True
                End If
            End If
        End If

        ' Shared accumulators, all in square millimetres; the helper calls fill them through ByRef
        ' parameters, and both the formula and the result divide by 1000 twice.
        Dim colInterModule As List(Of CptLib.OverObjClass) = Nothing
        Dim areaInterGirderPartial As Double = 0
        Dim areaInterBoardPartial As Double = 0
        Dim areaInterHoleInRect As Double = 0
        Dim intersectArea As Double = 0
        Dim subInter As List(Of CptLib.OverObjClass)

        subInter = New List(Of CptLib.OverObjClass)
        Dim areaWallMoudleOverGZZMYC As Double = 0
        Dim areaWallMoudleOverGZZMYC2 As Double = 0
        Dim areaWallMoudleOverGZZMYC3 As Double = 0
        Dim areaWallMoudleOverGZZMYC4 As Double = 0
        Dim areaWallMoudleOverGZZMYC5 As Double = 0

        Dim areaEQMoudle As Double = 0
        Dim areaCGMoudle As Double = 0
        Dim areaBZAdd As Double = 0
        Dim areaMCDS As Double = 0
        Dim areaMCDC As Double = 0

        Dim areaGirderRFQ As Double = 0

        ' Path 1: measure the real solid. It runs when the caller asks for real geometry, or when
        ' any intersecting deduction rule matched above, because those overlaps can only be
        ' measured on the solid.
        If isReal OrElse isNeedHeightArea Then
            '墙基础面积
            Dim bottomSolid As FaceArray = GetPoleMoudle(GZZSolid)

            '扣除柱脚部分面积
            Dim elemSelectResult As PoleModuleInfo = GetPoleSubArea(GZZSolid, bottomSolid, False, elemSelect, listPoleSubRebar, countItem)

            ' Area added back only when the equal-length pile-cap rule is on; otherwise it stays 0
            ' and the trailing "+" term is zero.
            Dim areaMCD As Double = 0
            If isJJD Then
                areaMCD = GetMCDSideArea(GZZSolid, colMCD)
            End If

            ' Revit face areas are in square feet; multiplying by 304.8 twice gives square
            ' millimetres. For example, a 1 ft² face gives 92903.04 mm², which becomes 0.0929 m²
            ' after the two divisions by 1000.
            Dim areaF As Double = 0
            Dim itemF As Face
            For Each itemF In bottomSolid
                areaF += itemF.Area * 304.8 * 304.8
            Next

            ' The formula spells out each deduction returned by GetPoleSubArea with its label, so
            ' a user can check the subtraction term by term.
            calcResult.formula = "面积：" + CTDbl(areaF / 1000 / 1000) & "-" & CTDbl(elemSelectResult.InterYZZModule) & "(与普通做法连接板相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZLModule) & "(连接板伸出柱面大于200的普通做法相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZQModule) & "(与连接板伸出柱面小于等于200圆角做法相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZNEQModule) & "(与连接板伸出柱面大于200普通做法和圆角做法相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZBModule) & "(与柱腰筒壁柱面连接板为一般做法相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZYTBModule) & "(与柱腰筒两侧增加面积圆头模板相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterYZKTBModule) & "(与柱腰筒两侧扣减面积方头模板相交的面积（平方米）)" &
               "-" & CTDbl(elemSelectResult.InterYZLTModule) & "(与柱腰筒两侧梁托模板相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterZDModule) & "(与桩底相交面积（平方米）)" &
                "-" & CTDbl(elemSelectResult.InterZMModule) & "(与桩面相交面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterDLJCModule) & "(与垫层模板相交面积（平方米）)" &
                  "-" & CTDbl(elemSelectResult.InterJSJModule) & "(与集水井相交面积（平方米）)" &
              "-" & CTDbl(elemSelectResult.InterMTJModule) & "(与下土方相交面积（平方米）)" & "-" & CTDbl(elemSelectResult.InterTXJCModule) & "(与桩头低于或高于独立基础相交的面积（平方米）)" &
                "-" & CTDbl(elemSelectResult.InterSBJCModule) & "(与设备基础相交的面积（平方米）)" &
                             "-" & CTDbl(elemSelectResult.InterPoleModule) & "(与地下室相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterTWallModule) & "(与土方扣地下室底板相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterGirderModule) & "(与地梁相交的面积（平方米）)" &
                "-" & CTDbl(elemSelectResult.InterRFQGirderModule) & "(与扣全部筏坑内梁相交的面积（平方米）)" &
                "-" & CTDbl(elemSelectResult.InterJCLModule) & "(与集水坑相交的面积（平方米）)" &
           "-" & CTDbl(elemSelectResult.InterBoardModule) & "(与土方扣坑内构件扣所有梁板相交面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterStairsLandingModule) & "(扣楼梯休息平台)" &
            "-" & CTDbl(elemSelectResult.InterMCDModule) & "(与承台边相交的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterLJYModule) & "(与土方坡脚面相碰的面积（平方米）)" &
            "-" & CTDbl(elemSelectResult.InterQWallModule) & "(与轴坑立墙相碰的面积（平方米）)" &
             "+" & CTDbl(areaMCD)

            ' The InterXxx deductions are subtracted as returned, with no unit division, while
            ' areaF is brought from mm² to m². Any deduction added to PoleModuleInfo must also be
            ' added here and to the formula above.
            calcResult.result = areaF / 1000 / 1000 - (elemSelectResult.InterYZZModule + elemSelectResult.InterMTJModule + elemSelectResult.InterJSJModule _
            + elemSelectResult.InterDLJCModule + elemSelectResult.InterYZLModule + elemSelectResult.InterYZQModule + elemSelectResult.InterYZNEQModule _
            + elemSelectResult.InterYZBModule + elemSelectResult.InterYZYTBModule + elemSelectResult.InterYZKTBModule + elemSelectResult.InterZDModule _
            + elemSelectResult.InterZMModule + elemSelectResult.InterPoleModule + elemSelectResult.InterTWallModule + elemSelectResult.InterGirderModule _
            + elemSelectResult.InterSBJCModule + elemSelectResult.InterTXJCModule + elemSelectResult.InterJCLModule + elemSelectResult.InterBoardModule _
            + elemSelectResult.InterStairsLandingModule + elemSelectResult.InterMCDModule + elemSelectResult.InterLJYModule + elemSelectResult.InterQWallModule _
            + elemSelectResult.InterYZLTModule + elemSelectResult.InterRFQGirderModule) _
            + areaMCD

            ' This path passes the face array bottomSolid to the check routine, whereas the other
            ' paths pass curEle.
            Call GetDedectionsCheckContent(bottomSolid, listPoleSubRebar, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

            ' Returning here keeps the two approximate paths below from overwriting calcResult.
            Exit Sub
        End If

        ' Path 2: start from the precomputed poleArea and subtract overlaps found level by level
        ' in colGZZMYCParam.
        If wkAddStr = "按柱模模板计算" Then
            ' Each item is cast to LevelAreaGraphy. If the collection is empty, the loop does
            ' nothing and the result is poleArea minus whatever the accumulators already hold,
            ' which is zero.
            For Each GZZMYCParamItem As LevelAreaGraphy In colGZZMYCParam
                ' Both lists are recreated for each level, so overlap pieces found on one level
                ' are not passed to the next level's girder and board call.
                colInterModule = New List(Of CptLib.OverObjClass)
                subInter = New List(Of CptLib.OverObjClass)
                '柱子与上层墙相交面积数量加上柱子与此墙重叠的数量
                areaWallMoudleOverGZZMYC += GetGZZMYCModuleOverWallArea(curEle, GZZMYCParamItem, elemSelect.colInterYZZ, elemSelect.colInterYZL,
                                                    elemSelect.colInterTWall, Nothing,
                                                    Nothing, False, True, Nothing, False, PubModule.CGCondition, colInterModule, areaInterGirderPartial, areaInterBoardPartial, areaMCDC,
                                                    areaMCDS, listPoleSubRebar, areaInterHoleInRect, elemSelect.colInterYZQ, areaEQMoudle, elemSelect.colInterYZB, areaBZAdd)

                ' The wall overlaps of this level are kept in subInter and handed to the
                ' girder/board helper and the second wall call.
                If Not colInterModule Is Nothing AndAlso colInterModule.Count > 0 Then
                    subInter.AddRange(colInterModule)
                End If


                ' Its return value is not used; the girder, board, raft-pit girder,
                ' construction-gap and other overlap totals arrive through its ByRef arguments.
                GetGZZMYCModuleOverGirderAndBoardArea(curEle, GZZMYCParamItem, 0, elemSelect.colInterBoard, colInterModulePartial,
                                                       elemSelect.listInterRFQGirder, colPole, elemSelect.colInterStairsLanding, True, True, False, PubModule.CGCondition,
                                                       colInterModule, Nothing, subInter, intersectArea, areaWallMoudleOverGZZMYC2, areaGirderRFQ, areaCGMoudle,
                                                       areaWallMoudleOverGZZMYC3, 0, areaWallMoudleOverGZZMYC4, listPoleSubRebar)


                ' Second wall pass, using the pit walls and pile caps with subInter. Besides its
                ' returned overlap, it also writes the pile-cap side and corner areas into
                ' areaMCDC and areaMCDS.
                areaWallMoudleOverGZZMYC5 += GetGZZMYCModuleOverWallArea(curEle, GZZMYCParamItem, Nothing, Nothing, elemSelect.colinterQwall, Nothing _
                              , elemSelect.colInterMCD, True, True, subInter, False, PubModule.CGCondition, Nothing, 0, 0, areaMCDC, areaMCDS _
                              , listPoleSubRebar, 0, Nothing, 0, Nothing, 0)
            Next

            ' The helpers may report pile-cap areas, but they count only when the matching rule
            ' set the flag; otherwise both are zeroed before the formula and the result use them.
            If Not isJJD Then
                areaMCDC = 0
            End If

            If Not isYTMJJD Then
                areaMCDS = 0
            End If

            ' The formula lists the same terms as the result below, all converted from mm² to m²
            ' for display.
            calcResult.formula = "面积：" + CTDbl(poleArea / 1000 / 1000) & "-" & CTDbl(areaInterGirderPartial / 1000 / 1000) &
                "-" & CTDbl(areaInterBoardPartial / 1000 / 1000) &
                "-" & CTDbl(areaInterHoleInRect / 1000 / 1000) &
                "-" & CTDbl(areaBZAdd / 1000 / 1000) &
                "-" & CTDbl(areaEQMoudle / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC5 / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC2 / 1000 / 1000) &
                "(与地梁相交的面积（平方米）)" & "-" & CTDbl(areaGirderRFQ / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC3 / 1000 / 1000) &
                "-" & CTDbl(intersectArea / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC4 / 1000 / 1000) &
                "-" & CTDbl(areaCGMoudle / 1000 / 1000) &
                "-" & CTDbl(areaMCDS / 1000 / 1000) &
                 "(与轴坑立墙相碰的面积（平方米）)" & "+" & CTDbl(areaMCDC / 1000 / 1000)

            ' Worked example: poleArea 6,000,000 mm² with 500,000 mm² of deductions and areaMCDC 0
            ' gives 5,500,000 / 1000 / 1000 = 5.5 m². areaMCDC is the only term added back.
            calcResult.result = (poleArea - areaInterGirderPartial - areaInterBoardPartial - areaInterHoleInRect - areaBZAdd - areaEQMoudle _
                - areaWallMoudleOverGZZMYC - areaWallMoudleOverGZZMYC5 - areaWallMoudleOverGZZMYC2 - areaWallMoudleOverGZZMYC3 - intersectArea _
                - areaWallMoudleOverGZZMYC4 - areaCGMoudle - areaMCDS + areaMCDC - areaGirderRFQ) / 1000 / 1000

            Call GetDedectionsCheckContent(curEle, listPoleSubRebar, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

            Exit Sub
        End If

        '柱子(在柱模的基础上加上)模板面积
        '求柱模模板面积
        Dim GZZMYCWidth As Double
        ' Path 3: the width comes from mycWidth when wkAddStr is "模板厚度". Otherwise wkAddStr must
        ' be numeric, because CDbl throws an InvalidCastException on text it cannot convert.
        If wkAddStr = "模板厚度" Then
            GZZMYCWidth = mycWidth
        Else
            GZZMYCWidth = CDbl(wkAddStr)
        End If

        '生成柱面於墙相交的面
        '-----------------------
        Dim heightIsZero As Integer = 0
        ' Builds the ring-shaped area object around curEle from the x and y sizes and the width;
        ' heightIsZero is passed in starting at 0.
        Dim GZZMYCId As CadLib.GraphicsBlock = Me.ConstructGZZMYCAreaObj(PubModule.m_doc, curEle, xVal, yVal, GZZMYCWidth, heightIsZero)
        ' The line form of that area object is what the overlap helpers below test against the
        ' walls, girders and boards.
        Dim GZZMYCLine As Collection = TransAreaobjToLineObj(GZZMYCId)
        '柱子与墙相交面积数量
        '------------------
        areaWallMoudleOverGZZMYC = GetPoleModuleOverWallArea(curEle, GZZMYCId, GZZMYCLine, elemSelect.colInterYZZ, elemSelect.colInterYZL,
                                                    elemSelect.colInterTWall, Nothing,
                                                    Nothing, False, True, Nothing, False, PubModule.CGCondition, colInterModule, areaInterGirderPartial, areaInterBoardPartial, areaMCDC,
                                                    areaMCDS, listPoleSubRebar, areaInterHoleInRect, elemSelect.colInterYZQ, areaEQMoudle, elemSelect.colInterYZB, areaBZAdd)

        ' As in path 2, the wall overlap pieces are carried into subInter for the girder/board and
        ' second wall calls.
        If Not colInterModule Is Nothing AndAlso colInterModule.Count > 0 Then
            subInter.AddRange(colInterModule)
        End If

        ' This call also takes GZZMYCWidth, unlike its per-level counterpart in path 2, and writes
        ' its totals through ByRef arguments.
        GetPoleModuleOverGirderAndBoardArea(curEle, GZZMYCLine, 0, elemSelect.colInterBoard, colInterModulePartial,
                                                       elemSelect.listInterRFQGirder, colPole, GZZMYCWidth, elemSelect.colInterStairsLanding, True, True, False, PubModule.CGCondition, colInterModule,
                                                       Nothing, subInter, intersectArea, areaWallMoudleOverGZZMYC2, areaGirderRFQ, areaCGMoudle, areaWallMoudleOverGZZMYC3, 0,
                                                       areaWallMoudleOverGZZMYC4, listPoleSubRebar)
        ' Second wall pass with pit walls and pile caps; it also fills areaMCDC and areaMCDS,
        ' which are filtered by the rule flags just after.
        areaWallMoudleOverGZZMYC5 = Me.GetPoleModuleOverWallArea(curEle, GZZMYCId, GZZMYCLine, Nothing, Nothing _
                                                              , elemSelect.colinterQwall, Nothing, elemSelect.colInterMCD, True, True, subInter, False, PubModule.CGCondition, Nothing,
                                                   0, 0, areaMCDC, areaMCDS, listPoleSubRebar, 0, Nothing, 0, Nothing, 0)


        ' Same rule filter as in path 2: pile-cap areas survive only when their rule was selected.
        If Not isJJD Then
            areaMCDC = 0
        End If

        If Not isYTMJJD Then
            areaMCDS = 0
        End If

        ' The formula text includes the x, y, width, heightIsZero and height factors followed by
        ' every deduction in m², and uses the class-level height.
        calcResult.formula = "面积：" + CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & CTDbl(GZZMYCWidth / 1000) &
        "*" & heightIsZero & "*" & CTDbl(height / 1000) &
        "-" & CTDbl(areaInterGirderPartial / 1000 / 1000) & "-" & CTDbl(areaInterBoardPartial / 1000 / 1000) &
                "-" & CTDbl(areaInterHoleInRect / 1000 / 1000) &
        "-" & CTDbl(areaBZAdd / 1000 / 1000) & "-" & CTDbl(areaEQMoudle / 1000 / 1000) &
                "-" & CTDbl(areaWallMoudleOverGZZMYC / 1000 / 1000) &
        "-" & CTDbl(areaWallMoudleOverGZZMYC5 / 1000 / 1000) &
        "-" & CTDbl(areaWallMoudleOverGZZMYC2 / 1000 / 1000) &
        "(与地梁相交的面积（平方米）)" & "-" & CTDbl(areaGirderRFQ / 1000 / 1000) &
        "-" & CTDbl(areaWallMoudleOverGZZMYC3 / 1000 / 1000) &
        "-" & CTDbl(intersectArea / 1000 / 1000) &
        "-" & CTDbl(areaWallMoudleOverGZZMYC4 / 1000 / 1000) &
        "-" & CTDbl(areaCGMoudle / 1000 / 1000) &
        "-" & CTDbl(areaMCDS / 1000 / 1000) &
        "(与轴坑立墙相碰的面积（平方米）)" & "+" & CTDbl(areaMCDC / 1000 / 1000)

        ' Gross area is the perimeter times height, plus width times heightIsZero times height.
        ' For example, x 400, y 600, width 50, heightIsZero 0 and height 3000 give 2000 × 3000 =
        ' 6,000,000 mm², or 6 m² before deductions.
        calcResult.result = (((xVal + yVal) * 2 + GZZMYCWidth * heightIsZero) * height - areaInterGirderPartial - areaInterBoardPartial _
            - areaInterHoleInRect - areaBZAdd - areaEQMoudle - areaWallMoudleOverGZZMYC - areaWallMoudleOverGZZMYC5 - areaWallMoudleOverGZZMYC2 _
            - areaWallMoudleOverGZZMYC3 - intersectArea - areaWallMoudleOverGZZMYC4 - areaCGMoudle - areaMCDS + areaMCDC - areaGirderRFQ) / 1000 / 1000

        ' Records the deduction details gathered in listPoleSubRebar against curEle for checking.
        Call GetDedectionsCheckContent(curEle, listPoleSubRebar, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Variant for the sump-pit case: only the pit-wall, basement-slab, continuous-girder and
    ''' pit-member rules apply, and the result comes entirely from GetGZZMYCTempleteGirderBoardArea.
    ''' </summary>
    Private Sub CalcGZZMYCJSJ(ByVal elem As Element, ByVal GZZSolid As Solid, ByVal zcHeight As Double,
                             ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)

        ' Every collection stays Nothing unless its rule is listed, so with no rules the helper
        ' gets no girders, boards or walls.
        Dim colInterTWall As Collection = Nothing
        Dim colInterQWall As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colGirders As Collection = Nothing
        Dim colBoards As Collection = Nothing

        Dim listPoleSubRebar As New Collection

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("基坑立墙") Then       '基坑立墙
                colInterQWall = colQwall
            End If
            If arrRule.Contains("土方扣地下室底板") Then       '土方扣地下室底板
                colInterTWall = colTwall
            End If
            If arrRule.Contains("土方扣连续地梁") Then       '土方扣连续地梁
                colGirders = colGirder
            End If
            If arrRule.Contains("土方扣集水坑") Then       '土方扣集水坑
                colBoards = colFloor
            End If
        End If

        Dim areaInterGirderPartial As Double = 0
        Dim areaInterBoardPartial As Double = 0
        Dim intersectArea As Double = 0

        ' Pit walls and basement slabs are merged into one wall collection; the parentheses keep
        ' colInterTWall from being reassigned through a ByRef parameter.
        AddTwoCollection(colInterQWall, (colInterTWall), colWall)

        ' The three areas come back through ByRef arguments in square millimetres.
        Call GetGZZMYCTempleteGirderBoardArea(GZZSolid, colGirders, colBoards, colWall, Nothing, areaInterGirderPartial, areaInterBoardPartial,
                         intersectArea, 0, listPoleSubRebar, countItem)

        calcResult.formula = "面积：" + CTDbl(areaInterGirderPartial / 1000 / 1000) &
           "-" & CTDbl(areaInterBoardPartial / 1000 / 1000) &
           "-" & CTDbl(intersectArea / 1000 / 1000)

        ' The girder-partial area is the base here, not a deduction; board and intersection areas
        ' are subtracted from it. For example, 3,000,000 − 500,000 − 200,000 mm² gives 2.3 m².
        calcResult.result = areaInterGirderPartial / 1000 / 1000 - areaInterBoardPartial / 1000 / 1000 - intersectArea / 1000 / 1000

        ' Hands the deduction records to the same check routine as CalcGZZMYCArea, keyed by curEle
        ' and countItem.
        Call GetDedectionsCheckContent(curEle, listPoleSubRebar, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
